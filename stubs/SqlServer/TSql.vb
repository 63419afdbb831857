' Part of the stand-in for the shop's SQL Server (see TdsServer.vb): no real SQL Server can be had here.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

''' <summary>
''' The T-SQL of the upload library in SQLite's dialect, and result columns typed as SQL Server types
''' them: a column keeps its declared type; a computed one is bigint for CAST(... AS BIGINT) (and a
''' SUM over it), otherwise int, float or nvarchar as its values are integers, reals or text.
''' </summary>
Friend Module TSql

    ''' <summary>A result column: name, TDS type (INTN, BITN, FLTN, DATETIMN, NVARCHAR) and size.</summary>
    Friend Class Column
        Public Name As String
        Public Type As Byte
        Public Size As Byte
    End Class

    Private Const Literal As String = "\x01(\d+)\x01"

    ''' <summary>The statements of a batch, split at semicolons outside string literals.</summary>
    Function Statements(sql As String) As List(Of String)
        Dim lits As New List(Of String)
        Dim s = HideLiterals(sql, lits)
        Return s.Split(";"c).Where(Function(x) x.Trim() <> "").Select(Function(x) ShowLiterals(x, lits)).ToList()
    End Function

    ''' <summary>
    ''' Rewrites one statement for SQLite: [names], the select item form [alias] = expression,
    ''' TOP n (WITH TIES), + between strings, isnull, format (a .NET format string, see NetFormat), convert(int, x)
    ''' and left(x, n). items gets the statement's select items (as rewritten) for Columns.
    ''' </summary>
    Function ToSqlite(stmt As String, db As SqliteConnection, ByRef items As List(Of String)) As String
        Dim lits As New List(Of String)
        Dim s = Regex.Replace(HideLiterals(stmt, lits), "\[([^\]]*)\]", """$1""")
        Dim start, [end] As Integer
        items = SelectItems(s, start, [end])
        If items IsNot Nothing Then
            For i = 0 To items.Count - 1
                Dim m = Regex.Match(items(i), "^\s*(""\w+"")\s*=\s*(.+)$", RegexOptions.Singleline)
                If m.Success Then items(i) = " " & m.Groups(2).Value & " AS " & m.Groups(1).Value
            Next
            s = s.Substring(0, start) & String.Join(",", items) & s.Substring([end])
        End If
        Dim top = Regex.Match(s, "^(\s*select\s+(?:distinct\s+)?)top\s+(\d+)\s", RegexOptions.IgnoreCase)
        ' TOP n WITH TIES ... FROM ... WHERE ... ORDER BY column: the rows up to the column's value in row n.
        Dim ties = Regex.Match(s, "^(\s*select\s+(?:distinct\s+)?)top\s+(\d+)\s+with\s+ties\s(.*?)(\sfrom\s.*)\swhere\s(.*)\sorder\s+by\s+([\w.""]+)\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If ties.Success Then
            Dim k = ties.Groups(6).Value
            s = String.Format("{0}{1}{2} WHERE ({3}) AND {4} <= ifnull((SELECT {4}{2} WHERE {3} ORDER BY {4} LIMIT 1 OFFSET {5}), {4}) ORDER BY {4}",
                              ties.Groups(1).Value, ties.Groups(3).Value, ties.Groups(4).Value, ties.Groups(5).Value, k, CInt(ties.Groups(2).Value) - 1)
        ElseIf top.Success Then
            s = top.Groups(1).Value & s.Substring(top.Length) & " LIMIT " & top.Groups(2).Value
        End If
        s = Regex.Replace(s, "\bisnull\s*\(", "ifnull(", RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "\bformat\s*\(", "netformat(", RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "\bconvert\s*\(\s*int\s*,\s*([^()]+?)\s*\)", "CAST($1 AS INTEGER)", RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "\bleft\s*\(([^(),]+),", "substr($1, 1,", RegexOptions.IgnoreCase)
        If s.Contains("+") Then s = Concatenation(s, db)
        Return ShowLiterals(s, lits)
    End Function

    ''' <summary>a + b becomes a || b where a or b is a string literal or a text column of some table (the other may be in parentheses).</summary>
    Private Function Concatenation(s As String, db As SqliteConnection) As String
        Dim text As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Using cmd As New SqliteCommand("SELECT p.name, p.type FROM sqlite_master m JOIN pragma_table_info(m.name) p WHERE m.type = 'table'", db)
            Using r = cmd.ExecuteReader()
                While r.Read()
                    If Regex.IsMatch(r.GetString(1), "char|text", RegexOptions.IgnoreCase) Then text.Add(r.GetString(0))
                End While
            End Using
        End Using
        Dim isText = Function(o As String) o.StartsWith(ChrW(1)) OrElse text.Contains(o.Substring(o.LastIndexOf("."c) + 1).Trim(""""c))
        Dim plus As New Regex("(\x01\d+\x01|[\w.""]+|\))\s*\+\s*(\x01\d+\x01|[\w.""]+|\()")
        Dim before As String
        Do
            before = s
            s = plus.Replace(s, Function(m) If(isText(m.Groups(1).Value) OrElse isText(m.Groups(2).Value), m.Groups(1).Value & " || " & m.Groups(2).Value, m.Value))
        Loop While s <> before
        Return s
    End Function

    ''' <summary>The items of a statement's (first) select list, split at top-level commas, and where the list starts and ends.</summary>
    Private Function SelectItems(s As String, ByRef start As Integer, ByRef [end] As Integer) As List(Of String)
        Dim head = Regex.Match(s, "^\s*select\s+(distinct\s+)?(top\s+\d+\s+(with\s+ties\s+)?)?", RegexOptions.IgnoreCase)
        If Not head.Success Then Return Nothing
        start = head.Length
        Dim items As New List(Of String)
        Dim depth = 0, from = start
        For i = start To s.Length - 1
            Select Case s(i)
                Case "("c : depth += 1
                Case ")"c : depth -= 1
                Case ","c : If depth = 0 Then items.Add(s.Substring(from, i - from)) : from = i + 1
                Case "f"c, "F"c
                    If depth = 0 AndAlso Regex.IsMatch(s.Substring(i - 1, Math.Min(6, s.Length - i + 1)), "^\Wfrom\b", RegexOptions.IgnoreCase) Then
                        items.Add(s.Substring(from, i - from))
                        [end] = i
                        Return items
                    End If
            End Select
        Next
        items.Add(s.Substring(from))
        [end] = s.Length
        Return items
    End Function

    Private Function HideLiterals(s As String, lits As List(Of String)) As String
        Return Regex.Replace(s, "'(?:[^']|'')*'", Function(m)
                                                       lits.Add(m.Value)
                                                       Return ChrW(1) & (lits.Count - 1).ToString() & ChrW(1)
                                                   End Function)
    End Function

    Private Function ShowLiterals(s As String, lits As List(Of String)) As String
        Return Regex.Replace(s, Literal, Function(m) lits(CInt(m.Groups(1).Value)))
    End Function

    ''' <summary>SQL Server's types for the columns of a result, from the declared types or, for computed columns, from items and the values.</summary>
    Function Columns(r As SqliteDataReader, items As List(Of String), rows As List(Of Object())) As Column()
        Dim cols(r.FieldCount - 1) As Column
        For i = 0 To cols.Length - 1
            Dim name = r.GetName(i)
            Dim decl = Regex.Replace(r.GetDataTypeName(i).ToLowerInvariant(), "\(.*", "").Trim()
            If decl = "" Then
                Dim k = i
                Dim values = rows.Select(Function(v) v(k)).Where(Function(v) Not TypeOf v Is DBNull).ToList()
                If items IsNot Nothing AndAlso items.Count = cols.Length AndAlso Regex.IsMatch(items(i), "\bas\s+bigint\b", RegexOptions.IgnoreCase) Then
                    decl = "bigint"
                ElseIf values.Any(Function(v) TypeOf v Is String) Then
                    decl = "nvarchar"
                ElseIf values.Any(Function(v) TypeOf v Is Double) Then
                    decl = "float"
                ElseIf values.Any(Function(v) CLng(v) > Integer.MaxValue OrElse CLng(v) < Integer.MinValue) Then
                    decl = "bigint"
                Else
                    decl = "int"
                End If
            End If
            Dim c As New Column With {.Name = If(Regex.IsMatch(name, "^\w+$"), name, ""), .Type = &H26}
            Select Case decl
                Case "bit" : c.Type = &H68 : c.Size = 1
                Case "tinyint" : c.Size = 1
                Case "smallint" : c.Size = 2
                Case "int", "integer" : c.Size = 4
                Case "bigint" : c.Size = 8
                Case "float", "real", "double", "money", "decimal", "numeric" : c.Type = &H6D : c.Size = 8
                Case "datetime", "smalldatetime", "date" : c.Type = &H6F : c.Size = 8
                Case Else : c.Type = &HE7
            End Select
            cols(i) = c
        Next
        Return cols
    End Function

    ''' <summary>SQL Server's FORMAT(value, format) for numbers: the .NET format string, en-US digits.</summary>
    <SqliteFunction(Name:="netformat", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Public Class NetFormat
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If args(0) Is Nothing OrElse TypeOf args(0) Is DBNull Then Return DBNull.Value
            Return Convert.ToDouble(args(0), CultureInfo.InvariantCulture).ToString(CStr(args(1)), CultureInfo.InvariantCulture)
        End Function
    End Class

End Module
