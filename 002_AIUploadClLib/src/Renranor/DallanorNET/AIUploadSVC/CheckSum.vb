' Holds an ID and checksum value as a data contract for the upload service. Setters raise
' PropertyChanged only when the stored value actually changes. Two instances are equal when both
' fields match.
Imports System.Runtime.Serialization
Imports System.ComponentModel

Namespace Renranor.DallanorNET.AIUploadSVC

<Serializable(),
 DebuggerStepThrough(),
 DataContract(Name:="CheckSum", [Namespace]:="uri:uploadservice.example/wcf/2012/04"),
 Global.System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "3.0.0.0")>
Friend Class CheckSum
    Implements IExtensibleDataObject, INotifyPropertyChanged

    ''' <summary>
    ''' Carries members the contract does not declare so they survive a round trip; NonSerialized
    ''' keeps this field out of binary serialization.
    ''' </summary>
    <NonSerialized()>
    Private extensionDataField As ExtensionDataObject

    ''' <summary>
    ''' OptionalField lets a binary stream that lacks this field still deserialize, leaving it at 0.
    ''' </summary>
    <OptionalField()>
    Private CheckSumValueField As Long

    <OptionalField()>
    Private IDField As Long

    Public Overrides Function Equals(obj As Object) As Boolean
        Try
            ' TryCast yields Nothing for a non-CheckSum or Nothing argument, so reading .ID throws
            ' and the Catch returns False; And evaluates both comparisons.
            Return Me.ID = TryCast(obj, CheckSum).ID And Me.CheckSumValue = TryCast(obj, CheckSum).CheckSumValue
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' A constant hash keeps instances that are equal under Equals hashing alike, whatever
        ' their field values.
        Return 1
    End Function

    Public Property ExtensionData() As ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
        Get
            Return Me.extensionDataField
        End Get
        Set(value As ExtensionDataObject)
            Me.extensionDataField = value
        End Set
    End Property

    <DataMember()>
    Friend Property CheckSumValue() As Long
        Get
            Return Me.CheckSumValueField
        End Get
        Set(value As Long)
            ' Skipping the assignment when equal means listeners are not notified for no-op sets.
            If Not Me.CheckSumValueField.Equals(value) Then
                Me.CheckSumValueField = value
                Me.RaisePropertyChanged("CheckSumValue")
            End If
        End Set
    End Property

    <DataMember()>
    Friend Property ID() As Long
        Get
            Return Me.IDField
        End Get
        Set(value As Long)
            If Not Me.IDField.Equals(value) Then
                Me.IDField = value
                Me.RaisePropertyChanged("ID")
            End If
        End Set
    End Property

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
End Class
End Namespace
