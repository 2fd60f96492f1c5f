' Stand-in for ADODB.Command, ADODB.Parameters and ADODB.Parameter (Microsoft ActiveX Data Objects):
' a SQL text with positional ? parameters, opened through Recordset.Open or run by Execute.
Namespace ADODB
    Public Class Command
        Public Property ActiveConnection As Connection
        Public Property CommandText As String = ""
        Public Property CommandType As CommandTypeEnum = CommandTypeEnum.adCmdText
        Public ReadOnly Property Parameters As New Parameters

        Public Function CreateParameter(Optional Name As String = "", Optional Type As DataTypeEnum = DataTypeEnum.adVarWChar, Optional Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput, Optional Size As Integer = 0, Optional Value As Object = Nothing) As Parameter
            Return New Parameter With {.Name = Name, .Type = Type, .Direction = Direction, .Size = Size, .Value = Value}
        End Function

        ' Runs a statement that returns no rows, with the ? parameters bound in order.
        Public Function Execute() As Recordset
            ' Each parameter is bound by position from its Value alone, with Name, Type and Size
            ' ignored, unlike ADO, which sends each value as its declared type. This Execute also
            ' returns an empty Recordset even for a SELECT, where ADO returns the rows.
            Using c As New SqliteCommand(Translate(CommandText), ActiveConnection.Sqlite)
                For Each p As Parameter In Parameters
                    c.Parameters.Add(New SqliteParameter With {.Value = Recordset.ToDb(p.Value)})
                Next
                c.ExecuteNonQuery()
            End Using
            Return New Recordset
        End Function
    End Class

    Public Class Parameters
        Implements IEnumerable

        Private ReadOnly _items As New List(Of Parameter)

        Public Sub Append(Item As Object)
            _items.Add(DirectCast(Item, Parameter))
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

    Public Class Parameter
        Public Property Name As String
        Public Property Type As DataTypeEnum
        Public Property Direction As ParameterDirectionEnum
        Public Property Size As Integer
        Public Property Value As Object
    End Class
End Namespace
