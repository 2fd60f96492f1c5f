' Stand-in for the Jet engine behind ADODB: turns the Jet SQL that the program writes into SQLite SQL,
' registers the Jet functions it calls (LEN, ISNUMERIC, YEAR, SUM over text with a decimal comma),
' and raises errors the way the COM library does (COMException carrying an HRESULT).
Namespace ADODB
    Friend Module JetSql
        Friend Const E_FAIL As Integer = &H80004005
        Friend Const adErrItemNotFound As Integer = &H800A0CC1
        Friend Const adErrNoCurrentRecord As Integer = &H800A0BCD
        Friend Const adErrObjectClosed As Integer = &H800A0E78
        Friend Const adErrObjectOpen As Integer = &H800A0E79
        Friend Const adErrFeatureNotAvailable As Integer = &H800A0CB3

        Friend Function Fail(message As String, Optional hresult As Integer = E_FAIL) As Exception
            Return New COMException(message, hresult)
        End Function

        Private _registered As Boolean

        ' Functions are bound to each SQLite connection when it opens, so they are registered once
        ' before the first one.
        Friend Sub RegisterFunctions()
            If _registered Then Return
            SqliteFunction.RegisterFunction(GetType(JetLen))
            SqliteFunction.RegisterFunction(GetType(JetIsNumeric))
            SqliteFunction.RegisterFunction(GetType(JetYear))
            SqliteFunction.RegisterFunction(GetType(JetSum))
            _registered = True
        End Sub

        ' Applies f to the parts of the SQL that are outside 'quoted literals'.
        Private Function OutsideLiterals(sql As String, f As Func(Of String, String)) As String
            Dim sb As New StringBuilder
            Dim i As Integer = 0
            Do While i < sql.Length
                Dim q As Integer = sql.IndexOf("'"c, i)
                If q < 0 Then
                    sb.Append(f(sql.Substring(i)))
                    Exit Do
                End If
                sb.Append(f(sql.Substring(i, q - i)))
                Dim e As Integer = q + 1
                Do While e < sql.Length
                    If sql(e) = "'"c Then
                        If e + 1 < sql.Length AndAlso sql(e + 1) = "'"c Then
                            e += 2
                            Continue Do
                        End If
                        Exit Do
                    End If
                    e += 1
                Loop
                e = Math.Min(e, sql.Length - 1)
                sb.Append(sql, q, e - q + 1)
                i = e + 1
            Loop
            Return sb.ToString()
        End Function

        ' Jet date literal #MM/dd/yyyy[ hh:mm:ss]#, sometimes written doubled (##...##).
        Private ReadOnly DateLiteral As New Regex("#+\s*(\d{1,2})/(\d{1,2})/(\d{4})(\s+(\d{1,2}):(\d{2})(:(\d{2}))?)?\s*#+")

        Friend Function DateText(d As DateTime) As String
            Return d.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
        End Function

        ' SELECT, UPDATE, DELETE and DDL other than ALTER COLUMN.
        Friend Function Translate(sql As String) As String
            Dim s As String = sql.Trim()
            Do While s.EndsWith(";")
                s = s.Substring(0, s.Length - 1).TrimEnd()
            Loop
            Dim top As String = Nothing
            Dim ddl As Boolean = Regex.IsMatch(s, "^(CREATE|ALTER)\s+TABLE\b", RegexOptions.IgnoreCase)
            s = OutsideLiterals(s,
                Function(part As String) As String
                    ' A date literal becomes quoted text in the form yyyy-MM-dd HH:mm:ss, so dates
                    ' are stored and compared as text here, where Jet keeps them as numeric date
                    ' values.
                    part = DateLiteral.Replace(part, Function(m) "'" & DateText(New DateTime(CInt(m.Groups(3).Value), CInt(m.Groups(1).Value), CInt(m.Groups(2).Value),
                        If(m.Groups(5).Success, CInt(m.Groups(5).Value), 0), If(m.Groups(6).Success, CInt(m.Groups(6).Value), 0), If(m.Groups(8).Success, CInt(m.Groups(8).Value), 0))) & "'")
                    part = Regex.Replace(part, "\bTRUE\b", "-1", RegexOptions.IgnoreCase)
                    part = Regex.Replace(part, "\bFALSE\b", "0", RegexOptions.IgnoreCase)
                    If ddl Then part = TranslateTypes(part)
                    Return part
                End Function)
            ' TOP n becomes LIMIT n, which stops at exactly n rows, whereas Jet's TOP also returns
            ' the rows that tie with the last one on the ORDER BY. TOP n PERCENT is not matched.
            Dim m2 As Match = Regex.Match(s, "^SELECT\s+TOP\s+(\d+)\s+", RegexOptions.IgnoreCase)
            If m2.Success Then
                top = m2.Groups(1).Value
                s = "SELECT " & s.Substring(m2.Length)
            End If
            s = Regex.Replace(s, "^DELETE\s+\*\s+FROM\b", "DELETE FROM", RegexOptions.IgnoreCase)
            If ddl AndAlso Regex.IsMatch(s, "\bINTEGER\s+/\*COUNTER\*/", RegexOptions.IgnoreCase) Then
                ' A counter becomes SQLite's own row number: with the table's single-column
                ' PRIMARY KEY when there is one, otherwise by declaring it the key.
                If Regex.IsMatch(s, "PRIMARY\s+KEY", RegexOptions.IgnoreCase) Then
                    s = s.Replace("/*COUNTER*/", "")
                Else
                    s = s.Replace("/*COUNTER*/", "PRIMARY KEY AUTOINCREMENT")
                End If
            End If
            If top IsNot Nothing Then s &= " LIMIT " & top
            Return s
        End Function

        ' Access column types to the declared types the stand-in reads back (TEXT(n) for the width).
        Friend Function TranslateTypes(part As String) As String
            part = Regex.Replace(part, "\b(COUNTER|AUTOINCREMENT)\b", "INTEGER /*COUNTER*/", RegexOptions.IgnoreCase)
            ' SQLite keeps the width only in the declared type and stores longer text in full,
            ' whereas Jet refuses a value longer than the field size. NOCASE here ignores case for
            ' ASCII letters only.
            part = Regex.Replace(part, "\b(N?VARCHAR|N?CHAR|TEXT)\s*\(\s*(\d+)\s*\)", "TEXT($2) COLLATE NOCASE", RegexOptions.IgnoreCase)
            part = Regex.Replace(part, "\bTEXT\b(?!\()", "TEXT(255) COLLATE NOCASE", RegexOptions.IgnoreCase)
            part = Regex.Replace(part, "\b(MEMO|LONGTEXT)\b", "MEMO COLLATE NOCASE", RegexOptions.IgnoreCase)
            part = Regex.Replace(part, "\b(BIT|YESNO)\b(\s+NULL\b)?", "BIT NOT NULL DEFAULT 0", RegexOptions.IgnoreCase)
            Return part
        End Function

        Private ReadOnly AlterColumn As New Regex("^ALTER\s+TABLE\s+(\[[^\]]+\]|\S+)\s+ALTER\s+COLUMN\s+(\[[^\]]+\]|\S+)\s+(.+?)(\s+NULL)?\s*;?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)

        Friend Function Unbracket(name As String) As String
            Return name.Trim().Trim("["c, "]"c, """"c, "`"c)
        End Function

        ' SQLite has no ALTER COLUMN: the table is rebuilt with the new declaration of that column
        ' (same columns, same order, rows copied).
        Friend Function TryAlterColumn(cn As SqliteConnection, sql As String) As Boolean
            Dim m As Match = AlterColumn.Match(sql.Trim())
            If Not m.Success Then Return False
            Dim table As String = Unbracket(m.Groups(1).Value)
            Dim col As String = Unbracket(m.Groups(2).Value)
            Dim newType As String = TranslateTypes(m.Groups(3).Value.Trim())
            Dim create As String
            Using c As New SqliteCommand("SELECT name, sql FROM sqlite_master WHERE type='table' AND name=? COLLATE NOCASE", cn)
                c.Parameters.Add(New SqliteParameter With {.Value = table})
                Using r = c.ExecuteReader()
                    If Not r.Read() Then Throw Fail("The Microsoft Jet database engine cannot find the input table or query '" & table & "'.")
                    table = r.GetString(0)
                    create = r.GetString(1)
                End Using
            End Using
            Dim open As Integer = create.IndexOf("("c)
            Dim body As String = create.Substring(open + 1, create.LastIndexOf(")"c) - open - 1)
            Dim parts As New List(Of String)
            Dim depth As Integer = 0, start As Integer = 0
            For i As Integer = 0 To body.Length - 1
                If body(i) = "("c Then depth += 1
                If body(i) = ")"c Then depth -= 1
                If body(i) = ","c AndAlso depth = 0 Then
                    parts.Add(body.Substring(start, i - start))
                    start = i + 1
                End If
            Next
            parts.Add(body.Substring(start))
            Dim found As Boolean = False
            For i As Integer = 0 To parts.Count - 1
                Dim p As String = parts(i).Trim()
                Dim first As String = Regex.Match(p, "^(\[[^\]]+\]|""[^""]+""|`[^`]+`|\S+)").Value
                If String.Equals(Unbracket(first), col, StringComparison.OrdinalIgnoreCase) Then
                    parts(i) = " [" & Unbracket(first) & "] " & newType
                    found = True
                End If
            Next
            If Not found Then Throw Fail("Field '" & col & "' not found in table '" & table & "'.")
            Dim steps As String() = {
                "BEGIN",
                "CREATE TABLE [__jet_rebuild] (" & String.Join(",", parts) & ")",
                "INSERT INTO [__jet_rebuild] SELECT * FROM [" & table & "]",
                "DROP TABLE [" & table & "]",
                "ALTER TABLE [__jet_rebuild] RENAME TO [" & table & "]",
                "COMMIT"}
            Try
                For Each st As String In steps
                    Using c As New SqliteCommand(st, cn)
                        c.ExecuteNonQuery()
                    End Using
                Next
            Catch
                Using c As New SqliteCommand("ROLLBACK", cn)
                    Try
                        c.ExecuteNonQuery()
                    Catch
                    End Try
                End Using
                Throw
            End Try
            Return True
        End Function

        ' Jet stores True as -1; an UPDATE that writes 1 into a Yes/No column still reads as True
        ' and must match "=-1" later, so the Yes/No columns that the statement names are set back
        ' to -1/0.
        Friend Sub NormalizeBits(cn As SqliteConnection, sql As String)
            Dim m As Match = Regex.Match(sql, "^\s*UPDATE\s+(\[[^\]]+\]|\S+)", RegexOptions.IgnoreCase)
            If Not m.Success Then Return
            Dim table As String = Unbracket(m.Groups(1).Value)
            Dim bits As New List(Of String)
            Using c As New SqliteCommand("PRAGMA table_info([" & table & "])", cn)
                Using r = c.ExecuteReader()
                    Do While r.Read()
                        Dim name As String = r.GetString(1)
                        If r.GetString(2).ToUpperInvariant() = "BIT" AndAlso Regex.IsMatch(sql, "\b" & Regex.Escape(name) & "\b", RegexOptions.IgnoreCase) Then bits.Add(name)
                    Loop
                End Using
            End Using
            For Each b As String In bits
                Using c As New SqliteCommand("UPDATE [" & table & "] SET [" & b & "]=-1 WHERE [" & b & "]<>0 AND [" & b & "]<>-1", cn)
                    c.ExecuteNonQuery()
                End Using
            Next
        End Sub

        ' Number text as the program stores it: Italian decimal comma, or a plain dot.
        Friend Function ParseNumber(v As Object, ByRef result As Double) As Boolean
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return False
            If TypeOf v Is String Then
                Dim s As String = CStr(v).Trim()
                If s.Contains(",") Then s = s.Replace(".", "").Replace(",", ".")
                Return Double.TryParse(s, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, result)
            End If
            Try
                result = Convert.ToDouble(v, Globalization.CultureInfo.InvariantCulture)
                Return True
            Catch
                Return False
            End Try
        End Function
    End Module

    <SqliteFunction(Name:="LEN", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetLen
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If TypeOf args(0) Is DBNull OrElse args(0) Is Nothing Then Return DBNull.Value
            Return Convert.ToString(args(0), Globalization.CultureInfo.InvariantCulture).Length
        End Function
    End Class

    <SqliteFunction(Name:="ISNUMERIC", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetIsNumeric
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            Dim d As Double
            Return If(ParseNumber(args(0), d), -1, 0)
        End Function
    End Class

    <SqliteFunction(Name:="YEAR", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetYear
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            Dim d As DateTime
            ' Only text that parses as a date in the invariant culture's month-first order gives a
            ' year. A number gives Null here, where Jet reads it as a date serial.
            If TypeOf args(0) Is String AndAlso DateTime.TryParse(CStr(args(0)), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then Return d.Year
            Return DBNull.Value
        End Function
    End Class

    ' Jet's SUM converts text to numbers (the program sums amounts kept as text with a comma).
    <SqliteFunction(Name:="SUM", Arguments:=1, FuncType:=FunctionType.Aggregate)>
    Friend Class JetSum
        Inherits SqliteFunction
        Public Overrides Sub [Step](args() As Object, stepNumber As Integer, ByRef contextData As Object)
            Dim d As Double
            If Not ParseNumber(args(0), d) Then Return
            If TypeOf args(0) Is Long AndAlso (contextData Is Nothing OrElse TypeOf contextData Is Long) Then
                contextData = If(contextData Is Nothing, 0L, CLng(contextData)) + CLng(args(0))
            Else
                contextData = If(contextData Is Nothing, 0.0, CDbl(contextData)) + d
            End If
        End Sub
        Public Overrides Function Final(contextData As Object) As Object
            Return If(contextData, DBNull.Value)
        End Function
    End Class
End Namespace
