' Stand-in for ADODB.Fields and ADODB.Field (Microsoft ActiveX Data Objects): the columns of the
' current row of a Recordset, by name or by position. A Field also converts to its value, as the
' program uses rs!X where a String is wanted.
Namespace ADODB
    Public Class Fields
        Implements IEnumerable

        Private ReadOnly _rs As Recordset
        Private ReadOnly _items As New List(Of Field)

        Friend Sub New(rs As Recordset)
            _rs = rs
            For i As Integer = 0 To rs.ColumnList.Count - 1
                _items.Add(New Field(rs, i))
            Next
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Field
            Get
                If TypeOf Index Is String Then
                    For Each f As Field In _items
                        If String.Equals(f.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return f
                    Next
                ElseIf Index IsNot Nothing AndAlso IsNumeric(Index) Then
                    Dim i As Integer = CInt(Index)
                    If i >= 0 AndAlso i < _items.Count Then Return _items(i)
                End If
                Throw Fail("Item cannot be found in the collection corresponding to the requested name or ordinal.", adErrItemNotFound)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

    Public Class Field
        Private ReadOnly _rs As Recordset
        Private ReadOnly _index As Integer

        Friend Sub New(rs As Recordset, index As Integer)
            _rs = rs
            _index = index
        End Sub

        Public Property Value As Object
            Get
                Return _rs.GetValue(_index)
            End Get
            Set(v As Object)
                _rs.SetValue(_index, v)
            End Set
        End Property

        Public ReadOnly Property Name As String
            Get
                Return _rs.ColumnList(_index).Name
            End Get
        End Property

        Public ReadOnly Property Type As DataTypeEnum
            Get
                Return _rs.ColumnList(_index).Kind
            End Get
        End Property

        Public ReadOnly Property DefinedSize As Integer
            Get
                Return _rs.ColumnList(_index).Size
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return Convert.ToString(Value)
        End Function

        ''' <summary>
        ''' A Null field gives Nothing here, whereas reading a Null ADO value into a String fails
        ''' with an invalid cast.
        ''' </summary>
        Public Shared Widening Operator CType(f As Field) As String
            Return If(TypeOf f.Value Is DBNull, Nothing, CStr(f.Value))
        End Operator
    End Class
End Namespace
