' Defines three Friend data contracts, UID, Vehicle and ROHeader, which the DataContractSerializer
' reads and writes under one shared XML namespace. Each class keeps its values in private backing
' fields and exposes each value as a Friend property marked DataMember. Every setter compares the
' incoming value with the stored one and calls that class's own RaisePropertyChanged only when
' they differ, so bound listeners hear of real changes only. XML elements the contract does not
' know are kept in ExtensionData and written back out on the next serialization, so a
' read-modify-write round trip keeps them. The classes hold no references to one another; Vehicle
' and ROHeader both carry a Client_Vehid Long. Only UID declares a constructor.
Option Strict On
Option Explicit On


Namespace Renranor.DallanorNET.AIUploadSVC
    
    ''' <summary>
    ''' UID carries two strings, ID and ID2, and is the only class here with a constructor. The
    ''' contract Name "UID" and the shared namespace URI must match what the other side of the wire
    ''' uses, or deserialization will not recognise the element. Because DataContract is present,
    ''' the DataContractSerializer uses the DataMember properties and ignores the Serializable
    ''' rules. Serializable still lets field-based formatters handle the type.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "3.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="UID", [Namespace]:="uri:dallanor.com/lankarnet/wcf/2012/04")>  _
    Friend Class UID
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NonSerialized keeps field-based formatters from writing the extension bag, so under
        ''' those formatters unknown XML data survives only through the DataContract path.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets a field-based formatter read an older payload that lacks this field
        ''' without failing; the field then stays Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IDField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ID2Field As String
        
        ''' <summary>
        ''' Holds elements of an incoming message that match no DataMember, and gives them back when
        ''' the object is serialized again. Browsable(false) keeps it out of property grids and
        ''' designer binding lists. It is not itself a DataMember.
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
        
        ''' <summary>
        ''' DataMember on a Friend property is enough for the DataContractSerializer, which also
        ''' reads and writes non-public members. With no Name given, the element name is the
        ''' property name, so renaming the property changes the wire format. With no Order given,
        ''' members are written in alphabetical order.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ID() As String
            Get
                Return Me.IDField
            End Get
            Set
                ' ReferenceEquals compares instances, not text. If the field holds "A" and a
                ' separately built string "A" is assigned, the test fails, the field is replaced
                ' and PropertyChanged fires anyway. Assigning Nothing to a field that already
                ' holds Nothing is skipped.
                If (Object.ReferenceEquals(Me.IDField, value) <> true) Then
                    Me.IDField = value
                    ' The event is raised only after the field is written, so a handler that reads
                    ' ID back sees the new value.
                    Me.RaisePropertyChanged("ID")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' ID2 is the second half of the pair and is filled from InitValues(1) by the constructor.
        ''' It follows the same reference-compare rule as ID.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ID2() As String
            Get
                Return Me.ID2Field
            End Get
            Set
                ' The same instance check as ID applies here. An equal but distinct string still
                ' counts as a change and raises PropertyChanged("ID2").
                If (Object.ReferenceEquals(Me.ID2Field, value) <> true) Then
                    Me.ID2Field = value
                    Me.RaisePropertyChanged("ID2")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Handlers get this instance as sender and the property's literal name in the event
        ''' arguments. That name must stay in step with the property name for bindings to refresh.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Shared by every setter in UID. The name string passed in is forwarded unchecked, so a
        ''' typo in a setter's literal reaches listeners as is.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' PropertyChangedEvent is the hidden delegate field VB builds behind the
            ' PropertyChanged event. Copying it to a local means a handler that unsubscribes on
            ' another thread between the test and the call cannot leave a Nothing to invoke.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' With no subscribers the delegate is Nothing, and the method returns without doing
            ' anything.
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
        
        ''' <summary>
        ''' InitValues must hold at least two elements. A Nothing array throws
        ''' NullReferenceException, and an array of length 0 or 1 throws IndexOutOfRangeException.
        ''' Elements past index 1 are ignored. The DataContractSerializer does not run constructors
        ''' when it builds an object from XML, so deserialization does not need a parameterless one.
        ''' </summary>
        Public Sub New(ByVal InitValues() As String)
            MyBase.New
            ' The values go through the property setters, but no handler can be attached yet, so
            ' no event reaches anyone. If InitValues(0) is Nothing, the reference check matches
            ' the empty field and nothing is assigned.
            Me.ID = InitValues(0)
            ' ID2 is taken from the second element. For example, New UID({"7", "12"}) gives ID =
            ' "7" and ID2 = "12".
            Me.ID2 = InitValues(1)
        End Sub
        
    End Class
    
    ''' <summary>
    ''' Vehicle holds one vehicle's descriptive strings plus three Long values (Client_CusID,
    ''' Client_Vehid, TimeStamp). It has no declared constructor, so callers use the implicit
    ''' parameterless one and then set properties one at a time. Each setter may raise
    ''' PropertyChanged.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "3.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Vehicle", [Namespace]:="uri:dallanor.com/lankarnet/wcf/2012/04")>  _
    Friend Class Vehicle
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Excluded from field-based formatters for the same reason as in UID. Unknown XML elements
        ''' are kept only when the DataContract path is used.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AAIAIDField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ALLDATACarIDField As String
        
        ''' <summary>
        ''' Long has no Nothing state. A message that omits this element leaves 0, which cannot be
        ''' told apart from an explicit 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Client_CusIDField As Long
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Client_VehidField As Long
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EngSizeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private MakeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ModelField As String
        
        ''' <summary>
        ''' Odometer is a String here, while ROHeader stores Odomter as a Long. Moving a reading
        ''' between the two needs an explicit conversion, and under Option Strict a plain assignment
        ''' will not compile.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private OdometerField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PlateField As String
        
        ''' <summary>
        ''' TimeStamp is a Long whose unit and origin are not defined in this class. It is compared
        ''' and stored as a plain number.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TimeStampField As Long
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private UnitNoField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private VINField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private YearField As String
        
        ''' <summary>
        ''' Same extension bag as in UID. A Vehicle read from a newer message and sent back keeps
        ''' the elements this contract does not list.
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
        Friend Property AAIAID() As String
            Get
                Return Me.AAIAIDField
            End Get
            Set
                ' String setters in this class all use the reference check, so assigning the same
                ' text from a new string instance raises PropertyChanged even though the value did
                ' not change.
                If (Object.ReferenceEquals(Me.AAIAIDField, value) <> true) Then
                    Me.AAIAIDField = value
                    Me.RaisePropertyChanged("AAIAID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ALLDATACarID() As String
            Get
                Return Me.ALLDATACarIDField
            End Get
            Set
                ' The property name is also the element name on the wire, so its exact spelling
                ' and casing must match the other side.
                If (Object.ReferenceEquals(Me.ALLDATACarIDField, value) <> true) Then
                    Me.ALLDATACarIDField = value
                    Me.RaisePropertyChanged("ALLDATACarID")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' The element name is "Client_CusID". ROHeader uses "Client_Cusid", and XML element names
        ''' are case-sensitive, so the two contracts name this value differently.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Client_CusID() As Long
            Get
                Return Me.Client_CusIDField
            End Get
            Set
                ' Long is a value type, so Equals compares the numbers. Setting 5 over a stored 5
                ' raises no event, and setting 0 over a fresh object's default 0 raises none
                ' either.
                If (Me.Client_CusIDField.Equals(value) <> true) Then
                    Me.Client_CusIDField = value
                    Me.RaisePropertyChanged("Client_CusID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Client_Vehid() As Long
            Get
                Return Me.Client_VehidField
            End Get
            Set
                ' Same value compare as Client_CusID. This is the Long that ROHeader also carries
                ' under the same name and type.
                If (Me.Client_VehidField.Equals(value) <> true) Then
                    Me.Client_VehidField = value
                    Me.RaisePropertyChanged("Client_Vehid")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property EngSize() As String
            Get
                Return Me.EngSizeField
            End Get
            Set
                ' EngSize is free text. No format or unit is enforced, and any string, including
                ' Nothing, is accepted.
                If (Object.ReferenceEquals(Me.EngSizeField, value) <> true) Then
                    Me.EngSizeField = value
                    Me.RaisePropertyChanged("EngSize")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Make() As String
            Get
                Return Me.MakeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.MakeField, value) <> true) Then
                    Me.MakeField = value
                    Me.RaisePropertyChanged("Make")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Model() As String
            Get
                Return Me.ModelField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ModelField, value) <> true) Then
                    Me.ModelField = value
                    Me.RaisePropertyChanged("Model")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' The reading is kept as text, so values like "" or non-digits pass straight through. A
        ''' consumer that needs a number must parse it and handle failure itself.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Odometer() As String
            Get
                Return Me.OdometerField
            End Get
            Set
                If (Object.ReferenceEquals(Me.OdometerField, value) <> true) Then
                    Me.OdometerField = value
                    Me.RaisePropertyChanged("Odometer")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Plate() As String
            Get
                Return Me.PlateField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PlateField, value) <> true) Then
                    Me.PlateField = value
                    Me.RaisePropertyChanged("Plate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property TimeStamp() As Long
            Get
                Return Me.TimeStampField
            End Get
            Set
                ' A change from 0 to any other value raises PropertyChanged("TimeStamp");
                ' re-setting the same number does nothing.
                If (Me.TimeStampField.Equals(value) <> true) Then
                    Me.TimeStampField = value
                    Me.RaisePropertyChanged("TimeStamp")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property UnitNo() As String
            Get
                Return Me.UnitNoField
            End Get
            Set
                If (Object.ReferenceEquals(Me.UnitNoField, value) <> true) Then
                    Me.UnitNoField = value
                    Me.RaisePropertyChanged("UnitNo")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property VIN() As String
            Get
                Return Me.VINField
            End Get
            Set
                ' VIN is stored exactly as given. No length, checksum or case normalisation is
                ' applied.
                If (Object.ReferenceEquals(Me.VINField, value) <> true) Then
                    Me.VINField = value
                    Me.RaisePropertyChanged("VIN")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Year() As String
            Get
                Return Me.YearField
            End Get
            Set
                ' Year is a String, not a number, so "2010" and " 2010" count as different values
                ' when compared by the receiver.
                If (Object.ReferenceEquals(Me.YearField, value) <> true) Then
                    Me.YearField = value
                    Me.RaisePropertyChanged("Year")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Vehicle has its own event and raiser. These are not shared with UID or ROHeader, so a
        ''' handler attached to one instance hears only that instance.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Same pattern as UID: copy the delegate to a local, test it for Nothing, then invoke it
        ''' with the literal property name supplied by the setter.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
        
    End Class
    
    ''' <summary>
    ''' ROHeader is the widest contract here. It holds text, Long keys, Boolean flags, an Integer
    ''' and many Decimal amounts. Like Vehicle it has only the implicit constructor, and its only
    ''' behaviour is change notification on set.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "3.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ROHeader", [Namespace]:="uri:dallanor.com/lankarnet/wcf/2012/04")>  _
    Friend Class ROHeader
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AdvertField As String
        
        ''' <summary>
        ''' Archive is an Integer, not a Boolean like the other flags below. Any Integer is accepted
        ''' and none of its values has a meaning defined here.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ArchiveField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BayField As String
        
        ''' <summary>
        ''' Note the casing "Client_Cusid". It becomes the element name and differs from Vehicle's
        ''' "Client_CusID".
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Client_CusidField As Long
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Client_ROIDField As Long
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Client_VehidField As Long
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CredidField As Long
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CustomerRequestsField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DeptField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EstIDField As Long
        
        ''' <summary>
        ''' Boolean fields default to False, so a message that omits EstPending cannot be told apart
        ''' from one that sends False.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EstPendingField As Boolean
        
        ''' <summary>
        ''' Decimal fields default to 0D when absent. They keep the scale they were given; for
        ''' example, 12.50D keeps two decimal places when written out.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private InsurenceDeductibleField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private InvoiceDateField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private InvoiceIDField As Long
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LatestDateField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NoteToCustomerField As String
        
        ''' <summary>
        ''' OdomterField holds a whole number here, unlike Vehicle's string Odometer. The field name
        ''' carries the same spelling as its property and wire element.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private OdomterField As Long
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PaymentInAdvField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PoNumberField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PurgedField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ROLabMarginField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ROMarginField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ROPartsMarginField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ROStateField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ScreenLabField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ScreenLevyField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ScreenOtherField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ScreenPartsField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ScreenSubTotalField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ScreenTX1Field As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ScreenTX2Field As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ScreenTotDiscField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ScreenTotLabDiscField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ScreenTotPartDiscField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ScreenTotalField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ServiceWriterField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private StateAndNumberField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SummaryField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TStampField As Long
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private WOCompleteField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private WODateField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private WODeletedField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private WOIDField As Long
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private WOVoidField As Boolean
        
        ''' <summary>
        ''' Same extension bag as the other two classes, and likewise skipped by field-based
        ''' formatters through NonSerialized.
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
        Friend Property Advert() As String
            Get
                Return Me.AdvertField
            End Get
            Set
                If (Object.ReferenceEquals(Me.AdvertField, value) <> true) Then
                    Me.AdvertField = value
                    Me.RaisePropertyChanged("Advert")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Archive() As Integer
            Get
                Return Me.ArchiveField
            End Get
            Set
                ' Integer compare by value. Setting 1 over a stored 1 raises no event.
                If (Me.ArchiveField.Equals(value) <> true) Then
                    Me.ArchiveField = value
                    Me.RaisePropertyChanged("Archive")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Bay() As String
            Get
                Return Me.BayField
            End Get
            Set
                If (Object.ReferenceEquals(Me.BayField, value) <> true) Then
                    Me.BayField = value
                    Me.RaisePropertyChanged("Bay")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Client_Cusid() As Long
            Get
                Return Me.Client_CusidField
            End Get
            Set
                ' Compared by value like every other Long here. The event name passed is the exact
                ' property spelling "Client_Cusid", which bindings must use.
                If (Me.Client_CusidField.Equals(value) <> true) Then
                    Me.Client_CusidField = value
                    Me.RaisePropertyChanged("Client_Cusid")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Client_ROID() As Long
            Get
                Return Me.Client_ROIDField
            End Get
            Set
                If (Me.Client_ROIDField.Equals(value) <> true) Then
                    Me.Client_ROIDField = value
                    Me.RaisePropertyChanged("Client_ROID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Client_Vehid() As Long
            Get
                Return Me.Client_VehidField
            End Get
            Set
                If (Me.Client_VehidField.Equals(value) <> true) Then
                    Me.Client_VehidField = value
                    Me.RaisePropertyChanged("Client_Vehid")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Credid is a Long with default 0. Nothing in this class ties it to any other property.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Credid() As Long
            Get
                Return Me.CredidField
            End Get
            Set
                If (Me.CredidField.Equals(value) <> true) Then
                    Me.CredidField = value
                    Me.RaisePropertyChanged("Credid")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property CustomerRequests() As String
            Get
                Return Me.CustomerRequestsField
            End Get
            Set
                If (Object.ReferenceEquals(Me.CustomerRequestsField, value) <> true) Then
                    Me.CustomerRequestsField = value
                    Me.RaisePropertyChanged("CustomerRequests")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Dept() As String
            Get
                Return Me.DeptField
            End Get
            Set
                If (Object.ReferenceEquals(Me.DeptField, value) <> true) Then
                    Me.DeptField = value
                    Me.RaisePropertyChanged("Dept")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property EstID() As Long
            Get
                Return Me.EstIDField
            End Get
            Set
                If (Me.EstIDField.Equals(value) <> true) Then
                    Me.EstIDField = value
                    Me.RaisePropertyChanged("EstID")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Boolean Equals compares by value, so only a real flip between True and False raises
        ''' PropertyChanged("EstPending").
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property EstPending() As Boolean
            Get
                Return Me.EstPendingField
            End Get
            Set
                If (Me.EstPendingField.Equals(value) <> true) Then
                    Me.EstPendingField = value
                    Me.RaisePropertyChanged("EstPending")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property InsurenceDeductible() As Decimal
            Get
                Return Me.InsurenceDeductibleField
            End Get
            Set
                ' Decimal.Equals compares numeric value and ignores scale. With 1.0D stored,
                ' setting 1.00D tests equal, so the field keeps 1.0D and no event fires. The
                ' stored scale, and so the written text, stays as it was.
                If (Me.InsurenceDeductibleField.Equals(value) <> true) Then
                    Me.InsurenceDeductibleField = value
                    Me.RaisePropertyChanged("InsurenceDeductible")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Dates in this class are plain strings. No parsing, culture or format is applied on get,
        ''' set or serialization.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property InvoiceDate() As String
            Get
                Return Me.InvoiceDateField
            End Get
            Set
                If (Object.ReferenceEquals(Me.InvoiceDateField, value) <> true) Then
                    Me.InvoiceDateField = value
                    Me.RaisePropertyChanged("InvoiceDate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property InvoiceID() As Long
            Get
                Return Me.InvoiceIDField
            End Get
            Set
                If (Me.InvoiceIDField.Equals(value) <> true) Then
                    Me.InvoiceIDField = value
                    Me.RaisePropertyChanged("InvoiceID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property LatestDate() As String
            Get
                Return Me.LatestDateField
            End Get
            Set
                If (Object.ReferenceEquals(Me.LatestDateField, value) <> true) Then
                    Me.LatestDateField = value
                    Me.RaisePropertyChanged("LatestDate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property NoteToCustomer() As String
            Get
                Return Me.NoteToCustomerField
            End Get
            Set
                If (Object.ReferenceEquals(Me.NoteToCustomerField, value) <> true) Then
                    Me.NoteToCustomerField = value
                    Me.RaisePropertyChanged("NoteToCustomer")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' The element name is "Odomter" because no DataMember Name is given. Correcting the
        ''' spelling would change the wire element, and a peer sending "Odomter" would then land in
        ''' ExtensionData instead.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Odomter() As Long
            Get
                Return Me.OdomterField
            End Get
            Set
                If (Me.OdomterField.Equals(value) <> true) Then
                    Me.OdomterField = value
                    Me.RaisePropertyChanged("Odomter")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property PaymentInAdv() As Decimal
            Get
                Return Me.PaymentInAdvField
            End Get
            Set
                ' Same scale-ignoring Decimal compare as InsurenceDeductible. A new value that
                ' differs only in trailing zeros is not stored.
                If (Me.PaymentInAdvField.Equals(value) <> true) Then
                    Me.PaymentInAdvField = value
                    Me.RaisePropertyChanged("PaymentInAdv")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property PoNumber() As String
            Get
                Return Me.PoNumberField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PoNumberField, value) <> true) Then
                    Me.PoNumberField = value
                    Me.RaisePropertyChanged("PoNumber")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Purged() As Boolean
            Get
                Return Me.PurgedField
            End Get
            Set
                ' Purged, like the WO flags below, is independent. Setting it does not change any
                ' other property.
                If (Me.PurgedField.Equals(value) <> true) Then
                    Me.PurgedField = value
                    Me.RaisePropertyChanged("Purged")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ROLabMargin() As Decimal
            Get
                Return Me.ROLabMarginField
            End Get
            Set
                If (Me.ROLabMarginField.Equals(value) <> true) Then
                    Me.ROLabMarginField = value
                    Me.RaisePropertyChanged("ROLabMargin")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ROMargin() As Decimal
            Get
                Return Me.ROMarginField
            End Get
            Set
                ' ROMargin, ROLabMargin and ROPartsMargin are stored separately. No property here
                ' derives one from the others, so keeping them consistent is the caller's job.
                If (Me.ROMarginField.Equals(value) <> true) Then
                    Me.ROMarginField = value
                    Me.RaisePropertyChanged("ROMargin")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ROPartsMargin() As Decimal
            Get
                Return Me.ROPartsMarginField
            End Get
            Set
                If (Me.ROPartsMarginField.Equals(value) <> true) Then
                    Me.ROPartsMarginField = value
                    Me.RaisePropertyChanged("ROPartsMargin")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ROState() As String
            Get
                Return Me.ROStateField
            End Get
            Set
                ' ROState is free text compared by reference. ROHeader does not check it against
                ' StateAndNumber or any flag.
                If (Object.ReferenceEquals(Me.ROStateField, value) <> true) Then
                    Me.ROStateField = value
                    Me.RaisePropertyChanged("ROState")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ScreenLab() As Decimal
            Get
                Return Me.ScreenLabField
            End Get
            Set
                ' The Screen amounts are only carried. No setter here recomputes ScreenSubTotal or
                ' ScreenTotal when a part changes, so a caller that updates ScreenLab must also
                ' set any total it expects to match.
                If (Me.ScreenLabField.Equals(value) <> true) Then
                    Me.ScreenLabField = value
                    Me.RaisePropertyChanged("ScreenLab")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ScreenLevy() As Decimal
            Get
                Return Me.ScreenLevyField
            End Get
            Set
                If (Me.ScreenLevyField.Equals(value) <> true) Then
                    Me.ScreenLevyField = value
                    Me.RaisePropertyChanged("ScreenLevy")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ScreenOther() As Decimal
            Get
                Return Me.ScreenOtherField
            End Get
            Set
                If (Me.ScreenOtherField.Equals(value) <> true) Then
                    Me.ScreenOtherField = value
                    Me.RaisePropertyChanged("ScreenOther")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ScreenParts() As Decimal
            Get
                Return Me.ScreenPartsField
            End Get
            Set
                If (Me.ScreenPartsField.Equals(value) <> true) Then
                    Me.ScreenPartsField = value
                    Me.RaisePropertyChanged("ScreenParts")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ScreenSubTotal() As Decimal
            Get
                Return Me.ScreenSubTotalField
            End Get
            Set
                ' ScreenSubTotal is not computed from ScreenLab, ScreenParts, ScreenOther or
                ' ScreenLevy. Whatever value is assigned is what gets serialized.
                If (Me.ScreenSubTotalField.Equals(value) <> true) Then
                    Me.ScreenSubTotalField = value
                    Me.RaisePropertyChanged("ScreenSubTotal")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ScreenTX1() As Decimal
            Get
                Return Me.ScreenTX1Field
            End Get
            Set
                ' ScreenTX1 and ScreenTX2 are two separate Decimal amounts, each with its own
                ' change event.
                If (Me.ScreenTX1Field.Equals(value) <> true) Then
                    Me.ScreenTX1Field = value
                    Me.RaisePropertyChanged("ScreenTX1")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ScreenTX2() As Decimal
            Get
                Return Me.ScreenTX2Field
            End Get
            Set
                If (Me.ScreenTX2Field.Equals(value) <> true) Then
                    Me.ScreenTX2Field = value
                    Me.RaisePropertyChanged("ScreenTX2")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ScreenTotDisc() As Decimal
            Get
                Return Me.ScreenTotDiscField
            End Get
            Set
                ' The three discount totals are set independently, so ScreenTotDisc is not forced
                ' to equal ScreenTotLabDisc plus ScreenTotPartDisc.
                If (Me.ScreenTotDiscField.Equals(value) <> true) Then
                    Me.ScreenTotDiscField = value
                    Me.RaisePropertyChanged("ScreenTotDisc")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ScreenTotLabDisc() As Decimal
            Get
                Return Me.ScreenTotLabDiscField
            End Get
            Set
                If (Me.ScreenTotLabDiscField.Equals(value) <> true) Then
                    Me.ScreenTotLabDiscField = value
                    Me.RaisePropertyChanged("ScreenTotLabDisc")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ScreenTotPartDisc() As Decimal
            Get
                Return Me.ScreenTotPartDiscField
            End Get
            Set
                If (Me.ScreenTotPartDiscField.Equals(value) <> true) Then
                    Me.ScreenTotPartDiscField = value
                    Me.RaisePropertyChanged("ScreenTotPartDisc")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ScreenTotal() As Decimal
            Get
                Return Me.ScreenTotalField
            End Get
            Set
                ' ScreenTotal is written only by its setter. Assigning 0D over the default 0D
                ' raises nothing, and neither does a value that differs only in scale.
                If (Me.ScreenTotalField.Equals(value) <> true) Then
                    Me.ScreenTotalField = value
                    Me.RaisePropertyChanged("ScreenTotal")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ServiceWriter() As String
            Get
                Return Me.ServiceWriterField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ServiceWriterField, value) <> true) Then
                    Me.ServiceWriterField = value
                    Me.RaisePropertyChanged("ServiceWriter")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property StateAndNumber() As String
            Get
                Return Me.StateAndNumberField
            End Get
            Set
                ' StateAndNumber is independent text. Setting it changes neither ROState nor WOID.
                If (Object.ReferenceEquals(Me.StateAndNumberField, value) <> true) Then
                    Me.StateAndNumberField = value
                    Me.RaisePropertyChanged("StateAndNumber")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Summary() As String
            Get
                Return Me.SummaryField
            End Get
            Set
                If (Object.ReferenceEquals(Me.SummaryField, value) <> true) Then
                    Me.SummaryField = value
                    Me.RaisePropertyChanged("Summary")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' TStamp is a Long like Vehicle's TimeStamp, but the element name differs ("TStamp" versus
        ''' "TimeStamp"), so the two cannot be mapped by name.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property TStamp() As Long
            Get
                Return Me.TStampField
            End Get
            Set
                If (Me.TStampField.Equals(value) <> true) Then
                    Me.TStampField = value
                    Me.RaisePropertyChanged("TStamp")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property WOComplete() As Boolean
            Get
                Return Me.WOCompleteField
            End Get
            Set
                If (Me.WOCompleteField.Equals(value) <> true) Then
                    Me.WOCompleteField = value
                    Me.RaisePropertyChanged("WOComplete")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property WODate() As String
            Get
                Return Me.WODateField
            End Get
            Set
                If (Object.ReferenceEquals(Me.WODateField, value) <> true) Then
                    Me.WODateField = value
                    Me.RaisePropertyChanged("WODate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property WODeleted() As Boolean
            Get
                Return Me.WODeletedField
            End Get
            Set
                If (Me.WODeletedField.Equals(value) <> true) Then
                    Me.WODeletedField = value
                    Me.RaisePropertyChanged("WODeleted")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property WOID() As Long
            Get
                Return Me.WOIDField
            End Get
            Set
                ' WOID is a Long key defaulting to 0. An omitted element and an explicit 0 look
                ' the same after deserialization.
                If (Me.WOIDField.Equals(value) <> true) Then
                    Me.WOIDField = value
                    Me.RaisePropertyChanged("WOID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property WOVoid() As Boolean
            Get
                Return Me.WOVoidField
            End Get
            Set
                ' Each WO Boolean raises only its own event. Setting WOVoid does not clear
                ' WOComplete or touch WODeleted.
                If (Me.WOVoidField.Equals(value) <> true) Then
                    Me.WOVoidField = value
                    Me.RaisePropertyChanged("WOVoid")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' ROHeader's own change event. With many DataMember properties, a handler may get one call
        ''' per property when callers fill a header field by field.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Same local-copy invoke as in UID and Vehicle. Handlers run on the thread that called the
        ''' setter, inside that setter call.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
        
    End Class
    
End Namespace
