Namespace Renranor.DallanorNET.AIUploadSVC
    
    ''' <summary>
    ''' Name and Namespace must match the service's contract, or the members do not bind. The
    ''' explicit Name keeps the wire name "Customer" if the class is renamed.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "3.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Customer", [Namespace]:="uri:dallanor.com/lankarnet/wcf/2012/04"),  _
     System.SerializableAttribute()>  _
    Friend Class Customer
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds members the service sends that this class does not declare, so they go back
        ''' unchanged when the object is sent again. NonSerialized keeps this field out of binary
        ''' serialization.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets binary deserialization accept data that lacks this field, leaving it
        ''' at its default.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CityField As String
        
        ''' <summary>
        ''' Like the other OptionalField fields, this Long stays 0 when binary data lacks it, so a
        ''' stored 0 looks the same as a missing value.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Client_CusIDField As Long
        
        ''' <summary>
        ''' When binary data lacks this field it stays Nothing, not an empty string, so code reading
        ''' Company must allow for Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CompanyField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Cust_TelField As String
        
        ''' <summary>
        ''' The date is held as text and nothing here parses or validates it, so whatever string the
        ''' service sends is kept exactly as received.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DateAddedField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EmailField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PostalField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ProvinceField As String
        
        ''' <summary>
        ''' A missing value leaves this Short at 0, which is indistinguishable from a stored 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SolicitField As Short
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private StreetField As String
        
        ''' <summary>
        ''' Like Client_CusIDField, this Long reads as 0 both when binary data omitted it and when 0
        ''' was stored.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TStampField As Long
        
        ''' <summary>
        ''' Required by IExtensibleDataObject. The data contract serializer fills this on receive
        ''' and writes it on send.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                ' A Customer created with New holds Nothing here until the serializer or a caller
                ' sets it, and the getter passes that Nothing through.
                Return Me.extensionDataField
            End Get
            Set
                ' Unlike the DataMember setters, this one has no change check and raises no
                ' PropertyChanged, so replacing the extension data goes unnoticed by listeners.
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' With no Name given, the property name is the wire member name, so renaming the property
        ''' changes what the service receives.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property City() As String
            Get
                ' The getter returns the field as is, so it yields Nothing if City was never set
                ' or never received.
                Return Me.CityField
            End Get
            Set
                ' String setters compare references, not contents. Assigning an equal but separate
                ' string still replaces the field and raises PropertyChanged.
                If (Object.ReferenceEquals(Me.CityField, value) <> true) Then
                    ' The field is stored before the event is raised, so a handler that reads City
                    ' sees the new value; swapping these two lines would show handlers the old
                    ' one.
                    Me.CityField = value
                    Me.RaisePropertyChanged("City")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' No Name, IsRequired or EmitDefaultValue is given, so the wire name is Client_CusID, an
        ''' incoming message may omit it and leave 0, and an outgoing one writes it even when 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Client_CusID() As Long
            Get
                Return Me.Client_CusIDField
            End Get
            Set
                ' Value-type setters compare with Equals, so assigning the current value raises no
                ' event.
                If (Me.Client_CusIDField.Equals(value) <> true) Then
                    ' Example: with Client_CusID at 42, assigning 42 makes Equals true and nothing
                    ' happens; assigning 43 stores 43 and raises PropertyChanged with
                    ' "Client_CusID".
                    Me.Client_CusIDField = value
                    Me.RaisePropertyChanged("Client_CusID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Company() As String
            Get
                Return Me.CompanyField
            End Get
            Set
                ' Example: with Company at Nothing, assigning Nothing does nothing, but assigning
                ' an empty string counts as a change, so the field becomes "" and the event fires.
                If (Object.ReferenceEquals(Me.CompanyField, value) <> true) Then
                    Me.CompanyField = value
                    ' The name passed is a plain string that nothing checks against the property,
                    ' so renaming Company means updating this literal by hand or listeners stop
                    ' matching it.
                    Me.RaisePropertyChanged("Company")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Cust_Tel() As String
            Get
                Return Me.Cust_TelField
            End Get
            Set
                If (Object.ReferenceEquals(Me.Cust_TelField, value) <> true) Then
                    Me.Cust_TelField = value
                    Me.RaisePropertyChanged("Cust_Tel")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property DateAdded() As String
            Get
                Return Me.DateAddedField
            End Get
            Set
                ' Any string is accepted here, including Nothing or text that is not a date,
                ' because the only test is reference identity.
                If (Object.ReferenceEquals(Me.DateAddedField, value) <> true) Then
                    Me.DateAddedField = value
                    Me.RaisePropertyChanged("DateAdded")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Email() As String
            Get
                Return Me.EmailField
            End Get
            Set
                ' Email gets no format check, so validation has to happen before a value is
                ' assigned here.
                If (Object.ReferenceEquals(Me.EmailField, value) <> true) Then
                    Me.EmailField = value
                    Me.RaisePropertyChanged("Email")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property FName() As String
            Get
                Return Me.FNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.FNameField, value) <> true) Then
                    Me.FNameField = value
                    Me.RaisePropertyChanged("FName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property LName() As String
            Get
                Return Me.LNameField
            End Get
            Set
                ' LName uses the same reference test as FName, so setting first and last name
                ' fires two separate PropertyChanged events, one per property.
                If (Object.ReferenceEquals(Me.LNameField, value) <> true) Then
                    Me.LNameField = value
                    Me.RaisePropertyChanged("LName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Postal() As String
            Get
                Return Me.PostalField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PostalField, value) <> true) Then
                    Me.PostalField = value
                    Me.RaisePropertyChanged("Postal")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Province() As String
            Get
                Return Me.ProvinceField
            End Get
            Set
                ' Province and Postal are stored independently, so nothing here checks that the
                ' two agree.
                If (Object.ReferenceEquals(Me.ProvinceField, value) <> true) Then
                    Me.ProvinceField = value
                    Me.RaisePropertyChanged("Province")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Solicit() As Short
            Get
                Return Me.SolicitField
            End Get
            Set
                ' The Short accepts any value in its range without a check, so 5 or -1 is stored
                ' exactly like 0 or 1.
                If (Me.SolicitField.Equals(value) <> true) Then
                    Me.SolicitField = value
                    Me.RaisePropertyChanged("Solicit")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Street() As String
            Get
                Return Me.StreetField
            End Get
            Set
                If (Object.ReferenceEquals(Me.StreetField, value) <> true) Then
                    Me.StreetField = value
                    Me.RaisePropertyChanged("Street")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property TStamp() As Long
            Get
                Return Me.TStampField
            End Get
            Set
                ' TStamp is compared by value, so writing back the timestamp just read raises no
                ' event.
                If (Me.TStampField.Equals(value) <> true) Then
                    Me.TStampField = value
                    Me.RaisePropertyChanged("TStamp")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Handlers run synchronously inside the property setter on the caller's thread.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' RaiseEvent does nothing when no handler is attached.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' A new PropertyChangedEventArgs is built on each call, with Me as sender, so one
            ' handler attached to several Customer objects can tell which one changed.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
