' Stand-in for System.Data.OleDb with the Jet provider, which Mono lacks (its OleDb types throw
' NotImplementedException): the connection, command, ? parameters and adapter that the program's
' grid fills use, reading the SELECT into a DataSet table through this ADODB stand-in.
Namespace ADODB.OleDb
    Public Class OleDbConnection
        Friend Cn As Connection
        Public Property ConnectionString As String = ""

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        ''' <summary>
        ''' A second Open replaces the held connection without closing it, whereas System.Data.OleDb
        ''' throws when the connection is already open.
        ''' </summary>
        Public Sub Open()
            Dim cn As New Connection
            cn.Open(ConnectionString)
            Me.Cn = cn
        End Sub

        Public Sub Close()
            If Cn IsNot Nothing Then Cn.Close()
            Cn = Nothing
        End Sub

        Public Sub Dispose()
            Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Public Property Connection As OleDbConnection
        Public Property CommandText As String = ""
        Public ReadOnly Property Parameters As New OleDbParameterCollection
    End Class

    ' Positional: the names are not used, as with the Jet provider.
    Public Class OleDbParameterCollection
        Friend ReadOnly Values As New List(Of Object)

        Public Sub AddWithValue(parameterName As String, value As Object)
            Values.Add(value)
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Public Property SelectCommand As OleDbCommand

        Public Function Fill(dataSet As DataSet, srcTable As String) As Integer
            Dim conn As OleDbConnection = SelectCommand.Connection
            Dim own As Boolean = conn.Cn Is Nothing
            If own Then conn.Open()
            Dim cmd As New Command With {.ActiveConnection = conn.Cn, .CommandText = SelectCommand.CommandText}
            For Each v As Object In SelectCommand.Parameters.Values
                ' Each value is declared as text of width 255, whatever its type; AddWithValue in
                ' System.Data.OleDb infers the type from the value.
                cmd.Parameters.Append(cmd.CreateParameter("", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, 255, v))
            Next
            Dim rs As New Recordset
            rs.Open(cmd, conn.Cn, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
            Dim table As DataTable = If(dataSet.Tables.Contains(srcTable), dataSet.Tables(srcTable), dataSet.Tables.Add(srcTable))
            For Each f As Field In rs.Fields
                If Not table.Columns.Contains(f.Name) Then table.Columns.Add(f.Name, ClrType(f.Type))
            Next
            Dim count As Integer = 0
            Do While Not rs.EOF
                Dim row As DataRow = table.NewRow()
                For Each f As Field In rs.Fields
                    row(f.Name) = f.Value
                Next
                table.Rows.Add(row)
                count += 1
                rs.MoveNext()
            Loop
            rs.Close()
            If own Then conn.Close()
            Return count
        End Function

        Private Shared Function ClrType(t As DataTypeEnum) As Type
            Select Case t
                Case DataTypeEnum.adBoolean : Return GetType(Boolean)
                Case DataTypeEnum.adDate : Return GetType(DateTime)
                Case DataTypeEnum.adDouble : Return GetType(Double)
                Case DataTypeEnum.adNumeric : Return GetType(Decimal)
                Case DataTypeEnum.adSmallInt : Return GetType(Short)
                Case DataTypeEnum.adInteger : Return GetType(Integer)
                Case DataTypeEnum.adVarWChar, DataTypeEnum.adLongVarWChar : Return GetType(String)
            End Select
            Return GetType(Object)
        End Function
    End Class

    ' The program creates one beside each adapter and never asks it for commands.
    Public Class OleDbCommandBuilder
        Public Sub New()
        End Sub

        ''' <summary>
        ''' The adapter is ignored, so no insert, update or delete commands are ever generated for
        ''' it.
        ''' </summary>
        Public Sub New(adapter As OleDbDataAdapter)
        End Sub
    End Class
End Namespace
