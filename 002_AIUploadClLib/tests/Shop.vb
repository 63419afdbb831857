Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports AIUploadClLib.Renranor.DallanorNET.Client
Imports SqlServer

''' <summary>
''' One test's shop: its own SQLite file (LNFlag.sql, schema.sql, shop.sql) served by the SQL Server
''' stand-in, the upload-service stand-in on a free loopback port with client 7, and clsSettings set
''' for both. Send calls clsAIUploadClientLib.Send as the shop program does.
''' </summary>
Friend Class Shop
    Implements IDisposable

    ''' <summary>
    ''' Attributes written as they stand into client 7's element by Clients. Each one becomes a
    ''' ClientUploadSettings property of the same name, so this default allows every kind of batch.
    ''' </summary>
    Public Const AllOn = "Supported=""true"" UploadEnabled=""true"" UploadGL=""true"" UploadVendorTrans=""true"" DisplayBrowser=""true"""
    ''' <summary>
    ''' Each Shop gets a new temporary folder for shop.db and clients.xml, so tests never share a
    ''' database or a settings file. Dispose deletes the folder.
    ''' </summary>
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "aiupload-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly _sql As TdsServer
    Private ReadOnly _host As AIUploadClLib.UploadServiceHost
    Private ReadOnly _conn As String
    Private ReadOnly _settings As New clsSettings
    ''' <summary>The user's checksum stamp, put back on Dispose.</summary>
    Private ReadOnly _stamp As String = GetSetting("LANKARNET", "Settings", "CHKSUM", "")
    ''' <summary>
    ''' Every status from every Send, in order, across all repetitions. Nothing here ever clears it.
    ''' </summary>
    Public ReadOnly Statuses As New List(Of String)
    ''' <summary>Called with each status during a Send, e.g. to change the service's settings midway.</summary>
    Public OnStatus As Action(Of String)

    ''' <summary>
    ''' The steps run in order. The database comes first because its port goes into the connection
    ''' string. clients.xml must exist before the host is created. clsSettings is filled last with
    ''' values that match client 7's entry.
    ''' </summary>
    Public Sub New(Optional settings As String = AllOn, Optional daysFreq As Integer = -1)
        Directory.CreateDirectory(_dir)
        Dim bin = AppDomain.CurrentDomain.BaseDirectory
        Dim db = Path.Combine(_dir, "shop.db")
        TdsServer.CreateDatabase(db, Path.Combine(bin, "LNFlag.sql"), Path.Combine(bin, "schema.sql"), Path.Combine(bin, "shop.sql"))
        _sql = New TdsServer(db)
        _conn = String.Format("Server=127.0.0.1,{0};Database=shop;User Id=sa;Password=sa", _sql.Start())
        ' The service reads clients.xml again on every call, so a test can call Clients later to
        ' change client 7's settings between or during Sends.
        Clients(settings)
        ' Port 0 makes the system choose a free loopback port. The listener is stopped only to
        ' learn that number, so the service host can then open its address on the same port.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim url = String.Format("http://127.0.0.1:{0}/AIUpload", DirectCast(probe.LocalEndpoint, IPEndPoint).Port)
        probe.Stop()
        _host = New AIUploadClLib.UploadServiceHost(url, Path.Combine(_dir, "clients.xml"))
        ' ClientID and Tel must equal the ClientID and Tel attributes in clients.xml (both
        ' defaults are 7 and 555-0107). Otherwise the service refuses each call with a
        ' FaultException.
        _settings("ClientID") = 7L
        _settings("Tel") = "555-0107"
        _settings("DaysFreq") = daysFreq
        _settings("ConnStr") = _conn
        _settings("UploadEndPoint") = url
    End Sub

    ''' <summary>Writes the service's settings file: client 7 with these settings.</summary>
    Public Sub Clients(settings As String, Optional tel As String = "555-0107")
        File.WriteAllText(Path.Combine(_dir, "clients.xml"), String.Format("<clients><client ClientID=""7"" Tel=""{0}"" {1} /></clients>", tel, settings))
    End Sub

    ''' <summary>
    ''' Each pass uses a new clsAIUploadClientLib and disposes it at the end. OnStatus is read at
    ''' each status, so a test may set or clear it at any time.
    ''' </summary>
    Public Sub Send(Optional times As Integer = 1)
        For i = 1 To times
            Using upload As New clsAIUploadClientLib
                AddHandler upload.StatusChanged, Sub(status, isException)
                                                     Statuses.Add(status)
                                                     If OnStatus IsNot Nothing Then OnStatus(status)
                                                 End Sub
                upload.Send()
            End Using
        Next
    End Sub

    ''' <summary>What the service holds for client 7 of an LNFlag type, by id.</summary>
    Public Function Held(type As Integer) As Dictionary(Of Long, List(Of Object))
        Dim store As AIUploadClLib.ClientStore = Nothing
        ' This returns the service's own dictionary when client 7 and the type are present. If no
        ' accepted call has reached that type yet, it returns a new empty one instead of throwing.
        If _host.Service.Clients.TryGetValue(7, store) AndAlso store.Items.ContainsKey(type) Then Return store.Items(type)
        Return New Dictionary(Of Long, List(Of Object))
    End Function

    Public Function HeldIDs(type As Integer) As Long()
        Return Held(type).Keys.OrderBy(Function(k) k).ToArray
    End Function

    ''' <summary>The ClientInfoSettings the service got last.</summary>
    Public ReadOnly Property Info As Object
        Get
            ' This throws KeyNotFoundException until the service has accepted at least one call
            ' from client 7, because only its Check adds the entry.
            Return _host.Service.Clients(7).Info
        End Get
    End Property

    Public Function Flags(type As Integer) As Long()
        ' Ids are sorted ascending, as in HeldIDs, so a test can compare the shop's LNFlag rows
        ' with what the service holds.
        Return Query("SELECT ID FROM LNFlag WHERE Type = @p0 ORDER BY ID", type).Select(Function(v) CLng(v)).ToArray
    End Function

    Public Function Query(sql As String, ParamArray args() As Object) As List(Of Object)
        Dim rows As New List(Of Object)
        Using cn As New SqlConnection(_conn), cmd As New SqlCommand(sql, cn)
            For i = 0 To args.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, args(i))
            Next
            cn.Open()
            Using dr = cmd.ExecuteReader
                While dr.Read
                    rows.Add(dr.GetValue(0))
                End While
            End Using
        End Using
        Return rows
    End Function

    ''' <summary>A Friend member of a contract object the service holds.</summary>
    Public Shared Function Field(o As Object, name As String) As Object
        ' NonPublic lets this find Friend properties. An unknown name makes GetProperty return
        ' Nothing, and the GetValue call then throws NullReferenceException.
        Return o.GetType.GetProperty(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(o)
    End Function

    Public Shared Sub CheckSumStamp(daysAgo As Integer)
        ' Writes today minus daysAgo as a short date in the current culture to the same CHKSUM
        ' value that Dispose restores.
        SaveSetting("LANKARNET", "Settings", "CHKSUM", Now.AddDays(-daysAgo).ToShortDateString)
    End Sub

    ''' <summary>
    ''' The user's stamp is put back, or a stamp a test created where none existed is deleted.
    ''' Pooled connections are cleared after the server stops. An IOException from the folder delete
    ''' is ignored and leaves the folder in place.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _settings.Dispose()
        If _stamp <> "" Then
            SaveSetting("LANKARNET", "Settings", "CHKSUM", _stamp)
        ElseIf GetSetting("LANKARNET", "Settings", "CHKSUM", "") <> "" Then
            DeleteSetting("LANKARNET", "Settings", "CHKSUM")
        End If
        _host.Dispose()
        _sql.Stop()
        SqlConnection.ClearAllPools()
        Try
            Directory.Delete(_dir, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
