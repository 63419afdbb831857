' Holds plain value records for a WCF service contract: repair-order lines, payments, clean-up
' requests, client information settings with nested credential fields, and client upload settings.
' Both the DataContractSerializer (through the Friend properties marked as data members) and the
' binary formatter (through the private fields, since every type is also Serializable) can read
' and write these records. Each type implements IExtensibleDataObject, so elements it does not
' recognise survive a read-modify-write round trip in ExtensionData. Each data-member setter
' stores a value and raises PropertyChanged only when the value differs from the current one. No
' call order is required, and a new instance is usable at once with default values.
Namespace Renranor.DallanorNET.AIUploadSVC
    
    ''' <summary>
    ''' Value record for one line of detail; the attributes let both serializers handle it, and
    ''' DebuggerStepThrough makes the debugger step over its members. The contract Name and
    ''' Namespace given in the attribute appear on the wire, not the class name, so renaming the
    ''' class leaves the wire format unchanged. Editing Name or Namespace changes the format for
    ''' every peer that exchanges this record.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "3.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="RODetail", [Namespace]:="uri:dallanor.com/lankarnet/wcf/2012/04"),  _
     System.SerializableAttribute()>  _
    Friend Class RODetail
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The binary formatter skips this field, so it is empty after a binary round trip. The
        ''' DataContractSerializer fills it through the ExtensionData property with elements that
        ''' match no data member here, and writes them back out on re-serialization.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets the binary formatter read a stream that lacks this field and leave it
        ''' at its default of 0 rather than fail. The same attribute is on every backing field that
        ''' follows, so each reads back as 0, 0D or Nothing when it is absent.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DescriptionField As String
        
        ''' <summary>
        ''' Decimal keeps exact base-ten amounts, so a value such as 12.35 does not gain binary
        ''' rounding error when it is added or compared. The same holds for every other Decimal
        ''' money or quantity field in this file.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DiscountLabField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DiscountLabPerField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DiscountPartPerField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DiscountPartsField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private HrsField As Decimal
        
        ''' <summary>
        ''' Held as Long, so identifiers beyond the Integer range round-trip intact. An absent value
        ''' reads back as 0, so 0 cannot be told apart from an identifier that was not sent.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private InvIDField As Long
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LabourField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LineNumField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private MechuserIDField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NeededField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private OKField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PartsEaField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private QTYField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ROIDField As Long
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SalesClassField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SkipField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SupIDField As Long
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TXField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TotalField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TotalLabDoField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TotalPartsField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TotalPartsDoField As Decimal
        
        ''' <summary>
        ''' Public rather than Friend because it implements the interface member. Browsable(False)
        ''' keeps it out of property grids. Unlike the data members, the setter has no change check
        ''' and raises no event, so the serializer can assign it freely.
        ''' </summary>
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
         Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property C() As Integer
            Get
                Return Me.CField
            End Get
            Set
                ' Integer.Equals compares by value. With C at 5, assigning 5 again writes nothing
                ' and raises no event; assigning 6 stores 6 and then raises PropertyChanged with
                ' the name "C".
                If (Me.CField.Equals(value) <> true) Then
                    Me.CField = value
                    ' The event fires only after the field is written, so a handler that reads C
                    ' gets the new value. The string must match the property name exactly, or
                    ' bound listeners will not refresh.
                    Me.RaisePropertyChanged("C")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Description() As String
            Get
                Return Me.DescriptionField
            End Get
            Set
                ' String setters compare identity, not content. Two distinct String instances that
                ' both hold the same text count as a change: the event fires and the field takes
                ' the new instance. Assigning Nothing over Nothing counts as equal and is skipped,
                ' while Nothing to "" counts as a change.
                If (Object.ReferenceEquals(Me.DescriptionField, value) <> true) Then
                    Me.DescriptionField = value
                    Me.RaisePropertyChanged("Description")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property DiscountLab() As Decimal
            Get
                Return Me.DiscountLabField
            End Get
            Set
                ' Decimal.Equals compares numeric value and ignores scale. With 1.0 stored,
                ' assigning 1.00 counts as equal, so the field keeps 1.0 with its one-decimal
                ' scale and no event fires; later formatting shows "1.0", not "1.00".
                If (Me.DiscountLabField.Equals(value) <> true) Then
                    Me.DiscountLabField = value
                    Me.RaisePropertyChanged("DiscountLab")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property DiscountLabPer() As Decimal
            Get
                Return Me.DiscountLabPerField
            End Get
            Set
                ' Same value-based check as DiscountLab. The setter accepts any Decimal, including
                ' negatives or values over 100; nothing here enforces a range.
                If (Me.DiscountLabPerField.Equals(value) <> true) Then
                    Me.DiscountLabPerField = value
                    Me.RaisePropertyChanged("DiscountLabPer")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property DiscountPartPer() As Decimal
            Get
                Return Me.DiscountPartPerField
            End Get
            Set
                ' Value-based Decimal check. A value of 0 is stored like any other and is also the
                ' default when the element is absent.
                If (Me.DiscountPartPerField.Equals(value) <> true) Then
                    Me.DiscountPartPerField = value
                    Me.RaisePropertyChanged("DiscountPartPer")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property DiscountParts() As Decimal
            Get
                Return Me.DiscountPartsField
            End Get
            Set
                ' Same value-based Decimal check. The setter does not recompute any of the Total
                ' fields, so totals change only when they are assigned themselves.
                If (Me.DiscountPartsField.Equals(value) <> true) Then
                    Me.DiscountPartsField = value
                    Me.RaisePropertyChanged("DiscountParts")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Hrs() As Decimal
            Get
                Return Me.HrsField
            End Get
            Set
                ' With 2.5 stored, assigning 2.50 is skipped because the values are equal.
                ' Assigning 2.75 stores it and raises "Hrs".
                If (Me.HrsField.Equals(value) <> true) Then
                    Me.HrsField = value
                    Me.RaisePropertyChanged("Hrs")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property InvID() As Long
            Get
                Return Me.InvIDField
            End Get
            Set
                ' Long.Equals compares by value. Repeating the current identifier is a no-op, so
                ' listeners do not see a spurious change.
                If (Me.InvIDField.Equals(value) <> true) Then
                    Me.InvIDField = value
                    Me.RaisePropertyChanged("InvID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Labour() As Decimal
            Get
                Return Me.LabourField
            End Get
            Set
                ' Value-based Decimal check; the setter does not derive this amount from Hrs or
                ' any rate.
                If (Me.LabourField.Equals(value) <> true) Then
                    Me.LabourField = value
                    Me.RaisePropertyChanged("Labour")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property LineNum() As Integer
            Get
                Return Me.LineNumField
            End Get
            Set
                ' Integer value check. Nothing here enforces uniqueness or ordering of line
                ' numbers across the RODetail instances of one order.
                If (Me.LineNumField.Equals(value) <> true) Then
                    Me.LineNumField = value
                    Me.RaisePropertyChanged("LineNum")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property MechuserID() As String
            Get
                Return Me.MechuserIDField
            End Get
            Set
                ' Identity comparison, as with the other String setters: equal text held in a
                ' different instance still raises "MechuserID".
                If (Object.ReferenceEquals(Me.MechuserIDField, value) <> true) Then
                    Me.MechuserIDField = value
                    Me.RaisePropertyChanged("MechuserID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Needed() As String
            Get
                Return Me.NeededField
            End Get
            Set
                ' Identity-based check. An empty string and Nothing are different values here, and
                ' switching between them raises the event.
                If (Object.ReferenceEquals(Me.NeededField, value) <> true) Then
                    Me.NeededField = value
                    Me.RaisePropertyChanged("Needed")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property OK() As String
            Get
                Return Me.OKField
            End Get
            Set
                ' Text is stored exactly as given, with no trimming or case folding; " Y" and "Y"
                ' are distinct values.
                If (Object.ReferenceEquals(Me.OKField, value) <> true) Then
                    Me.OKField = value
                    Me.RaisePropertyChanged("OK")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property PartsEa() As Decimal
            Get
                Return Me.PartsEaField
            End Get
            Set
                ' Per-item amount; the setter does not multiply it by QTY. Any product ends up in
                ' TotalParts only when that property is assigned.
                If (Me.PartsEaField.Equals(value) <> true) Then
                    Me.PartsEaField = value
                    Me.RaisePropertyChanged("PartsEa")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property QTY() As Decimal
            Get
                Return Me.QTYField
            End Get
            Set
                ' Decimal allows fractional quantities such as 0.5. The check is value-based, so 1
                ' and 1.0 are treated as equal.
                If (Me.QTYField.Equals(value) <> true) Then
                    Me.QTYField = value
                    Me.RaisePropertyChanged("QTY")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ROID() As Long
            Get
                Return Me.ROIDField
            End Get
            Set
                ' Long value check. This identifier and Client_ROID on ROPayment are separate
                ' fields, and nothing in this file links them.
                If (Me.ROIDField.Equals(value) <> true) Then
                    Me.ROIDField = value
                    Me.RaisePropertyChanged("ROID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property SalesClass() As String
            Get
                Return Me.SalesClassField
            End Get
            Set
                ' Identity-based String check, like the other text members.
                If (Object.ReferenceEquals(Me.SalesClassField, value) <> true) Then
                    Me.SalesClassField = value
                    Me.RaisePropertyChanged("SalesClass")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Skip() As String
            Get
                Return Me.SkipField
            End Get
            Set
                ' Stored as text, not Boolean, so any interpretation of the value is left to
                ' whatever reads it.
                If (Object.ReferenceEquals(Me.SkipField, value) <> true) Then
                    Me.SkipField = value
                    Me.RaisePropertyChanged("Skip")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property SupID() As Long
            Get
                Return Me.SupIDField
            End Get
            Set
                ' Long value check; 0 is both the default and an ordinary value.
                If (Me.SupIDField.Equals(value) <> true) Then
                    Me.SupIDField = value
                    Me.RaisePropertyChanged("SupID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property TX() As String
            Get
                Return Me.TXField
            End Get
            Set
                ' Identity-based String check; a new instance with equal text raises "TX".
                If (Object.ReferenceEquals(Me.TXField, value) <> true) Then
                    Me.TXField = value
                    Me.RaisePropertyChanged("TX")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Total() As Decimal
            Get
                Return Me.TotalField
            End Get
            Set
                ' Value-based Decimal check. Total is stored as given and not checked against the
                ' parts and labour fields.
                If (Me.TotalField.Equals(value) <> true) Then
                    Me.TotalField = value
                    Me.RaisePropertyChanged("Total")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property TotalLabDo() As Decimal
            Get
                Return Me.TotalLabDoField
            End Get
            Set
                ' Value-based Decimal check. Trailing-zero scale of the first stored value is kept
                ' when an equal value is assigned.
                If (Me.TotalLabDoField.Equals(value) <> true) Then
                    Me.TotalLabDoField = value
                    Me.RaisePropertyChanged("TotalLabDo")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property TotalParts() As Decimal
            Get
                Return Me.TotalPartsField
            End Get
            Set
                ' Value-based Decimal check, independent of PartsEa and QTY.
                If (Me.TotalPartsField.Equals(value) <> true) Then
                    Me.TotalPartsField = value
                    Me.RaisePropertyChanged("TotalParts")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property TotalPartsDo() As Decimal
            Get
                Return Me.TotalPartsDoField
            End Get
            Set
                ' Value-based Decimal check; like the other totals, it is never recomputed by this
                ' class.
                If (Me.TotalPartsDoField.Equals(value) <> true) Then
                    Me.TotalPartsDoField = value
                    Me.RaisePropertyChanged("TotalPartsDo")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Raising this event with no subscribers does nothing, because VB's RaiseEvent checks for
        ''' an empty handler list itself.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected so subclasses can raise the event for members they add. Each call builds new
        ''' event arguments with Me as the sender.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Value record for one payment against a repair order, with the same dual-serializer setup and
    ''' change-notifying setters as RODetail.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "3.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ROPayment", [Namespace]:="uri:dallanor.com/lankarnet/wcf/2012/04"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class ROPayment
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Client_ROIDField As Long
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PaymentField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PaytypeField As String
        
        ''' <summary>
        ''' The transaction date is carried as text, with no parsing or validation here, so its
        ''' format is whatever the sender supplied.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TranDateField As String
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
         Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Client_ROID() As Long
            Get
                Return Me.Client_ROIDField
            End Get
            Set
                ' Long value check; assigning the current identifier again raises nothing.
                If (Me.Client_ROIDField.Equals(value) <> true) Then
                    Me.Client_ROIDField = value
                    Me.RaisePropertyChanged("Client_ROID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Payment() As Decimal
            Get
                Return Me.PaymentField
            End Get
            Set
                ' Value-based Decimal check with no sign or range rule, so negative amounts are
                ' stored as given.
                If (Me.PaymentField.Equals(value) <> true) Then
                    Me.PaymentField = value
                    Me.RaisePropertyChanged("Payment")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Paytype() As String
            Get
                Return Me.PaytypeField
            End Get
            Set
                ' Identity-based String check; equal text in a new instance still raises
                ' "Paytype".
                If (Object.ReferenceEquals(Me.PaytypeField, value) <> true) Then
                    Me.PaytypeField = value
                    Me.RaisePropertyChanged("Paytype")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property TranDate() As String
            Get
                Return Me.TranDateField
            End Get
            Set
                ' Identity-based check. Because the value is text, "2024-01-05" and "2024-1-5"
                ' would be different values even if they name the same day.
                If (Object.ReferenceEquals(Me.TranDateField, value) <> true) Then
                    Me.TranDateField = value
                    Me.RaisePropertyChanged("TranDate")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Two-member request record; both members default to 0 when absent from the incoming data.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "3.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="CleanUp", [Namespace]:="uri:dallanor.com/lankarnet/wcf/2012/04"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class CleanUp
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IDField As Long
        
        ''' <summary>
        ''' Plain Integer with no enumeration behind it here, so any value, including negatives, is
        ''' accepted and sent.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TypeField As Integer
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
         Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ID() As Long
            Get
                Return Me.IDField
            End Get
            Set
                ' Long value check; repeating the current ID is a no-op.
                If (Me.IDField.Equals(value) <> true) Then
                    Me.IDField = value
                    Me.RaisePropertyChanged("ID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Type() As Integer
            Get
                Return Me.TypeField
            End Get
            Set
                ' Integer value check; a change raises "Type" after the field is written.
                If (Me.TypeField.Equals(value) <> true) Then
                    Me.TypeField = value
                    Me.RaisePropertyChanged("Type")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Client-level settings record that embeds ClientInfoSettingsAllDataSettings by value, so each
    ''' instance owns its own copy of those fields.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "3.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ClientInfoSettings", [Namespace]:="uri:dallanor.com/lankarnet/wcf/2012/04"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class ClientInfoSettings
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' A structure field is never Nothing: by default it is a zeroed structure whose UserID and
        ''' Password are both Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AllDataField As ClientInfoSettingsAllDataSettings
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CarFAXSetField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LabRateField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RegNumberField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Tax1NameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Tax2NameField As String
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
         Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The getter returns a copy of the structure. VB rejects assigning a member of that
        ''' returned value, so callers change a field on a local copy and assign the whole structure
        ''' back, which passes through the equality check below.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property AllData() As ClientInfoSettingsAllDataSettings
            Get
                Return Me.AllDataField
            End Get
            Set
                ' The structure does not override Equals, so ValueType.Equals compares it field by
                ' field, with the strings compared by content, unlike the identity checks in the
                ' String setters. For example, assigning a copy with UserID "u1" and an unchanged
                ' Password and extension data counts as equal and raises nothing.
                If (Me.AllDataField.Equals(value) <> true) Then
                    Me.AllDataField = value
                    Me.RaisePropertyChanged("AllData")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property CarFAXSet() As Boolean
            Get
                Return Me.CarFAXSetField
            End Get
            Set
                ' Boolean value check; only a true/false flip raises "CarFAXSet".
                If (Me.CarFAXSetField.Equals(value) <> true) Then
                    Me.CarFAXSetField = value
                    Me.RaisePropertyChanged("CarFAXSet")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property LabRate() As Decimal
            Get
                Return Me.LabRateField
            End Get
            Set
                ' Value-based Decimal check; 75 and 75.00 count as equal, so no event fires.
                If (Me.LabRateField.Equals(value) <> true) Then
                    Me.LabRateField = value
                    Me.RaisePropertyChanged("LabRate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property RegNumber() As String
            Get
                Return Me.RegNumberField
            End Get
            Set
                ' Identity-based String check, like the other text members.
                If (Object.ReferenceEquals(Me.RegNumberField, value) <> true) Then
                    Me.RegNumberField = value
                    Me.RaisePropertyChanged("RegNumber")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Tax1Name() As String
            Get
                Return Me.Tax1NameField
            End Get
            Set
                ' Identity-based check; the name is stored as given, with no trimming.
                If (Object.ReferenceEquals(Me.Tax1NameField, value) <> true) Then
                    Me.Tax1NameField = value
                    Me.RaisePropertyChanged("Tax1Name")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Tax2Name() As String
            Get
                Return Me.Tax2NameField
            End Get
            Set
                ' Identity-based check; independent of Tax1Name, so both may hold the same text.
                If (Object.ReferenceEquals(Me.Tax2NameField, value) <> true) Then
                    Me.Tax2NameField = value
                    Me.RaisePropertyChanged("Tax2Name")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Nested value type with its own contract name and a namespace different from the other
    ''' contracts here. Assignment copies all of its fields, including the event's delegate list, so
    ''' handlers attached to one copy are not attached to copies made earlier.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "3.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ClientInfoSettings.AllDataSettings", [Namespace]:="http://schemas.datacontract.org/2004/07/AIUploadWCFLib"),  _
     System.SerializableAttribute()>  _
    Friend Structure ClientInfoSettingsAllDataSettings
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Skipped by the binary formatter, like the extension fields of the classes; compared by
        ''' ValueType.Equals when the enclosing AllData setter checks for change.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PasswordField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private UserIDField As String
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
         Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Password() As String
            Get
                Return Me.PasswordField
            End Get
            Set
                ' Identity-based check inside the structure. On a copy returned by the getter, a
                ' change affects only that copy until it is assigned back to AllData.
                If (Object.ReferenceEquals(Me.PasswordField, value) <> true) Then
                    Me.PasswordField = value
                    Me.RaisePropertyChanged("Password")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property UserID() As String
            Get
                Return Me.UserIDField
            End Get
            Set
                ' Identity-based String check; raises "UserID" only on the copy being changed.
                If (Object.ReferenceEquals(Me.UserIDField, value) <> true) Then
                    Me.UserIDField = value
                    Me.RaisePropertyChanged("UserID")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Public because a structure cannot declare Protected members. Passing Me as the sender
        ''' boxes a copy, so a handler sees a snapshot of the structure at the moment the event is
        ''' raised.
        ''' </summary>
        Public Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Structure
    
    ''' <summary>
    ''' Client upload settings record: a Long client identifier plus a set of Boolean switches, with
    ''' the same change notification as the other types and a ToString that lists current values.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "3.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ClientUploadSettings", [Namespace]:="uri:dallanor.com/lankarnet/wcf/2012/04"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class ClientUploadSettings
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AllDataAccountSetField As Boolean
        
        ''' <summary>
        ''' Long identifier; 0 when absent from the incoming data.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ClientIDField As Long
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DisplayBrowserField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SendSurveyField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SendTSBField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ShowPMField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ShowRecallTSBField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SupportedField As Boolean
        
        ''' <summary>
        ''' Like every Boolean here, it defaults to False when the element is absent, so a missing
        ''' element reads as switched off.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private UploadEnabledField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private UploadGLField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private UploadVendorTransField As Boolean
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
         Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property AllDataAccountSet() As Boolean
            Get
                Return Me.AllDataAccountSetField
            End Get
            Set
                ' Boolean value check; assigning the current value is skipped.
                If (Me.AllDataAccountSetField.Equals(value) <> true) Then
                    Me.AllDataAccountSetField = value
                    Me.RaisePropertyChanged("AllDataAccountSet")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ClientID() As Long
            Get
                Return Me.ClientIDField
            End Get
            Set
                ' Long value check; a change raises "ClientID".
                If (Me.ClientIDField.Equals(value) <> true) Then
                    Me.ClientIDField = value
                    Me.RaisePropertyChanged("ClientID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property DisplayBrowser() As Boolean
            Get
                Return Me.DisplayBrowserField
            End Get
            Set
                ' Only a real flip of the flag raises the event.
                If (Me.DisplayBrowserField.Equals(value) <> true) Then
                    Me.DisplayBrowserField = value
                    Me.RaisePropertyChanged("DisplayBrowser")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property SendSurvey() As Boolean
            Get
                Return Me.SendSurveyField
            End Get
            Set
                ' Boolean check; the setter does not touch any other flag.
                If (Me.SendSurveyField.Equals(value) <> true) Then
                    Me.SendSurveyField = value
                    Me.RaisePropertyChanged("SendSurvey")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property SendTSB() As Boolean
            Get
                Return Me.SendTSBField
            End Get
            Set
                ' Boolean check; each flag is independent, and nothing here ties SendTSB to
                ' ShowRecallTSB.
                If (Me.SendTSBField.Equals(value) <> true) Then
                    Me.SendTSBField = value
                    Me.RaisePropertyChanged("SendTSB")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ShowPM() As Boolean
            Get
                Return Me.ShowPMField
            End Get
            Set
                ' Boolean check; raises "ShowPM" after the write.
                If (Me.ShowPMField.Equals(value) <> true) Then
                    Me.ShowPMField = value
                    Me.RaisePropertyChanged("ShowPM")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ShowRecallTSB() As Boolean
            Get
                Return Me.ShowRecallTSBField
            End Get
            Set
                ' Boolean check; raises "ShowRecallTSB" after the write.
                If (Me.ShowRecallTSBField.Equals(value) <> true) Then
                    Me.ShowRecallTSBField = value
                    Me.RaisePropertyChanged("ShowRecallTSB")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Supported() As Boolean
            Get
                Return Me.SupportedField
            End Get
            Set
                ' Boolean check; raises "Supported" after the write.
                If (Me.SupportedField.Equals(value) <> true) Then
                    Me.SupportedField = value
                    Me.RaisePropertyChanged("Supported")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property UploadEnabled() As Boolean
            Get
                Return Me.UploadEnabledField
            End Get
            Set
                ' Boolean check; nothing in this class blocks the other upload flags when this one
                ' is False.
                If (Me.UploadEnabledField.Equals(value) <> true) Then
                    Me.UploadEnabledField = value
                    Me.RaisePropertyChanged("UploadEnabled")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property UploadGL() As Boolean
            Get
                Return Me.UploadGLField
            End Get
            Set
                ' Boolean check; raises "UploadGL" after the write.
                If (Me.UploadGLField.Equals(value) <> true) Then
                    Me.UploadGLField = value
                    Me.RaisePropertyChanged("UploadGL")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property UploadVendorTrans() As Boolean
            Get
                Return Me.UploadVendorTransField
            End Get
            Set
                ' Boolean check; raises "UploadVendorTrans" after the write.
                If (Me.UploadVendorTransField.Equals(value) <> true) Then
                    Me.UploadVendorTransField = value
                    Me.RaisePropertyChanged("UploadVendorTrans")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected, like the other classes, so subclasses can notify for their own members.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
        
        ''' <summary>
        ''' Builds a "Name:Value;" list of this object's readable properties through reflection, so
        ''' properties added later are included without editing this method.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim sb As New System.Text.StringBuilder
            Dim pi As Reflection.PropertyInfo
            ' Instance with NonPublic matches the Friend properties, which are not public outside
            ' the assembly, and leaves out the Public ExtensionData. Reflection does not guarantee
            ' the order of GetProperties, so callers should not parse the output by position.
            For Each pi In Me.GetType.GetProperties(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                ' The index-parameter check excludes indexers, which would need arguments for
                ' GetValue. Every property declared here is readable and has no parameters, so all
                ' of the Friend ones pass.
                If pi.CanRead And pi.GetIndexParameters.Length <= 0 Then
                    ' Each value is formatted by String.Format with the current culture. With
                    ' ClientID 42 and UploadEnabled True, the output contains
                    ' "ClientID:42;UploadEnabled:True;", and every entry, including the last, ends
                    ' with a semicolon.
                    sb.Append(String.Format("{0}:{1};", pi.Name, pi.GetValue(Me, Nothing)))
                End If
            Next
            ' Assigning to the function name sets its return value; the result is an empty string
            ' only if no property matched.
            ToString = sb.ToString
        End Function
    End Class
End Namespace
