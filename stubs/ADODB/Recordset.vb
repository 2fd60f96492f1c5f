' Stand-in for ADODB.Recordset / ADODB.RecordsetClass (Microsoft ActiveX Data Objects) on SQLite.
' The rows of the query are read into memory when it opens (as a keyset cursor holds its keys);
' with an updatable lock each row keeps the rowid of every table of the FROM clause, so edits, new
' rows and edits through a two-table join are written back to the right table.
Namespace ADODB
    Public Class Recordset
        Friend Class Column
            Public Name As String
            Public DeclaredType As String = ""
            Public BaseTable As String
            Public BaseColumn As String
            Public Size As Integer
            Public Kind As DataTypeEnum
        End Class

        Friend Class Row
            Public Values As Object()
            Public Changed As Boolean()
            Public RowIds As Object()
            Public IsNew As Boolean
        End Class

        Private _open As Boolean
        Private _conn As Connection
        Private _cursor As CursorTypeEnum
        Private _lock As LockTypeEnum
        Private _columns As New List(Of Column)
        Private _tables As New List(Of String)
        Private _rows As New List(Of Row)
        Private _pos As Integer
        Private _fields As Fields

        Public ReadOnly Property State As Integer
            Get
                Return If(_open, ObjectStateEnum.adStateOpen, ObjectStateEnum.adStateClosed)
            End Get
        End Property

        Public ReadOnly Property Fields As Fields
            Get
                CheckOpen()
                Return _fields
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Field
            Get
                Return Fields(Index)
            End Get
        End Property

        Public ReadOnly Property EOF As Boolean
            Get
                CheckOpen()
                Return _pos >= _rows.Count
            End Get
        End Property

        Public ReadOnly Property BOF As Boolean
            Get
                CheckOpen()
                Return _pos < 0 OrElse _rows.Count = 0
            End Get
        End Property

        Public ReadOnly Property RecordCount As Integer
            Get
                CheckOpen()
                Return If(_cursor = CursorTypeEnum.adOpenForwardOnly, -1, _rows.Count)
            End Get
        End Property

        ''' <summary>
        ''' Options is ignored: whether Source is a table name or a query is judged only by whether
        ''' it starts with SELECT.
        ''' </summary>
        Public Sub Open(Optional Source As Object = Nothing, Optional ActiveConnection As Object = Nothing, Optional CursorType As CursorTypeEnum = CursorTypeEnum.adOpenUnspecified, Optional LockType As LockTypeEnum = LockTypeEnum.adLockUnspecified, Optional Options As Integer = -1)
            If _open Then Throw Fail("Operation is not allowed when the object is open.", adErrObjectOpen)
            Dim sql As String
            Dim parameters As New List(Of Object)
            Dim conn As Connection = TryCast(ActiveConnection, Connection)
            If TypeOf Source Is Command Then
                Dim cmd As Command = DirectCast(Source, Command)
                sql = cmd.CommandText
                If conn Is Nothing Then conn = cmd.ActiveConnection
                For Each p As Parameter In cmd.Parameters
                    parameters.Add(p.Value)
                Next
            Else
                sql = CStr(Source)
            End If
            If conn Is Nothing Then Throw Fail("The connection cannot be used to perform this operation. It is either closed or invalid in this context.")
            _conn = conn
            ' Whatever the cursor type, the rows are a snapshot taken at Open, so a keyset or
            ' dynamic cursor does not see changes others make afterwards, unlike in ADO.
            _cursor = If(CursorType = CursorTypeEnum.adOpenUnspecified, CursorTypeEnum.adOpenForwardOnly, CursorType)
            ' Every lock type but read-only behaves alike: even adLockBatchOptimistic writes each
            ' row at Update or on a move, where ADO holds batch changes until UpdateBatch.
            _lock = If(LockType = LockTypeEnum.adLockUnspecified, LockTypeEnum.adLockReadOnly, LockType)
            _columns = New List(Of Column)
            _tables = New List(Of String)
            _rows = New List(Of Row)
            _pos = 0
            ' A bare table name opens the whole table.
            If Not Regex.IsMatch(sql, "^\s*SELECT\b", RegexOptions.IgnoreCase) Then sql = "SELECT * FROM " & sql.Trim()
            If conn.TextFolder IsNot Nothing Then
                TextDriver.Load(conn.TextFolder, sql, _columns, _rows)
            Else
                Load(conn.Sqlite, sql, parameters)
            End If
            _fields = New Fields(Me)
            _open = True
        End Sub

        Private Sub Load(cn As SqliteConnection, sql As String, parameters As List(Of Object))
            Dim translated As String = Translate(sql)
            If _lock <> LockTypeEnum.adLockReadOnly AndAlso Not Regex.IsMatch(translated, "\bGROUP\s+BY\b|^\s*SELECT\s+DISTINCT\b", RegexOptions.IgnoreCase) Then
                ' The rowid of each table of the FROM clause, as hidden leading columns.
                Dim ids As New List(Of String)
                For Each m As Match In Regex.Matches(Regex.Replace(translated, "'(?:[^']|'')*'", "''"), "\b(?:FROM|JOIN)\s+(\[[^\]]+\]|[\w]+)(?:\s+(?:AS\s+)?(?!(?:WHERE|INNER|LEFT|RIGHT|JOIN|ON|ORDER|GROUP|LIMIT)\b)(\w+))?", RegexOptions.IgnoreCase)
                    Dim table As String = Unbracket(m.Groups(1).Value)
                    Dim reference As String = If(m.Groups(2).Success, m.Groups(2).Value, "[" & table & "]")
                    ids.Add(reference & ".rowid AS [__rowid" & _tables.Count & "]")
                    _tables.Add(table)
                Next
                If ids.Count > 0 Then translated = Regex.Replace(translated, "^\s*SELECT\s+", "SELECT " & String.Join(", ", ids) & ", ", RegexOptions.IgnoreCase)
            End If
            Try
                Using c As New SqliteCommand(translated, cn)
                    For Each v As Object In parameters
                        c.Parameters.Add(New SqliteParameter With {.Value = ToDb(v)})
                    Next
                    Using r = c.ExecuteReader()
                        Dim schema As DataTable = r.GetSchemaTable()
                        Dim hidden As Integer = _tables.Count
                        For i As Integer = hidden To r.FieldCount - 1
                            Dim col As New Column With {.Name = r.GetName(i), .DeclaredType = If(r.GetDataTypeName(i), "").ToUpperInvariant()}
                            Dim s As DataRow = schema.Rows(i)
                            If Not IsDBNull(s("BaseTableName")) AndAlso CStr(s("BaseTableName")) <> "" Then
                                col.BaseTable = CStr(s("BaseTableName"))
                                col.BaseColumn = CStr(s("BaseColumnName"))
                            End If
                            Describe(col)
                            _columns.Add(col)
                        Next
                        Do While r.Read()
                            Dim row As New Row With {.Values = New Object(_columns.Count - 1) {}, .Changed = New Boolean(_columns.Count - 1) {}, .RowIds = New Object(hidden - 1) {}}
                            For i As Integer = 0 To hidden - 1
                                row.RowIds(i) = r.GetValue(i)
                            Next
                            For i As Integer = 0 To _columns.Count - 1
                                row.Values(i) = FromDb(r, hidden + i, _columns(i))
                            Next
                            _rows.Add(row)
                        Loop
                    End Using
                End Using
            Catch ex As SqliteException
                Throw Fail(ex.Message)
            End Try
        End Sub

        ' Type and declared width as ADO reports them for a Jet column.
        Private Shared Sub Describe(col As Column)
            Dim t As String = col.DeclaredType
            Dim m As Match = Regex.Match(t, "\(\s*(\d+)")
            If t.StartsWith("TEXT") OrElse t.Contains("CHAR") Then
                col.Kind = DataTypeEnum.adVarWChar
                col.Size = If(m.Success, CInt(m.Groups(1).Value), 255)
            ElseIf t.StartsWith("MEMO") Then
                col.Kind = DataTypeEnum.adLongVarWChar
                col.Size = 536870910
            ElseIf t = "BIT" Then
                col.Kind = DataTypeEnum.adBoolean
                col.Size = 2
            ElseIf t.StartsWith("DATE") Then
                col.Kind = DataTypeEnum.adDate
                col.Size = 8
            ElseIf t = "DOUBLE" OrElse t = "FLOAT" OrElse t = "REAL" Then
                col.Kind = DataTypeEnum.adDouble
                col.Size = 8
            ElseIf t.StartsWith("DECIMAL") OrElse t.StartsWith("NUMERIC") Then
                col.Kind = DataTypeEnum.adNumeric
                col.Size = 19
            ElseIf t = "SMALLINT" Then
                col.Kind = DataTypeEnum.adSmallInt
                col.Size = 2
            ElseIf t.Contains("INT") OrElse t = "LONG" Then
                col.Kind = DataTypeEnum.adInteger
                col.Size = 4
            Else
                col.Kind = DataTypeEnum.adVariant
                col.Size = 255
            End If
        End Sub

        Private Shared Function FromDb(r As SqliteDataReader, i As Integer, col As Column) As Object
            Dim v As Object
            Try
                v = r.GetValue(i)
            Catch
                Return DBNull.Value
            End Try
            ' A Yes/No column comes back as the Integer -1 or 0, and a date as the text SQLite
            ' holds, not as the Boolean or Date that ADO returns for such fields.
            If TypeOf v Is Long AndAlso CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue Then v = CInt(v)
            If col.Kind = DataTypeEnum.adVariant AndAlso col.BaseTable Is Nothing Then
                If TypeOf v Is String Then col.Kind = DataTypeEnum.adVarWChar
                If TypeOf v Is Integer Then col.Kind = DataTypeEnum.adInteger
                If TypeOf v Is Double Then col.Kind = DataTypeEnum.adDouble
            End If
            Return v
        End Function

        ' Values go to SQLite as Jet keeps them: Yes/No as -1/0, dates as sortable text.
        Friend Shared Function ToDb(v As Object) As Object
            If v Is Nothing Then Return DBNull.Value
            If TypeOf v Is Field Then v = DirectCast(v, Field).Value
            If TypeOf v Is Boolean Then Return If(CBool(v), -1, 0)
            If TypeOf v Is DateTime Then Return DateText(CDate(v))
            Return v
        End Function

        ' Conversion on assignment to the column's type; a value that does not fit fails as in Jet.
        Private Function Coerce(col As Column, v As Object) As Object
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
            If TypeOf v Is Field Then v = DirectCast(v, Field).Value
            If col.BaseTable Is Nothing AndAlso col.Kind = DataTypeEnum.adVariant Then Return v
            Select Case col.Kind
                Case DataTypeEnum.adVarWChar, DataTypeEnum.adLongVarWChar
                    Dim s As String = CStr(v)
                    If s.Length > col.Size Then Throw Fail("The field is too small to accept the amount of data you attempted to add.  Try inserting or pasting less data.")
                    Return s
                Case DataTypeEnum.adBoolean : Return CBool(v)
                Case DataTypeEnum.adDate : Return CDate(v)
                Case DataTypeEnum.adDouble : Return CDbl(v)
                Case DataTypeEnum.adNumeric : Return CDec(v)
                Case DataTypeEnum.adSmallInt : Return CShort(v)
                Case DataTypeEnum.adInteger : Return CInt(v)
            End Select
            Return v
        End Function

        Private Sub CheckOpen()
            If Not _open Then Throw Fail("Operation is not allowed when the object is closed.", adErrObjectClosed)
        End Sub

        Private Function Current() As Row
            CheckOpen()
            If _pos < 0 OrElse _pos >= _rows.Count Then Throw Fail("Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.", adErrNoCurrentRecord)
            Return _rows(_pos)
        End Function

        Private Sub CheckUpdatable()
            CheckOpen()
            If _lock = LockTypeEnum.adLockReadOnly Then Throw Fail("Current Recordset does not support updating. This may be a limitation of the provider, or of the selected locktype.", adErrFeatureNotAvailable)
        End Sub

        Friend ReadOnly Property ColumnList As List(Of Column)
            Get
                Return _columns
            End Get
        End Property

        Friend Function GetValue(i As Integer) As Object
            Return Current().Values(i)
        End Function

        Friend Sub SetValue(i As Integer, v As Object)
            CheckUpdatable()
            Dim row As Row = Current()
            row.Values(i) = Coerce(_columns(i), v)
            row.Changed(i) = True
        End Sub

        Private Function Pending() As Boolean
            If _pos < 0 OrElse _pos >= _rows.Count Then Return False
            Return _rows(_pos).IsNew OrElse _rows(_pos).Changed.Contains(True)
        End Function

        Public Sub MoveNext()
            If Pending() Then Update()
            Current()
            _pos += 1
        End Sub

        Public Sub MoveFirst()
            If Pending() Then Update()
            CheckOpen()
            _pos = 0
        End Sub

        Public Sub MoveLast()
            If Pending() Then Update()
            CheckOpen()
            If _rows.Count = 0 Then Throw Fail("Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.", adErrNoCurrentRecord)
            _pos = _rows.Count - 1
        End Sub

        ''' <summary>
        ''' FieldList and Values are ignored, so fields must be set one by one; ADO's AddNew assigns
        ''' them and saves the new row at once.
        ''' </summary>
        Public Sub AddNew(Optional FieldList As Object = Nothing, Optional Values As Object = Nothing)
            CheckUpdatable()
            If Pending() Then Update()
            Dim row As New Row With {.Values = New Object(_columns.Count - 1) {}, .Changed = New Boolean(_columns.Count - 1) {}, .RowIds = New Object(_tables.Count - 1) {}, .IsNew = True}
            ' A Yes/No field is never Null in Jet: a new row shows False until set.
            For i As Integer = 0 To _columns.Count - 1
                row.Values(i) = If(_columns(i).Kind = DataTypeEnum.adBoolean, CObj(False), DBNull.Value)
            Next
            _rows.Add(row)
            _pos = _rows.Count - 1
        End Sub

        ' Writes the current row: an INSERT for a new row (then read back, with its defaults and
        ' counter), an UPDATE by rowid of each table whose columns changed.
        Public Sub Update(Optional FieldList As Object = Nothing, Optional Values As Object = Nothing)
            CheckUpdatable()
            If Not Pending() Then Return
            Dim row As Row = _rows(_pos)
            Dim cn As SqliteConnection = _conn.Sqlite
            ' A new row with no value set goes into the first table that has columns here.
            Dim owner As Integer = Math.Max(0, _tables.FindIndex(Function(tb) _columns.Any(Function(cl) String.Equals(cl.BaseTable, tb, StringComparison.OrdinalIgnoreCase))))
            If row.Changed.Contains(True) Then owner = -1
            Try
                For t As Integer = 0 To _tables.Count - 1
                    Dim table As String = _tables(t)
                    Dim cols As New List(Of Integer)
                    For i As Integer = 0 To _columns.Count - 1
                        If row.Changed(i) AndAlso String.Equals(_columns(i).BaseTable, table, StringComparison.OrdinalIgnoreCase) Then cols.Add(i)
                    Next
                    Using c As New SqliteCommand("", cn)
                        For Each i As Integer In cols
                            c.Parameters.Add(New SqliteParameter With {.Value = ToDb(row.Values(i))})
                        Next
                        If row.IsNew Then
                            If cols.Count = 0 AndAlso t <> owner Then Continue For
                            c.CommandText = If(cols.Count = 0, "INSERT INTO [" & table & "] DEFAULT VALUES",
                                "INSERT INTO [" & table & "] (" & String.Join(", ", cols.Select(Function(i) "[" & _columns(i).BaseColumn & "]")) & ") VALUES (" & String.Join(", ", cols.Select(Function(i) "?")) & ")")
                            c.ExecuteNonQuery()
                            c.CommandText = "SELECT last_insert_rowid()"
                            c.Parameters.Clear()
                            row.RowIds(t) = c.ExecuteScalar()
                            Reload(cn, row, t)
                        ElseIf cols.Count > 0 Then
                            If row.RowIds(t) Is Nothing OrElse TypeOf row.RowIds(t) Is DBNull Then Throw Fail("Insufficient key column information for updating or refreshing.")
                            c.CommandText = "UPDATE [" & table & "] SET " & String.Join(", ", cols.Select(Function(i) "[" & _columns(i).BaseColumn & "]=?")) & " WHERE rowid=?"
                            c.Parameters.Add(New SqliteParameter With {.Value = row.RowIds(t)})
                            c.ExecuteNonQuery()
                        End If
                    End Using
                Next
                If _tables.Count = 0 AndAlso (row.IsNew OrElse row.Changed.Contains(True)) Then Throw Fail("Insufficient key column information for updating or refreshing.")
            Catch ex As SqliteException
                Throw Fail(ex.Message)
            End Try
            row.IsNew = False
            Array.Clear(row.Changed, 0, row.Changed.Length)
        End Sub

        Private Sub Reload(cn As SqliteConnection, row As Row, t As Integer)
            Using c As New SqliteCommand("SELECT * FROM [" & _tables(t) & "] WHERE rowid=?", cn)
                c.Parameters.Add(New SqliteParameter With {.Value = row.RowIds(t)})
                Using r = c.ExecuteReader()
                    If Not r.Read() Then Return
                    For k As Integer = 0 To r.FieldCount - 1
                        For i As Integer = 0 To _columns.Count - 1
                            If String.Equals(_columns(i).BaseTable, _tables(t), StringComparison.OrdinalIgnoreCase) AndAlso String.Equals(_columns(i).BaseColumn, r.GetName(k), StringComparison.OrdinalIgnoreCase) Then
                                row.Values(i) = FromDb(r, k, _columns(i))
                            End If
                        Next
                    Next
                End Using
            End Using
        End Sub

        ' adEditNone, adEditInProgress or adEditAdd.
        Public ReadOnly Property EditMode As Integer
            Get
                ' On a closed recordset this gives 0 instead of the closed-object error that ADO
                ' raises.
                If Not Pending() Then Return 0
                Return If(_rows(_pos).IsNew, 2, 1)
            End Get
        End Property

        ' A new row is dropped and the last row becomes current; an edited row is read again.
        Public Sub CancelUpdate()
            CheckOpen()
            If Not Pending() Then Return
            Dim row As Row = _rows(_pos)
            If row.IsNew Then
                _rows.RemoveAt(_pos)
                _pos = Math.Max(0, _rows.Count - 1)
                Return
            End If
            For t As Integer = 0 To _tables.Count - 1
                Reload(_conn.Sqlite, row, t)
            Next
            Array.Clear(row.Changed, 0, row.Changed.Length)
        End Sub

        ' A row being edited and not yet saved is dropped.
        Public Sub Close()
            CheckOpen()
            _open = False
            _rows = New List(Of Row)
            _conn = Nothing
        End Sub
    End Class

    Public Class RecordsetClass
        Inherits Recordset
    End Class
End Namespace
