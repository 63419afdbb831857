Option Strict On
Option Explicit On

Imports System.Runtime.Serialization

Namespace Renranor.DallanorNET.AIUploadSVC
    
    ''' <summary>
    ''' The data contract Name and Namespace must match the service's contract exactly, or the
    ''' service will not recognize the payload.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "3.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="VendorTrans", [Namespace]:="uri:dallanor.com/lankarnet/wcf/2012/04"),  _
     System.SerializableAttribute()>  _
    Friend Class VendorTrans
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Holds members the service sends that this class does not declare, so they survive a
        ''' read-modify-send round trip. NonSerialized only affects formatters using
        ''' SerializableAttribute, not DataContractSerializer.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' OptionalField lets binary deserialization succeed when a stream lacks this field. The
        ''' fields are in alphabetical order, which is the default data member order when no Order
        ''' is given.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CoreCostField As Decimal

        ''' <summary>
        ''' Cost, CoreCost and SellingPrice are independent fields. Nothing in this class derives
        ''' one from another, so any margin or total is computed by whoever reads them.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CostField As Decimal

        ''' <summary>
        ''' When an incoming message omits this element, the field keeps its default of 0, so a zero
        ''' here cannot be told apart from a missing value.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private InventoryIDField As Long

        ''' <summary>
        ''' A string left as Nothing is still written, as an element marked nil, because the
        ''' DataMember attributes below leave EmitDefaultValue at its default of True.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private MechUserIDField As String

        ''' <summary>
        ''' No length or content limit is applied anywhere in this class; whatever text the caller
        ''' assigns is sent unchanged.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PartDescriptionField As String

        ''' <summary>
        ''' Kept as a String rather than a number, so leading zeros and letters in a part number
        ''' survive the round trip.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PartNumberField As String

        ''' <summary>
        ''' Decimal, so fractional quantities such as 2.5 are carried exactly, without the binary
        ''' rounding a Double would add.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private QTYField As Decimal

        ''' <summary>
        ''' Like the other amounts, this accepts zero and negative values; its setter has no range
        ''' check.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SellingPriceField As Decimal

        ''' <summary>
        ''' Only a number here; nothing in this file looks it up among Vendor instances or checks
        ''' that it exists.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SupplierIDField As Long

        ''' <summary>
        ''' A Long rather than a Date, so the serializer writes a bare integer and no DateTimeKind
        ''' or time-zone offset applies.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TimeStampField As Long

        ''' <summary>
        ''' The date travels as a String, so its format is whatever the caller assigns; nothing here
        ''' parses or checks it.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TransactionDateField As String

        ''' <summary>
        ''' Also defaults to 0 when unset. Assigning 0 to a fresh instance raises no event through
        ''' the setter below, since the value does not change.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TransactionIDField As Long

        ''' <summary>
        ''' An Integer rather than an enum, so any value, including codes the service may not know,
        ''' passes through without a check.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TransactionTypeField As Integer

        ''' <summary>
        ''' The serializer fills this while reading a message and writes its contents back out when
        ''' this object is sent again. Setting it to Nothing drops those kept members.
        ''' </summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "3.0.0.0")>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        ''' <summary>
        ''' DataMember without a Name serializes under the property name, so renaming a property
        ''' changes the wire contract. Friend members still serialize, because DataMember is not
        ''' limited to public members.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property CoreCost() As Decimal
            Get
                Return Me.CoreCostField
            End Get
            Set(ByVal value As Decimal)
                ' The Equals check suppresses the event when the value is unchanged. Decimal
                ' equality ignores scale, so setting 1.00 over 1.0 raises nothing.
                If (Me.CoreCostField.Equals(value) <> True) Then
                    Me.CoreCostField = value
                    ' The field is written before the event fires, so a handler that reads
                    ' CoreCost sees the new value. If a handler throws, the exception leaves the
                    ' setter, but the field has already changed.
                    Me.RaisePropertyChanged("CoreCost")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Cost() As Decimal
            Get
                Return Me.CostField
            End Get
            Set(ByVal value As Decimal)
                ' Same guard as CoreCost: assigning the value already held is a no-op that raises
                ' nothing.
                If (Me.CostField.Equals(value) <> True) Then
                    Me.CostField = value
                    Me.RaisePropertyChanged("Cost")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property InventoryID() As Long
            Get
                Return Me.InventoryIDField
            End Get
            Set(ByVal value As Long)
                ' Long.Equals compares values, so setting 5 when the field holds 5 raises nothing,
                ' while setting 6 raises one event.
                If (Me.InventoryIDField.Equals(value) <> True) Then
                    Me.InventoryIDField = value
                    Me.RaisePropertyChanged("InventoryID")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property MechUserID() As String
            Get
                Return Me.MechUserIDField
            End Get
            Set(ByVal value As String)
                ' Strings are compared by reference, so assigning an equal string from a different
                ' instance still raises PropertyChanged. Assigning Nothing over Nothing does not.
                If (Object.ReferenceEquals(Me.MechUserIDField, value) <> True) Then
                    Me.MechUserIDField = value
                    Me.RaisePropertyChanged("MechUserID")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property PartDescription() As String
            Get
                Return Me.PartDescriptionField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.PartDescriptionField, value) <> True) Then
                    ' Assigning Nothing over a non-empty description counts as a change by
                    ' reference, so the field is cleared and the event fires.
                    Me.PartDescriptionField = value
                    Me.RaisePropertyChanged("PartDescription")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property PartNumber() As String
            Get
                Return Me.PartNumberField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.PartNumberField, value) <> True) Then
                    ' The name passed here must match the property name exactly; a typo would
                    ' notify listeners about a property that does not exist.
                    Me.PartNumberField = value
                    Me.RaisePropertyChanged("PartNumber")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property QTY() As Decimal
            Get
                Return Me.QTYField
            End Get
            Set(ByVal value As Decimal)
                ' Zero and negative quantities pass this guard like any other value; only an equal
                ' value is filtered out.
                If (Me.QTYField.Equals(value) <> True) Then
                    Me.QTYField = value
                    Me.RaisePropertyChanged("QTY")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property SellingPrice() As Decimal
            Get
                Return Me.SellingPriceField
            End Get
            Set(ByVal value As Decimal)
                If (Me.SellingPriceField.Equals(value) <> True) Then
                    ' Handlers run synchronously on the thread that calls this setter; nothing
                    ' here marshals the event to another thread.
                    Me.SellingPriceField = value
                    Me.RaisePropertyChanged("SellingPrice")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property SupplierID() As Long
            Get
                Return Me.SupplierIDField
            End Get
            Set(ByVal value As Long)
                ' Equality is numeric, so reassigning the same supplier number, for example 12
                ' over 12, produces no event.
                If (Me.SupplierIDField.Equals(value) <> True) Then
                    Me.SupplierIDField = value
                    Me.RaisePropertyChanged("SupplierID")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property TimeStamp() As Long
            Get
                Return Me.TimeStampField
            End Get
            Set(ByVal value As Long)
                ' A plain Long comparison: assigning the same integer raises nothing, whatever
                ' that integer represents.
                If (Me.TimeStampField.Equals(value) <> True) Then
                    Me.TimeStampField = value
                    Me.RaisePropertyChanged("TimeStamp")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property TransactionDate() As String
            Get
                Return Me.TransactionDateField
            End Get
            Set(ByVal value As String)
                ' Setting Nothing when the field already holds Nothing passes ReferenceEquals, so
                ' clearing an unset date raises nothing.
                If (Object.ReferenceEquals(Me.TransactionDateField, value) <> True) Then
                    Me.TransactionDateField = value
                    Me.RaisePropertyChanged("TransactionDate")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property TransactionID() As Long
            Get
                Return Me.TransactionIDField
            End Get
            Set(ByVal value As Long)
                If (Me.TransactionIDField.Equals(value) <> True) Then
                    ' TransactionID is not treated as a key here. Changing it only updates the
                    ' field and notifies, with no uniqueness check.
                    Me.TransactionIDField = value
                    Me.RaisePropertyChanged("TransactionID")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property TransactionType() As Integer
            Get
                Return Me.TransactionTypeField
            End Get
            Set(ByVal value As Integer)
                If (Me.TransactionTypeField.Equals(value) <> True) Then
                    ' Integer.Equals compares values, so assigning 0 to an instance that was never
                    ' set raises no event, because 0 is already the default.
                    Me.TransactionTypeField = value
                    Me.RaisePropertyChanged("TransactionType")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Subscribers are not a data member, so an instance produced by DataContractSerializer
        ''' starts with no handlers attached.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' VB's RaiseEvent does nothing when no handler is attached, so setters need no listener
        ''' check.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Each raise builds a new PropertyChangedEventArgs that carries only the name string,
            ' so listeners must read the property again to get its value.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Same contract namespace and change-notification pattern as VendorTrans, carrying only three
    ''' members.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "3.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Vendor", [Namespace]:="uri:dallanor.com/lankarnet/wcf/2012/04"),  _
     System.SerializableAttribute()>  _
    Friend Class Vendor
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Same round-trip store as in VendorTrans: unknown members sent by the service are kept
        ''' here and written back on the next send.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' Data members serialize in ordinal name order, so a Vendor is written as ClientSupID,
        ''' then SupplierName, then VendorTel.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ClientSupIDField As Long

        ''' <summary>
        ''' Defaults to Nothing and is sent as a nil element if never set.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SupplierNameField As String

        ''' <summary>
        ''' Free text with no format check; digits, spaces and symbols all pass through as given.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private VendorTelField As String

        ''' <summary>
        ''' Setting this to Nothing discards any members kept from a message the service sent
        ''' earlier.
        ''' </summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "3.0.0.0")>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ClientSupID() As Long
            Get
                Return Me.ClientSupIDField
            End Get
            Set(ByVal value As Long)
                ' Long comparison by value: assigning the number already held raises no event.
                If (Me.ClientSupIDField.Equals(value) <> True) Then
                    Me.ClientSupIDField = value
                    Me.RaisePropertyChanged("ClientSupID")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property SupplierName() As String
            Get
                Return Me.SupplierNameField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.SupplierNameField, value) <> True) Then
                    ' The field is set before notifying, so a handler reading SupplierName gets
                    ' the new text.
                    Me.SupplierNameField = value
                    Me.RaisePropertyChanged("SupplierName")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property VendorTel() As String
            Get
                Return Me.VendorTelField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.VendorTelField, value) <> True) Then
                    ' Assigning Nothing fires the event only when a number was held before;
                    ' Nothing over Nothing is silent.
                    Me.VendorTelField = value
                    Me.RaisePropertyChanged("VendorTel")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Handlers are called synchronously, in the order they were attached, inside the setter
        ''' that changed the value.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Works like VendorTrans.RaisePropertyChanged; the name is passed through without
            ' validation.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Same contract pattern as VendorTrans. Numeric members default to 0 and strings to Nothing
    ''' when a caller leaves them unset.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "3.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="GL", [Namespace]:="uri:dallanor.com/lankarnet/wcf/2012/04"),  _
     System.SerializableAttribute()>  _
    Friend Class GL
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Unknown members sent by the service for a GL are kept here and written out again when
        ''' the same instance is sent back.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' No trimming or case change is applied to the account name before it is sent.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AccountNameField As String

        ''' <summary>
        ''' A String rather than an enum, so this side does not enforce any set of allowed account
        ''' types.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AccountTypeField As String

        ''' <summary>
        ''' The sign is not restricted, so positive and negative amounts are both sent exactly as
        ''' the Decimal holds them.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AmountField As Decimal

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CHIDField As Long

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FiveTypeNameField As String

        ''' <summary>
        ''' Nothing here checks that this number matches another GL's RowID; it is sent as given.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ParentIDField As Long

        ''' <summary>
        ''' Defaults to 0 when unset, and the serializer writes that as an ordinary 0 element.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RowIDField As Long

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SrcModField As String

        ''' <summary>
        ''' A Long like ParentID, with no range check, so negative values are accepted.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SubLevelField As Long

        ''' <summary>
        ''' Like VendorTrans.TransactionDate, this is a plain String on the wire, with no format
        ''' enforced here.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TransDateField As String

        ''' <summary>
        ''' Ordinal ordering puts TransDate before TransactionID, because uppercase D sorts before
        ''' lowercase a; the field order here matches that.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TransactionIDField As Long

        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "3.0.0.0")>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property AccountName() As String
            Get
                Return Me.AccountNameField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.AccountNameField, value) <> True) Then
                    Me.AccountNameField = value
                    Me.RaisePropertyChanged("AccountName")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property AccountType() As String
            Get
                Return Me.AccountTypeField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.AccountTypeField, value) <> True) Then
                    Me.AccountTypeField = value
                    Me.RaisePropertyChanged("AccountType")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Amount() As Decimal
            Get
                Return Me.AmountField
            End Get
            Set(ByVal value As Decimal)
                If (Me.AmountField.Equals(value) <> True) Then
                    Me.AmountField = value
                    Me.RaisePropertyChanged("Amount")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property CHID() As Long
            Get
                Return Me.CHIDField
            End Get
            Set(ByVal value As Long)
                ' Value comparison on a Long: reassigning the same number raises nothing.
                If (Me.CHIDField.Equals(value) <> True) Then
                    Me.CHIDField = value
                    Me.RaisePropertyChanged("CHID")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property FiveTypeName() As String
            Get
                Return Me.FiveTypeNameField
            End Get
            Set(ByVal value As String)
                ' The guard skips only the same reference, or Nothing over Nothing; every other
                ' assignment notifies.
                If (Object.ReferenceEquals(Me.FiveTypeNameField, value) <> True) Then
                    Me.FiveTypeNameField = value
                    Me.RaisePropertyChanged("FiveTypeName")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ParentID() As Long
            Get
                Return Me.ParentIDField
            End Get
            Set(ByVal value As Long)
                ' Assigning 0 to a fresh instance raises nothing, since 0 is already the default.
                If (Me.ParentIDField.Equals(value) <> True) Then
                    Me.ParentIDField = value
                    Me.RaisePropertyChanged("ParentID")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property RowID() As Long
            Get
                Return Me.RowIDField
            End Get
            Set(ByVal value As Long)
                ' Only the numeric value is compared; no check against other GL rows happens here.
                If (Me.RowIDField.Equals(value) <> True) Then
                    Me.RowIDField = value
                    Me.RaisePropertyChanged("RowID")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property SrcMod() As String
            Get
                Return Me.SrcModField
            End Get
            Set(ByVal value As String)
                ' Like the other String setters, this fires on any new reference, even one with
                ' identical text.
                If (Object.ReferenceEquals(Me.SrcModField, value) <> True) Then
                    Me.SrcModField = value
                    Me.RaisePropertyChanged("SrcMod")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property SubLevel() As Long
            Get
                Return Me.SubLevelField
            End Get
            Set(ByVal value As Long)
                ' Equal values are filtered out; any other Long, including a negative one, is
                ' stored and announced.
                If (Me.SubLevelField.Equals(value) <> True) Then
                    Me.SubLevelField = value
                    Me.RaisePropertyChanged("SubLevel")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property TransDate() As String
            Get
                Return Me.TransDateField
            End Get
            Set(ByVal value As String)
                ' The text is stored exactly as given, with no parsing, so an unreadable date is
                ' still accepted and notified.
                If (Object.ReferenceEquals(Me.TransDateField, value) <> True) Then
                    Me.TransDateField = value
                    Me.RaisePropertyChanged("TransDate")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property TransactionID() As Long
            Get
                Return Me.TransactionIDField
            End Get
            Set(ByVal value As Long)
                ' Same value-based guard as VendorTrans.TransactionID; the two classes do not
                ' share state.
                If (Me.TransactionIDField.Equals(value) <> True) Then
                    Me.TransactionIDField = value
                    Me.RaisePropertyChanged("TransactionID")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Handlers attached here are not serialized with the data, so a GL read from a message
        ''' starts with none.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' A new event-args object is built on each raise, carrying only the property name.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    '''<summary>
    '''Represents a Class used to keep track of the last Data Uploaded From a Client
    '''</summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "3.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ClientUploadStats", [Namespace]:="uri:dallanor.com/lankarnet/wcf/2012/04"),  _
     System.SerializableAttribute()>  _
    Friend Class ClientUploadStats
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' The same round-trip store as the other contracts in this file, for members this class
        ''' does not declare.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' A ClientID of 0 is both the default and what a message without this element leaves
        ''' behind.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ClientIDField As Long

        ''' <summary>
        ''' DataContractSerializer writes this with its DateTimeKind: Utc gets a Z, Local gets an
        ''' offset, and Unspecified gets neither.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LastUploadField As Date

        ''' <summary>
        ''' Setting this to Nothing drops members received from the service, so they are not sent
        ''' back.
        ''' </summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "3.0.0.0")>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ClientID() As Long
            Get
                Return Me.ClientIDField
            End Get
            Set(ByVal value As Long)
                ' Long value comparison: assigning the current ID raises no event.
                If (Me.ClientIDField.Equals(value) <> True) Then
                    Me.ClientIDField = value
                    Me.RaisePropertyChanged("ClientID")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A Date, unlike the String dates in VendorTrans and GL, so the serializer must parse it
        ''' when reading and rejects a malformed value.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property LastUpload() As Date
            Get
                Return Me.LastUploadField
            End Get
            Set(ByVal value As Date)
                ' DateTime.Equals compares ticks only, so a change of Kind alone with the same
                ' ticks raises no event.
                If (Me.LastUploadField.Equals(value) <> True) Then
                    Me.LastUploadField = value
                    ' Raised after the field holds the new Date, so handlers read the updated
                    ' time.
                    Me.RaisePropertyChanged("LastUpload")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Handlers run synchronously inside the LastUpload or ClientID setter that triggered them.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Builds one event-args object per change, carrying only the property name.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' ConfigurationName is the value the contract attribute of a client endpoint in config must
    ''' use. Namespace must equal the service's, or the actions below will not match.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute([Namespace]:="uri:dallanor.com/lankarnet/wcf/2012/04", ConfigurationName:="Renranor.DallanorNET.AIUploadSVC.IAIUpload")>  _
    Friend Interface IAIUpload

        ''' <summary>
        ''' Each Action routes the request and each ReplyAction the response. The strings and the
        ''' parameter names, which become wire element names, must stay as the service defines them.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="uri:dallanor.com/lankarnet/wcf/2012/04/IAIUpload/SendCustomers", ReplyAction:="uri:dallanor.com/lankarnet/wcf/2012/04/IAIUpload/SendCustomersResponse")>  _
        Function SendCustomers(ByVal ClientID As Long, ByVal CustomerList() As Customer, ByVal oI As UID) As Boolean

        ''' <summary>
        ''' Passing Nothing for the list sends a nil element, while an empty array sends an empty
        ''' one, so the service receives two distinct cases.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="uri:dallanor.com/lankarnet/wcf/2012/04/IAIUpload/SendVehicles", ReplyAction:="uri:dallanor.com/lankarnet/wcf/2012/04/IAIUpload/SendVehiclesResponse")>  _
        Function SendVehicles(ByVal ClientID As Long, ByVal VehicleList() As Vehicle, ByVal oI As UID) As Boolean

        ''' <summary>
        ''' All three lists travel in one message, so the call succeeds or fails as a whole. Nothing
        ''' on this side compares their lengths.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="uri:dallanor.com/lankarnet/wcf/2012/04/IAIUpload/SendRO", ReplyAction:="uri:dallanor.com/lankarnet/wcf/2012/04/IAIUpload/SendROResponse")>  _
        Function SendRO(ByVal ClientID As Long, ByVal ROHList() As ROHeader, ByVal RODList() As RODetail, ByVal ROPList() As ROPayment, ByVal oI As UID) As Boolean

        ''' <summary>
        ''' chkSumTot and csType are passed as plain numbers and are not interpreted on this side;
        ''' only the service decides the Boolean it returns.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="uri:dallanor.com/lankarnet/wcf/2012/04/IAIUpload/GetCheckSum", ReplyAction:="uri:dallanor.com/lankarnet/wcf/2012/04/IAIUpload/GetCheckSumResponse")>  _
        Function GetCheckSum(ByVal ClientID As Long, ByVal chkSumTot As Long, ByVal csType As Short, ByVal oI As UID) As Boolean

        ''' <summary>
        ''' Start is a Long while Count is an Integer, so a page can begin far into a large range
        ''' but holds at most Integer.MaxValue items. A nil reply arrives as Nothing rather than as
        ''' an empty array.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="uri:dallanor.com/lankarnet/wcf/2012/04/IAIUpload/GetCheckSumD", ReplyAction:="uri:dallanor.com/lankarnet/wcf/2012/04/IAIUpload/GetCheckSumDResponse")>  _
        Function GetCheckSumD(ByVal ClientID As Long, ByVal Start As Long, ByVal Count As Integer, ByVal csType As Short, ByVal oI As UID) As CheckSum()

        ''' <summary>
        ''' This returns nothing but is not IsOneWay, so the caller still waits for a reply, and
        ''' service faults still surface as exceptions.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="uri:dallanor.com/lankarnet/wcf/2012/04/IAIUpload/SendCleanUp", ReplyAction:="uri:dallanor.com/lankarnet/wcf/2012/04/IAIUpload/SendCleanUpResponse")>  _
        Sub SendCleanUp(ByVal ClientID As Long, ByVal lstChkSum() As CleanUp, ByVal oI As UID)

        ''' <summary>
        ''' Takes a ClientInfoSettings but answers with a ClientUploadSettings, the same type that
        ''' GetClientSettings returns and SetClientSettings accepts.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="uri:dallanor.com/lankarnet/wcf/2012/04/IAIUpload/SendClientSettings", ReplyAction:="uri:dallanor.com/lankarnet/wcf/2012/04/IAIUpload/SendClientSettingsResponse")>  _
        Function SendClientSettings(ByVal ClientID As Long, ByVal oSettings As ClientInfoSettings, ByVal oI As UID) As ClientUploadSettings

        ''' <summary>
        ''' Each VendorTrans in the array is written with its ExtensionData, so members kept from
        ''' earlier reads go back to the service.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="uri:dallanor.com/lankarnet/wcf/2012/04/IAIUpload/SendVendorTrans", ReplyAction:="uri:dallanor.com/lankarnet/wcf/2012/04/IAIUpload/SendVendorTransResponse")>  _
        Function SendVendorTrans(ByVal ClientID As Long, ByVal TransList() As VendorTrans, ByVal oI As UID) As Boolean

        ''' <summary>
        ''' Sends Vendor records, whose only declared members on this side are ClientSupID,
        ''' SupplierName and VendorTel.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="uri:dallanor.com/lankarnet/wcf/2012/04/IAIUpload/SendVendors", ReplyAction:="uri:dallanor.com/lankarnet/wcf/2012/04/IAIUpload/SendVendorsResponse")>  _
        Function SendVendors(ByVal ClientID As Long, ByVal Vendors() As Vendor, ByVal oI As UID) As Boolean

        ''' <summary>
        ''' The Boolean reply comes back as is; a service fault arrives as an exception, not as
        ''' False.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="uri:dallanor.com/lankarnet/wcf/2012/04/IAIUpload/SendGL", ReplyAction:="uri:dallanor.com/lankarnet/wcf/2012/04/IAIUpload/SendGLResponse")>  _
        Function SendGL(ByVal ClientID As Long, ByVal GLList() As GL, ByVal oI As UID) As Boolean

        ''' <summary>
        ''' Also a two-way call despite being a Sub. Per the summary below, the target client is
        ''' taken from ClientSettings.ClientID, not from a separate argument.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="uri:dallanor.com/lankarnet/wcf/2012/04/IAIUpload/SetClientSettings", ReplyAction:="uri:dallanor.com/lankarnet/wcf/2012/04/IAIUpload/SetClientSettingsResponse")>  _
        Sub SetClientSettings(ByVal ClientSettings As ClientUploadSettings, ByVal oI As UID)

        ''' <summary>
        ''' Returns the same settings type that SetClientSettings sends, so a read-modify-write
        ''' cycle can pass the returned object straight back.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="uri:dallanor.com/lankarnet/wcf/2012/04/IAIUpload/GetClientSettings", ReplyAction:="uri:dallanor.com/lankarnet/wcf/2012/04/IAIUpload/GetClientSettingsResponse")>  _
        Function GetClientSettings(ByVal ClientID As Long, ByVal oI As UID) As ClientUploadSettings

        ''' <summary>
        ''' A nil array in the reply arrives as Nothing, so callers that iterate the result must
        ''' handle that case as well as an empty array.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="uri:dallanor.com/lankarnet/wcf/2012/04/IAIUpload/GetUploads", ReplyAction:="uri:dallanor.com/lankarnet/wcf/2012/04/IAIUpload/GetUploadsResponse")>  _
        Function GetUploads(ByVal oI As UID) As ClientUploadStats()
    End Interface

    ''' <summary>
    ''' Each instance owns one channel. Close it after use and Abort it if it has faulted; a faulted
    ''' channel makes every later call throw.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")>  _
    Friend Class AIUploadClient
        Inherits System.ServiceModel.ClientBase(Of IAIUpload)
        Implements IAIUpload
        
        ''' <summary>
        ''' This reads the client endpoint for this contract from configuration, and fails if there
        ''' is none or more than one.
        ''' </summary>
        Public Sub New()
            ' The client starts in the Created state. Calling Open before the first operation
            ' surfaces connection errors early, instead of inside that first call.
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The name selects one endpoint element when configuration holds several for this
        ''' contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            ' If no endpoint element matches the name, this constructor throws
            ' InvalidOperationException.
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' The configured binding is used, but remoteAddress replaces the address in configuration.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            ' The string is turned into an EndpointAddress here, so a malformed address throws
            ' UriFormatException at construction rather than at the first call.
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            ' Takes a ready EndpointAddress, which can also carry identity and headers that a
            ' plain string cannot.
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Binding and address come entirely from the arguments; no endpoint configuration is read.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            ' The binding must fit the address scheme; for example, an http address needs an
            ' HTTP-based binding, and a mismatch fails when the channel is created.
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Every operation forwards to Channel, which opens on first use if not opened explicitly.
        ''' Nothing is caught here, so transport errors and service faults reach the caller.
        ''' </summary>
        Public Function SendCustomers(ByVal ClientID As Long, ByVal CustomerList() As Customer, ByVal oI As UID) As Boolean Implements IAIUpload.SendCustomers
            Return MyBase.Channel.SendCustomers(ClientID, CustomerList, oI)
        End Function
        
        Public Function SendVehicles(ByVal ClientID As Long, ByVal VehicleList() As Vehicle, ByVal oI As UID) As Boolean Implements IAIUpload.SendVehicles
            ' Returns the service's Boolean unchanged; a False reply is not turned into an
            ' exception.
            Return MyBase.Channel.SendVehicles(ClientID, VehicleList, oI)
        End Function
        
        Public Function SendRO(ByVal ClientID As Long, ByVal ROHList() As ROHeader, ByVal RODList() As RODetail, ByVal ROPList() As ROPayment, ByVal oI As UID) As Boolean Implements IAIUpload.SendRO
            ' The three arrays are forwarded in the same order the contract declares them.
            Return MyBase.Channel.SendRO(ClientID, ROHList, RODList, ROPList, oI)
        End Function
        
        ''' <summary>
        ''' This returns only a Boolean from the service; any per-item comparison goes through
        ''' GetCheckSumD.
        ''' </summary>
        Public Function GetCheckSum(ByVal ClientID As Long, ByVal chkSumTot As Long, ByVal csType As Short, ByVal oI As UID) As Boolean Implements IAIUpload.GetCheckSum
            ' chkSumTot is forwarded untouched, so any computation of that total must happen
            ' before this call.
            Return MyBase.Channel.GetCheckSum(ClientID, chkSumTot, csType, oI)
        End Function
        
        ''' <summary>
        ''' Start and Count are passed through unchanged; the caller chooses the range, and no
        ''' limits are checked here.
        ''' </summary>
        Public Function GetCheckSumD(ByVal ClientID As Long, ByVal Start As Long, ByVal Count As Integer, ByVal csType As Short, ByVal oI As UID) As CheckSum() Implements IAIUpload.GetCheckSumD
            ' Nothing here checks that the reply holds Count items.
            Return MyBase.Channel.GetCheckSumD(ClientID, Start, Count, csType, oI)
        End Function
        
        Public Sub SendCleanUp(ByVal ClientID As Long, ByVal lstChkSum() As CleanUp, ByVal oI As UID) Implements IAIUpload.SendCleanUp
            ' Because SendCleanUp waits for its reply, this Sub blocks until the service answers
            ' or the binding's send timeout expires.
            MyBase.Channel.SendCleanUp(ClientID, lstChkSum, oI)
        End Sub
        
        Public Function SendClientSettings(ByVal ClientID As Long, ByVal oSettings As ClientInfoSettings, ByVal oI As UID) As ClientUploadSettings Implements IAIUpload.SendClientSettings
            ' The returned settings object is built from the reply; the oSettings argument itself
            ' is not modified.
            Return MyBase.Channel.SendClientSettings(ClientID, oSettings, oI)
        End Function
        
        Public Function SendVendorTrans(ByVal ClientID As Long, ByVal TransList() As VendorTrans, ByVal oI As UID) As Boolean Implements IAIUpload.SendVendorTrans
            ' Forwards the array reference as given; Nothing and an empty array reach the service
            ' as different elements.
            Return MyBase.Channel.SendVendorTrans(ClientID, TransList, oI)
        End Function
        
        Public Function SendVendors(ByVal ClientID As Long, ByVal Vendors() As Vendor, ByVal oI As UID) As Boolean Implements IAIUpload.SendVendors
            ' Same pass-through as SendVendorTrans, with the Boolean reply returned unchanged.
            Return MyBase.Channel.SendVendors(ClientID, Vendors, oI)
        End Function
        
        Public Function SendGL(ByVal ClientID As Long, ByVal GLList() As GL, ByVal oI As UID) As Boolean Implements IAIUpload.SendGL
            ' Any fault the service raises surfaces here as an exception, since nothing in this
            ' method catches it.
            Return MyBase.Channel.SendGL(ClientID, GLList, oI)
        End Function
       
        '''<summary>
        '''Creates or Updates Clients Settings
        '''</summary>
        '''<param name="ClientSettings">An instance of the ClientUploadSettings.Represents  the Client Upload Settings that need to be set based on ClientUploadSettings.ClientID</param>
        Public Sub SetClientSettings(ByVal ClientSettings As ClientUploadSettings, ByVal oI As UID) Implements IAIUpload.SetClientSettings
            ' Blocks until the service replies, even though nothing is returned; a fault raised by
            ' the service reaches the caller as an exception.
            MyBase.Channel.SetClientSettings(ClientSettings, oI)
        End Sub

        '''<summary>
        '''Retrieves Installed Client Settings based on the supplied ClientID
        '''</summary>
        Public Function GetClientSettings(ByVal ClientID As Long, ByVal oI As UID) As ClientUploadSettings Implements IAIUpload.GetClientSettings
            ' Each call returns a new object built from the reply; changing it has no effect on
            ' the service until it is sent back with SetClientSettings.
            Return MyBase.Channel.GetClientSettings(ClientID, oI)
        End Function

        '''<summary>
        '''Retrieves the last Client Upload Stats based on the last time each client uploaded data
        '''</summary>
        Public Function GetUploads(ByVal oI As UID) As ClientUploadStats() Implements IAIUpload.GetUploads
            ' This takes no ClientID, so it returns stats for every client the service reports.
            Return MyBase.Channel.GetUploads(oI)
        End Function
    End Class
End Namespace
