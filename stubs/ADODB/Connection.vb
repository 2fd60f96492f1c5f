' Stand-in for ADODB.Connection / ADODB.ConnectionClass (Microsoft ActiveX Data Objects) with the Jet
' OLE DB provider: a Jet connection string opens its Data Source file as a SQLite database; with
' Extended Properties=text the Data Source folder is read as CSV tables (Jet text driver). SQL Server
' (Provider=sqloledb) is not available here and fails as an unreachable server does.
Namespace ADODB
    Public Class Connection
        Private _cn As SqliteConnection
        Private _textFolder As String

        Public Property ConnectionString As String = ""
        ''' <summary>
        ''' Only stored: nothing in this stub reads it, whereas ADO uses it to choose a client-side
        ''' or server-side cursor.
        ''' </summary>
        Public Property CursorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer

        Public ReadOnly Property State As Integer
            Get
                Return If(_cn IsNot Nothing OrElse _textFolder IsNot Nothing, ObjectStateEnum.adStateOpen, ObjectStateEnum.adStateClosed)
            End Get
        End Property

        Friend ReadOnly Property Sqlite As SqliteConnection
            Get
                If _cn Is Nothing AndAlso _textFolder Is Nothing Then Throw Fail("Operation is not allowed when the object is closed.", adErrObjectClosed)
                Return _cn
            End Get
        End Property

        Friend ReadOnly Property TextFolder As String
            Get
                Return _textFolder
            End Get
        End Property

        ''' <summary>
        ''' UserID, Password, Options and any Jet OLEDB:Database Password in the string are ignored
        ''' here, unlike ADO with Jet, which checks the database password when it opens the file.
        ''' </summary>
        Public Sub Open(Optional ConnectionString As String = "", Optional UserID As String = "", Optional Password As String = "", Optional Options As Integer = -1)
            If State = ObjectStateEnum.adStateOpen Then Throw Fail("Operation is not allowed when the object is open.", adErrObjectOpen)
            If Not String.IsNullOrEmpty(ConnectionString) Then Me.ConnectionString = ConnectionString
            Dim props As Dictionary(Of String, String) = ParseConnectionString(Me.ConnectionString)
            Dim provider As String = If(props.ContainsKey("provider"), props("provider"), "")
            If provider.IndexOf("jet", StringComparison.OrdinalIgnoreCase) < 0 AndAlso provider.IndexOf("ace", StringComparison.OrdinalIgnoreCase) < 0 Then
                Throw Fail("[DBNETLIB][ConnectionOpen (Connect()).]SQL Server does not exist or access denied.")
            End If
            Dim source As String = If(props.ContainsKey("data source"), props("data source"), "")
            Dim extended As String = If(props.ContainsKey("extended properties"), props("extended properties"), "")
            If Regex.IsMatch(extended, "^\s*text\b", RegexOptions.IgnoreCase) Then
                Dim folder As String = ResolvePath(source)
                If Not Directory.Exists(folder) Then Throw Fail("'" & source & "' is not a valid path.")
                _textFolder = folder
                Return
            End If
            Dim file As String = ResolvePath(source)
            If Not IO.File.Exists(file) Then Throw Fail("Could not find file '" & source & "'.")
            RegisterFunctions()
            Dim cn As New SqliteConnection("Data Source=" & file & ";Version=3;Pooling=False")
            cn.Open()
            Using c As New SqliteCommand("PRAGMA busy_timeout=30000", cn)
                c.ExecuteNonQuery()
            End Using
            _cn = cn
        End Sub

        Public Sub Close()
            If State = ObjectStateEnum.adStateClosed Then Throw Fail("Operation is not allowed when the object is closed.", adErrObjectClosed)
            If _cn IsNot Nothing Then _cn.Dispose()
            _cn = Nothing
            _textFolder = Nothing
        End Sub

        ' Runs DDL, UPDATE and DELETE; a SELECT comes back as a read-only Recordset.
        Public Function Execute(CommandText As String, Optional ByRef RecordsAffected As Object = Nothing, Optional Options As Integer = -1) As Recordset
            Dim cn As SqliteConnection = Sqlite
            If Regex.IsMatch(CommandText, "^\s*SELECT\b", RegexOptions.IgnoreCase) Then
                Dim rs As New Recordset
                rs.Open(CommandText, Me, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
                Return rs
            End If
            Try
                If TryAlterColumn(cn, CommandText) Then
                    RecordsAffected = 0
                Else
                    Using c As New SqliteCommand(Translate(CommandText), cn)
                        RecordsAffected = c.ExecuteNonQuery()
                    End Using
                    NormalizeBits(cn, CommandText)
                End If
            Catch ex As SqliteException
                ' The caller gets SQLite's own message under the general failure code, where Jet
                ' raises its own messages and error numbers.
                Throw Fail(ex.Message)
            End Try
            Return New Recordset
        End Function

        Private Shared Function ParseConnectionString(s As String) As Dictionary(Of String, String)
            Dim d As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each m As Match In Regex.Matches(s & ";", "\s*([^=;]+?)\s*=\s*(""[^""]*""|'[^']*'|[^;]*);")
                d(m.Groups(1).Value.ToLowerInvariant()) = m.Groups(2).Value.Trim().Trim(""""c, "'"c)
            Next
            Return d
        End Function

        ' Windows paths from the program: backslashes become slashes, and each part of the path is
        ' matched without regard to case, as on Windows.
        Friend Shared Function ResolvePath(p As String) As String
            p = p.Replace("\"c, "/"c)
            If File.Exists(p) OrElse Directory.Exists(p) Then Return p
            Dim parts As String() = p.Split("/"c)
            Dim cur As String = If(p.StartsWith("/"), "/", "")
            For Each part As String In parts
                If part = "" Then Continue For
                Dim nextPath As String = Path.Combine(If(cur = "", ".", cur), part)
                If Not File.Exists(nextPath) AndAlso Not Directory.Exists(nextPath) AndAlso Directory.Exists(If(cur = "", ".", cur)) Then
                    Dim match As String = Directory.EnumerateFileSystemEntries(If(cur = "", ".", cur)).FirstOrDefault(Function(e) String.Equals(Path.GetFileName(e), part, StringComparison.OrdinalIgnoreCase))
                    If match IsNot Nothing Then nextPath = match
                End If
                cur = nextPath
            Next
            Return cur
        End Function
    End Class

    Public Class ConnectionClass
        Inherits Connection
    End Class
End Namespace
