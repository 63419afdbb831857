' Stand-in for the WCF upload service that part B (002_AIUploadClLib) uploads to, which can't be had
' here. It hosts IAIUpload, compiled from the library's own contract files, with a customBinding
' (binaryMessageEncoding over httpTransport) on a loopback address, keeps per client what each
' call sent (a batch its settings don't allow is answered False, a call whose UID is not the client's
' id and telephone is refused), answers the client settings from a settings file (clients.xml) and
' the checksum calls from what it holds, totalled the way clsSendableCheckSum totals each type.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.Threading
Imports System.Xml.Linq
Imports AIUploadClLib.Renranor.DallanorNET.AIUploadSVC

''' <summary>What one client sent, as the service holds it now.</summary>
Public Class ClientStore
    ''' <summary>
    ''' LNFlag type (0 sales, 1 purchases, 2 repair orders, 3 customers, 4 vehicles, 7 GL, 8 vendors,
    ''' 9 credits, 10 parts returns) -> id -> the records last sent for it (a repair order's header
    ''' first, then its lines and payments).
    ''' </summary>
    Public ReadOnly Items As New Dictionary(Of Integer, Dictionary(Of Long, List(Of Object)))
    ''' <summary>The ClientInfoSettings of the last SendClientSettings.</summary>
    Public Info As Object
    Friend ClientID As Long

    Friend Function OfType(type As Integer) As Dictionary(Of Long, List(Of Object))
        If Not Items.ContainsKey(type) Then Items(type) = New Dictionary(Of Long, List(Of Object))
        Return Items(type)
    End Function
End Class

<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single, IncludeExceptionDetailInFaults:=True)>
Public Class UploadService
    Implements IAIUpload

    Private ReadOnly _settingsFile As String
    Public ReadOnly Clients As New Dictionary(Of Long, ClientStore)
    ''' <summary>Where each call is logged (the console when run from the command line).</summary>
    Friend Log As IO.TextWriter = IO.TextWriter.Null

    Public Sub New(settingsFile As String)
        _settingsFile = settingsFile
    End Sub

    ''' <summary>The client's entry of the settings file, read again on every call.</summary>
    Private Function Entry(clientID As Long) As XElement
        Return XDocument.Load(_settingsFile).Root.Elements("client").FirstOrDefault(Function(c) CLng(c.@ClientID) = clientID)
    End Function

    ''' <summary>Refuses the call unless its UID is the client's id and telephone.</summary>
    Private Function Check(clientID As Long, oI As UID, op As String, what As String) As ClientStore
        Dim c = Entry(clientID)
        If c Is Nothing OrElse oI Is Nothing OrElse oI.ID <> clientID.ToString OrElse oI.ID2 <> c.@Tel Then
            Log.WriteLine("{0} client {1}: refused", op, clientID)
            Throw New FaultException("Unknown client or wrong UID")
        End If
        Log.WriteLine("{0} client {1}: {2}", op, clientID, what)
        If Not Clients.ContainsKey(clientID) Then Clients(clientID) = New ClientStore With {.ClientID = clientID}
        Return Clients(clientID)
    End Function

    ''' <summary>
    ''' Replaces what the client holds for each id sent with the records sent now. A batch that the
    ''' client's settings don't allow (UploadEnabled, UploadGL, UploadVendorTrans) is answered False
    ''' and not kept.
    ''' </summary>
    Private Function Keep(store As ClientStore, type As Integer, records As IEnumerable(Of KeyValuePair(Of Long, Object))) As Boolean
        Dim s = Settings(store.ClientID)
        If Not If(type = 7, s.UploadGL, If(type >= 2 AndAlso type <= 4, s.UploadEnabled, s.UploadVendorTrans)) Then Return False
        For Each g In records.GroupBy(Function(r) r.Key)
            store.OfType(type)(g.Key) = g.Select(Function(r) r.Value).ToList
        Next
        Return True
    End Function

    Private Shared Function KV(id As Long, o As Object) As KeyValuePair(Of Long, Object)
        Return New KeyValuePair(Of Long, Object)(id, o)
    End Function

    ''' <summary>
    ''' One id's checksum as clsSendableCheckSum computes it: with total False its per-id value
    ''' (getCheckSumReader), with total True its share of the type's total (getCheckSumTotal).
    ''' </summary>
    Private Shared Function Sum(type As Integer, id As Long, recs As List(Of Object), total As Boolean) As Long
        Select Case type
            Case 0, 9 ' one flag per line: roid times its lines, the total from the order's tstamp
                Return If(total, recs.Sum(Function(r) CType(r, VendorTrans).TimeStamp), id * recs.Count)
            Case 1
                Return If(total, CType(recs(0), VendorTrans).TimeStamp, id)
            Case 2
                Return CType(recs(0), ROHeader).TStamp
            Case 3
                Return CType(recs(0), Customer).TStamp
            Case 4
                Return CType(recs(0), Vehicle).TimeStamp
            Case Else ' GL, vendors, parts returns: by their ids
                Return id
        End Select
    End Function

    Private Function SendClientSettings(ClientID As Long, oSettings As ClientInfoSettings, oI As UID) As ClientUploadSettings Implements IAIUpload.SendClientSettings
        Check(ClientID, oI, "SendClientSettings", "").Info = oSettings
        Return Settings(ClientID)
    End Function

    Private Function GetClientSettings(ClientID As Long, oI As UID) As ClientUploadSettings Implements IAIUpload.GetClientSettings
        Check(ClientID, oI, "GetClientSettings", "")
        Return Settings(ClientID)
    End Function

    ''' <summary>The client's attributes in the settings file, by name (Supported="true" ...).</summary>
    Private Function Settings(clientID As Long) As ClientUploadSettings
        Dim rv As New ClientUploadSettings
        For Each a In Entry(clientID).Attributes.Where(Function(x) x.Name <> "Tel")
            Dim p = GetType(ClientUploadSettings).GetProperty(a.Name.LocalName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            p.SetValue(rv, Convert.ChangeType(a.Value, p.PropertyType))
        Next
        Return rv
    End Function

    Private Function SendCustomers(ClientID As Long, CustomerList() As Customer, oI As UID) As Boolean Implements IAIUpload.SendCustomers
        Return Keep(Check(ClientID, oI, "SendCustomers", CustomerList.Length & " item(s)"), 3, CustomerList.Select(Function(c) KV(c.Client_CusID, c)))
    End Function

    Private Function SendVehicles(ClientID As Long, VehicleList() As Vehicle, oI As UID) As Boolean Implements IAIUpload.SendVehicles
        Return Keep(Check(ClientID, oI, "SendVehicles", VehicleList.Length & " item(s)"), 4, VehicleList.Select(Function(v) KV(v.Client_Vehid, v)))
    End Function

    Private Function SendRO(ClientID As Long, ROHList() As ROHeader, RODList() As RODetail, ROPList() As ROPayment, oI As UID) As Boolean Implements IAIUpload.SendRO
        Dim recs = ROHList.Select(Function(h) KV(h.Client_ROID, h)).Concat(RODList.Select(Function(d) KV(d.ROID, d))).Concat(ROPList.Select(Function(p) KV(p.Client_ROID, p)))
        Return Keep(Check(ClientID, oI, "SendRO", ROHList.Length & " item(s)"), 2, recs)
    End Function

    Private Function SendGL(ClientID As Long, GLList() As GL, oI As UID) As Boolean Implements IAIUpload.SendGL
        Return Keep(Check(ClientID, oI, "SendGL", GLList.Length & " item(s)"), 7, GLList.Select(Function(g) KV(g.RowID, g)))
    End Function

    Private Function SendVendors(ClientID As Long, Vendors() As Vendor, oI As UID) As Boolean Implements IAIUpload.SendVendors
        Return Keep(Check(ClientID, oI, "SendVendors", Vendors.Length & " item(s)"), 8, Vendors.Select(Function(v) KV(v.ClientSupID, v)))
    End Function

    ''' <summary>Each line carries its type (0, 1, 9 or 10) and is kept under its TransactionID.</summary>
    Private Function SendVendorTrans(ClientID As Long, TransList() As VendorTrans, oI As UID) As Boolean Implements IAIUpload.SendVendorTrans
        Dim store = Check(ClientID, oI, "SendVendorTrans", TransList.Length & " item(s)")
        Dim ok = True
        For Each t In TransList.GroupBy(Function(x) x.TransactionType)
            ok = Keep(store, t.Key, t.Select(Function(x) KV(x.TransactionID, x))) And ok
        Next
        Return ok
    End Function

    Private Sub SendCleanUp(ClientID As Long, lstChkSum() As CleanUp, oI As UID) Implements IAIUpload.SendCleanUp
        Dim store = Check(ClientID, oI, "SendCleanUp", lstChkSum.Length & " item(s)")
        For Each c In lstChkSum
            store.OfType(c.Type).Remove(c.ID)
        Next
    End Sub

    ''' <summary>True when the client's total for the type equals what the service holds.</summary>
    Private Function GetCheckSum(ClientID As Long, chkSumTot As Long, csType As Short, oI As UID) As Boolean Implements IAIUpload.GetCheckSum
        Dim held = Check(ClientID, oI, "GetCheckSum", String.Format("type {0}, client total {1}", csType, chkSumTot)).OfType(csType)
        Return held.Sum(Function(i) Sum(csType, i.Key, i.Value, True)) = chkSumTot
    End Function

    ''' <summary>The ids from Start to Start + Count, both included, as the client's Between reads them.</summary>
    Private Function GetCheckSumD(ClientID As Long, Start As Long, Count As Integer, csType As Short, oI As UID) As CheckSum() Implements IAIUpload.GetCheckSumD
        Dim held = Check(ClientID, oI, "GetCheckSumD", String.Format("type {0}, ids {1}-{2}", csType, Start, Start + Count)).OfType(csType)
        Return held.Where(Function(i) i.Key >= Start AndAlso i.Key <= Start + Count).Select(Function(i) New CheckSum With {.ID = i.Key, .CheckSumValue = Sum(csType, i.Key, i.Value, False)}).ToArray
    End Function

    Private Sub SetClientSettings(ClientSettings As ClientUploadSettings, oI As UID) Implements IAIUpload.SetClientSettings
        Throw New NotSupportedException("not used by the library")
    End Sub

    Private Function GetUploads(oI As UID) As ClientUploadStats() Implements IAIUpload.GetUploads
        Throw New NotSupportedException("not used by the library")
    End Function
End Class

''' <summary>Hosts UploadService on an http address, e.g. http://127.0.0.1:8081/AIUpload.</summary>
Public Class UploadServiceHost
    Implements IDisposable

    Public ReadOnly Service As UploadService
    Private ReadOnly _host As ServiceHost

    Public Sub New(address As String, settingsFile As String)
        Service = New UploadService(settingsFile)
        _host = New ServiceHost(Service)
        Dim http As New HttpTransportBindingElement With {.MaxReceivedMessageSize = Integer.MaxValue, .MaxBufferSize = Integer.MaxValue}
        _host.AddServiceEndpoint(GetType(IAIUpload), New CustomBinding(New BinaryMessageEncodingBindingElement, http), New Uri(address))
        _host.Open()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _host.Close()
    End Sub

    ''' <summary>AIUploadService.exe http://127.0.0.1:port/AIUpload [settingsfile]</summary>
    Public Shared Sub Main(args() As String)
        If args.Length < 1 Then
            Console.WriteLine("usage: AIUploadService.exe http://127.0.0.1:<port>/AIUpload [settingsfile]")
            Environment.Exit(2)
        End If
        Dim file = If(args.Length > 1, args(1), IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "clients.xml"))
        Using host As New UploadServiceHost(args(0), file)
            host.Service.Log = Console.Out
            Console.WriteLine("Upload service listening on {0} (clients from {1})", args(0), file)
            Thread.Sleep(Timeout.Infinite)
        End Using
    End Sub
End Class
