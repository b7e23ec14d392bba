' Stand-in for SQL Server's query engine: hands the T-SQL to SQLite (Mono.Data.Sqlite with the
' system libsqlite3), mapping only what the plug-in and the other stand-ins send: IDENTITY,
' TOP n, DELETE without FROM, LEN, sys.* catalog views, object_id() and ALTER VIEW.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Friend Enum ColKind
    Int4
    Int8
    Bit
    Float
    DateTime
    NVarChar
    VarBinary
End Enum

''' <summary>What one statement gave: a result set (Names not Nothing) or a row count (-1: none).</summary>
Friend Class StatementResult
    Public Names As String()
    Public Kinds As ColKind()
    Public Rows As New List(Of Object())
    Public Count As Integer = -1
End Class

Friend Module SqlBridge

    Private Const Ignore As RegexOptions = RegexOptions.IgnoreCase
    Private m_Conn As SqliteConnection

    ''' <summary>The catalog as views on SQLite's schema table, with the columns the plug-in reads.</summary>
    Private ReadOnly CatalogViews As String() = {
        "create temp view sys_schemas as select 'dbo' as name, 1 as schema_id",
        "create temp view sys_objects as select object_id(name) as object_id, name collate nocase as name, 1 as schema_id," &
            " case type when 'table' then 'U' else 'V' end as type from main.sqlite_master" &
            " where type in ('table', 'view') and substr(name, 1, 7) <> 'sqlite_'",
        "create temp view sys_tables as select name, object_id, schema_id, type from sys_objects where type = 'U'",
        "create temp view sys_views as select name, object_id, schema_id, type from sys_objects where type = 'V'",
        "create temp view sys_columns as select o.object_id, c.name collate nocase as name, c.cid + 1 as column_id" &
            " from sys_objects o join pragma_table_info(o.name) c",
        "create temp view sys_sql_modules as select object_id(name) as object_id, sql as definition from main.sqlite_master where type = 'view'"}

    ''' <summary>Opens the database; a new file gets the scripts, cut into batches at lines that read GO.</summary>
    Public Sub Open(file As String, scripts As IEnumerable(Of String))
        SqliteFunction.RegisterFunction(GetType(LenFunction))
        SqliteFunction.RegisterFunction(GetType(ObjectIdFunction))
        Dim isNew = Not IO.File.Exists(file)
        m_Conn = New SqliteConnection("Data Source=" & file)
        m_Conn.Open()
        If isNew Then
            Try
                For Each script In scripts
                    For Each batch In Regex.Split(IO.File.ReadAllText(script), "^\s*GO\s*$", RegexOptions.Multiline Or Ignore)
                        Dim errorText As String = Nothing
                        Run(batch, Nothing, errorText)
                        If errorText IsNot Nothing Then Throw New InvalidDataException(script & ": " & errorText)
                    Next
                Next
            Catch
                m_Conn.Close()
                IO.File.Delete(file)
                Throw
            End Try
        End If
        For Each view In CatalogViews
            Using cmd As New SqliteCommand(view, m_Conn)
                cmd.ExecuteNonQuery()
            End Using
        Next
    End Sub

    ''' <summary>
    ''' Runs every statement of a batch, one client at a time. It stops at the first error and
    ''' returns what ran before it; errorText then holds SQLite's message.
    ''' </summary>
    Public Function Run(batch As String, params As List(Of KeyValuePair(Of String, Object)), ByRef errorText As String) As List(Of StatementResult)
        Dim results As New List(Of StatementResult)
        SyncLock m_Conn
            Try
                For Each statement In SplitStatements(batch)
                    results.Add(RunStatement(statement, params))
                Next
            Catch ex As Exception
                ' Mono.Data.Sqlite puts the error code's name on the first line.
                errorText = ex.Message.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries).Last()
            End Try
        End SyncLock
        Return results
    End Function

    Private Function RunStatement(statement As String, params As List(Of KeyValuePair(Of String, Object))) As StatementResult
        Dim dropView As String = Nothing
        Dim sql = Translate(statement, dropView)
        Dim result As New StatementResult
        ' ALTER VIEW is a DROP and a CREATE; the transaction keeps the old view when the new one fails.
        Using tx = m_Conn.BeginTransaction()
            If dropView IsNot Nothing Then
                Using drop As New SqliteCommand("drop view " & dropView, m_Conn, tx)
                    drop.ExecuteNonQuery()
                End Using
            End If
            Using cmd As New SqliteCommand(sql, m_Conn, tx)
                For Each p In If(params, New List(Of KeyValuePair(Of String, Object)))
                    cmd.Parameters.Add(New SqliteParameter(p.Key, ToSqlite(p.Value)))
                Next
                Using reader = cmd.ExecuteReader()
                    If reader.FieldCount > 0 Then ReadResult(reader, result)
                    reader.Close()
                    If Regex.IsMatch(sql, "^(insert|update|delete)\b", Ignore) Then result.Count = reader.RecordsAffected
                End Using
            End Using
            ' SQLite checks a view's columns only when it is read; SQL Server refuses a bad view at once.
            Dim view = Regex.Match(sql, "^create\s+view\s+([^\s(]+)", Ignore)
            If view.Success Then
                Using check As New SqliteCommand("select * from " & view.Groups(1).Value & " limit 0", m_Conn, tx)
                    check.ExecuteNonQuery()
                End Using
            End If
            tx.Commit()
        End Using
        Return result
    End Function

    ''' <summary>Parameter values as stored: DateTime as text, Boolean as 1/0.</summary>
    Private Function ToSqlite(value As Object) As Object
        If TypeOf value Is DateTime Then Return Text(value)
        If TypeOf value Is Boolean Then Return If(CBool(value), 1L, 0L)
        If TypeOf value Is Decimal Then Return CDbl(value)
        Return value
    End Function

    ''' <summary>Reads the rows and gives each column one TDS type, from its declared type or else from its values.</summary>
    Private Sub ReadResult(reader As SqliteDataReader, result As StatementResult)
        Dim n = reader.FieldCount
        result.Names = Enumerable.Range(0, n).Select(Function(i) reader.GetName(i)).ToArray()
        Dim declared = Enumerable.Range(0, n).Select(Function(i) reader.GetDataTypeName(i)).ToArray()
        While reader.Read()
            result.Rows.Add(Enumerable.Range(0, n).Select(Function(i) ReadValue(reader, i)).ToArray())
        End While
        result.Kinds = Enumerable.Range(0, n).Select(Function(i) ColumnKind(declared(i), result.Rows, i)).ToArray()
    End Sub

    Private Function ReadValue(reader As SqliteDataReader, i As Integer) As Object
        Try
            Return reader.GetValue(i)
        Catch ex As FormatException
            Return reader.GetString(i) ' a text that is no date in a datetime column
        End Try
    End Function

    Private Function ColumnKind(declared As String, rows As List(Of Object()), i As Integer) As ColKind
        Dim kind = DeclaredKind(declared.ToLowerInvariant())
        If kind Is Nothing Then
            Dim kinds = rows.Select(Function(row) row(i)).Where(Function(v) Not IsDBNull(v)).Select(AddressOf ValueKind).Distinct().ToList()
            If kinds.Count = 1 Then
                kind = kinds(0)
            ElseIf kinds.Count = 2 AndAlso kinds.Contains(ColKind.Int8) AndAlso kinds.Contains(ColKind.Float) Then
                kind = ColKind.Float
            Else
                kind = ColKind.NVarChar
            End If
        End If
        Try
            For Each row In rows
                row(i) = ConvertTo(row(i), kind.Value)
            Next
            Return kind.Value
        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            For Each row In rows
                row(i) = ConvertTo(row(i), ColKind.NVarChar)
            Next
            Return ColKind.NVarChar
        End Try
    End Function

    Private Function DeclaredKind(d As String) As ColKind?
        If d = "" Then Return Nothing
        If d.Contains("bigint") Then Return ColKind.Int8
        If d.Contains("int") Then Return ColKind.Int4
        If d.StartsWith("bit") Then Return ColKind.Bit
        If d.Contains("date") OrElse d.Contains("time") Then Return ColKind.DateTime
        If d.Contains("char") OrElse d.Contains("text") OrElse d.Contains("clob") Then Return ColKind.NVarChar
        If {"float", "real", "doub", "dec", "numeric", "money"}.Any(Function(t) d.Contains(t)) Then Return ColKind.Float
        If d.Contains("blob") OrElse d.Contains("binary") OrElse d.Contains("image") Then Return ColKind.VarBinary
        Return Nothing
    End Function

    Private Function ValueKind(value As Object) As ColKind
        If TypeOf value Is Int64 OrElse TypeOf value Is Int32 Then Return ColKind.Int8
        If TypeOf value Is Double OrElse TypeOf value Is Decimal Then Return ColKind.Float
        If TypeOf value Is Boolean Then Return ColKind.Bit
        If TypeOf value Is DateTime Then Return ColKind.DateTime
        If TypeOf value Is Byte() Then Return ColKind.VarBinary
        Return ColKind.NVarChar
    End Function

    Private Function ConvertTo(value As Object, kind As ColKind) As Object
        If IsDBNull(value) Then Return value
        Dim inv = CultureInfo.InvariantCulture
        Select Case kind
            Case ColKind.Int4 : Return Convert.ToInt32(value, inv)
            Case ColKind.Int8 : Return Convert.ToInt64(value, inv)
            Case ColKind.Bit : Return Convert.ToBoolean(value, inv)
            Case ColKind.Float : Return Convert.ToDouble(value, inv)
            Case ColKind.DateTime : Return Convert.ToDateTime(value, inv)
            Case ColKind.VarBinary : Return If(TypeOf value Is Byte(), value, Encoding.UTF8.GetBytes(Text(value)))
            Case Else : Return Text(value)
        End Select
    End Function

    Friend Function Text(value As Object) As String
        If TypeOf value Is DateTime Then Return CDate(value).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
        If TypeOf value Is Byte() Then Return "0x" & BitConverter.ToString(DirectCast(value, Byte())).Replace("-", "")
        Return Convert.ToString(value, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Cuts a T-SQL batch into statements: at ; and before a line that starts with INSERT,
    ''' UPDATE, DELETE, CREATE, ALTER, DROP or a SELECT that does not continue the statement
    ''' (after AS, UNION, in INSERT ... SELECT). Strings, [names], comments and parentheses are
    ''' skipped over. Statements of only comments are left out.
    ''' </summary>
    Friend Function SplitStatements(sql As String) As List(Of String)
        Dim list As New List(Of String)
        Dim start = 0, depth = 0, i = 0
        Dim first As String = Nothing, prev As String = Nothing
        Dim values = False, lineStart = True
        Dim cut = Sub(at As Integer, nextStart As Integer)
                      If first IsNot Nothing Then list.Add(sql.Substring(start, at - start))
                      start = nextStart
                      first = Nothing
                      prev = Nothing
                      values = False
                  End Sub
        While i < sql.Length
            Dim c = sql(i)
            Dim nextChar = If(i + 1 < sql.Length, sql(i + 1), ChrW(0))
            If c = "-"c AndAlso nextChar = "-"c Then
                i = sql.IndexOf(ChrW(10), i)
                If i < 0 Then i = sql.Length
                Continue While
            ElseIf c = "/"c AndAlso nextChar = "*"c Then
                i = sql.IndexOf("*/", i + 2)
                i = If(i < 0, sql.Length, i + 2)
                Continue While
            ElseIf c = "'"c OrElse c = """"c OrElse c = "["c Then
                Dim close = If(c = "["c, "]"c, c)
                Dim j = i + 1
                Do
                    j = sql.IndexOf(close, j)
                    If j < 0 OrElse j + 1 >= sql.Length OrElse sql(j + 1) <> close Then Exit Do
                    j += 2
                Loop
                If first Is Nothing Then first = c
                prev = c
                lineStart = False
                i = If(j < 0, sql.Length, j + 1)
                Continue While
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "@"c OrElse c = "#"c Then
                Dim j = i
                Do While j < sql.Length AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse "_@#$".Contains(sql(j)))
                    j += 1
                Loop
                Dim word = sql.Substring(i, j - i).ToLowerInvariant()
                If depth = 0 AndAlso lineStart AndAlso first IsNot Nothing AndAlso StartsStatement(word, first, prev, values) Then cut(i, i)
                If first Is Nothing Then first = word
                If depth = 0 AndAlso word = "values" Then values = True
                prev = word
                lineStart = False
                i = j
                Continue While
            ElseIf c = ";"c AndAlso depth = 0 Then
                cut(i, i + 1)
            ElseIf c = ChrW(10) Then
                lineStart = True
            ElseIf Not Char.IsWhiteSpace(c) Then
                If c = "("c Then depth += 1
                If c = ")"c Then depth -= 1
                If first Is Nothing Then first = c
                prev = c
                lineStart = False
            End If
            i += 1
        End While
        cut(sql.Length, sql.Length)
        Return list
    End Function

    Private Function StartsStatement(word As String, first As String, prev As String, values As Boolean) As Boolean
        Select Case word
            Case "insert", "update", "delete", "create", "alter", "drop"
                Return True
            Case "select"
                Return Not ({"as", "union", "all", "except", "intersect"}.Contains(prev) OrElse first = "with" OrElse (first = "insert" AndAlso Not values))
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Maps one T-SQL statement to SQLite. Strings and comments are set aside first so that only
    ''' the SQL text is rewritten (N'..' loses its N). For ALTER VIEW the view to drop first is
    ''' returned in dropView and the statement becomes its CREATE VIEW.
    ''' </summary>
    Friend Function Translate(statement As String, ByRef dropView As String) As String
        Dim saved As New List(Of String)
        Dim s = Regex.Replace(statement, "--[^\n]*|/\*.*?\*/|(\bN)?'(?:[^']|'')*'",
                              Function(m)
                                  saved.Add(If(m.Groups(1).Success, m.Value.Substring(1), m.Value))
                                  Return ChrW(1) & (saved.Count - 1) & ChrW(1)
                              End Function, RegexOptions.Singleline)
        s = Regex.Replace(s, "\bsys\.(schemas|tables|views|columns|objects|sql_modules)\b", "sys_$1", Ignore)
        s = Regex.Replace(s, "(\[dbo\]|\bdbo)\.", "", Ignore)
        s = Regex.Replace(s, "\(\s*max\s*\)", "", Ignore)
        ' Leading comments go: the statement keyword comes first.
        s = Regex.Replace(s, "^(\s|\x01\d+\x01)*", "")

        If Regex.IsMatch(s, "^create\s+table\b", Ignore) Then
            s = Regex.Replace(s, "\b(big)?int\s+identity\s*(\(\s*\d+\s*,\s*\d+\s*\))?(\s+not\s+null)?\s+primary\s+key\b", "INTEGER PRIMARY KEY AUTOINCREMENT", Ignore)
            ' Text compares and sorts without case, as with SQL Server's default collation.
            s = Regex.Replace(s, "(?<=[\w\]""]\s+)(n?varchar|n?char|n?text|sysname)\b(\s*\(\s*\d+\s*\))?", "$0 COLLATE NOCASE", Ignore)
        End If
        s = Regex.Replace(s, "^delete\s+(?!from\b)", "delete from ", Ignore)
        Dim top = Regex.Match(s, "^select(\s+distinct)?\s+top\s*(?:\(\s*(\d+)\s*\)|(\d+))", Ignore)
        If top.Success Then
            s = "select" & top.Groups(1).Value & s.Substring(top.Length) & vbLf & "limit " & top.Groups(2).Value & top.Groups(3).Value
        End If
        Dim alter = Regex.Match(s, "^alter\s+view\s+([^\s(]+)", Ignore)
        If alter.Success Then
            dropView = alter.Groups(1).Value
            s = "CREATE" & s.Substring(5)
        End If
        Return Regex.Replace(s, "\x01(\d+)\x01", Function(m) saved(CInt(m.Groups(1).Value)))
    End Function

End Module

''' <summary>LEN(x): the length without trailing blanks, as in SQL Server.</summary>
<SqliteFunction(Name:="LEN", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class LenFunction
    Inherits SqliteFunction

    Public Overrides Function Invoke(args As Object()) As Object
        If args(0) Is Nothing OrElse IsDBNull(args(0)) Then Return DBNull.Value
        Return CLng(SqlBridge.Text(args(0)).TrimEnd(" "c).Length)
    End Function
End Class

''' <summary>
''' OBJECT_ID(name): a number made from the name alone (brackets and schema dropped, case
''' ignored), so it stays the same between queries and restarts.
''' </summary>
<SqliteFunction(Name:="OBJECT_ID", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class ObjectIdFunction
    Inherits SqliteFunction

    Public Overrides Function Invoke(args As Object()) As Object
        If args(0) Is Nothing OrElse IsDBNull(args(0)) Then Return DBNull.Value
        Dim name = args(0).ToString().Replace("[", "").Replace("]", "")
        name = name.Substring(name.LastIndexOf("."c) + 1).Trim().ToLowerInvariant()
        Dim hash = 2166136261L
        For Each ch In name
            hash = ((hash Xor AscW(ch)) * 16777619L) And &HFFFFFFFFL
        Next
        Return hash And &H7FFFFFFFL
    End Function
End Class
