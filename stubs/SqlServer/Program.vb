' Part of the stand-in for the shop's SQL Server (see TdsServer.vb): no real SQL Server can be had here.
Imports System.IO
Imports System.Threading

''' <summary>SqlServer.exe port [dbfile]: makes dbfile (default shop.db here) from LNFlag.sql, schema.sql and seed.sql if it is missing, then serves it until killed.</summary>
Module Program

    Function Main(args() As String) As Integer
        If args.Length < 1 Then
            Console.WriteLine("usage: SqlServer.exe <port> [dbfile]")
            Return 2
        End If
        Dim dir = AppDomain.CurrentDomain.BaseDirectory
        Dim db = Path.GetFullPath(If(args.Length > 1, args(1), Path.Combine(dir, "shop.db")))
        If Not File.Exists(db) Then
            TdsServer.CreateDatabase(db, Path.Combine(dir, "LNFlag.sql"), Path.Combine(dir, "schema.sql"), Path.Combine(dir, "seed.sql"))
        End If
        Dim port = New TdsServer(db).Start(CInt(args(0)))
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1,{0} (database {1})", port, db)
        Thread.Sleep(Timeout.Infinite)
        Return 0
    End Function

End Module
