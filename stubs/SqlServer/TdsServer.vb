' Stand-in for the shop's SQL Server, which can't be had here. The upload library (part B) talks to
' it through its own System.Data.SqlClient code: a TDS server on a loopback port (PRELOGIN without
' encryption, LOGIN7, MARS sessions, SQL batches, sp_executesql calls, transactions) that hands the
' SQL work on to SQLite (Mono.Data.Sqlite), rewriting the library's T-SQL for it (TSql.vb) and
' typing result columns as SQL Server would.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Mono.Data.Sqlite

''' <summary>Serves one SQLite database file over TDS on 127.0.0.1, each client connection on its own thread.</summary>
Public Class TdsServer
    Private ReadOnly _dbPath As String
    Private _listener As TcpListener
    Private ReadOnly _sessions As New List(Of TdsSession)

    Shared Sub New()
        SqliteFunction.RegisterFunction(GetType(TSql.NetFormat))
    End Sub

    Public Sub New(dbPath As String)
        _dbPath = dbPath
    End Sub

    ''' <summary>Listens on 127.0.0.1 (port 0: a free one) and returns the port bound.</summary>
    Public Function Start(Optional port As Integer = 0) As Integer
        _listener = New TcpListener(IPAddress.Loopback, port)
        _listener.Start()
        Dim listen As New Thread(AddressOf Accept) With {.IsBackground = True}
        listen.Start()
        Return DirectCast(_listener.LocalEndpoint, IPEndPoint).Port
    End Function

    Public Sub [Stop]()
        _listener.Stop()
        SyncLock _sessions
            For Each s In _sessions
                s.Close()
            Next
        End SyncLock
    End Sub

    Private Sub Accept()
        Try
            Do
                Dim session As New TdsSession(_listener.AcceptTcpClient(), _dbPath)
                SyncLock _sessions
                    _sessions.Add(session)
                End SyncLock
                Dim serve As New Thread(Sub()
                                            session.Run()
                                            SyncLock _sessions
                                                _sessions.Remove(session)
                                            End SyncLock
                                        End Sub) With {.IsBackground = True}
                serve.Start()
            Loop
        Catch ex As SocketException
            ' stopped
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    ''' <summary>Makes a fresh SQLite file at dbPath from the given scripts, in order (schema scripts, then data).</summary>
    Public Shared Sub CreateDatabase(dbPath As String, ParamArray scripts() As String)
        If File.Exists(dbPath) Then File.Delete(dbPath)
        Using db As New SqliteConnection("Data Source=" & dbPath)
            db.Open()
            For Each script In scripts
                Using cmd As New SqliteCommand(File.ReadAllText(script), db)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

End Class
