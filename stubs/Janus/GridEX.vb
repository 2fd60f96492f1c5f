' Stand-in for the Janus GridEX grid, on the Windows Forms DataGridView. Bound: it shows the table
' given as DataSource. Unbound: it shows the rows added with AddItem, a tick box first (the rows
' that GetCheckedRows returns), then the cells in the order their columns were first named; child
' rows are shown under their parent after ExpandRecords. Columns are made when a cell name is first
' used. Style settings are stored only.
Namespace Janus.Windows.GridEX

    Public Enum BorderStyle
        None
    End Enum

    Public Enum BoundMode
        Bound
    End Enum

    Public Enum ExpandBoxStyle
        Glyphs
    End Enum

    Public Enum FilterMode
        Automatic
    End Enum

    Public Enum FilterRowButtonStyle
        ConditionOperatorDropDown
    End Enum

    Public Enum FilterRowUpdateMode
        WhenValueChanges
    End Enum

    Public Enum InheritableBoolean
        [False]
    End Enum

    Public Enum RowType
        Record
    End Enum

    Public Enum SelectionMode
        MultipleSelection
    End Enum

    Public Enum VisualStyle
        Office2007
    End Enum

    ''' <summary>The designer's saved layout; stored only.</summary>
    Public Class GridEXLayout
        Public Property LayoutString As String
    End Class

    Public Class GridEX
        Inherits DataGridView

        Private ReadOnly Roots As New List(Of GridEXRow)
        Private Expanded As Boolean

        Public Sub New()
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            MyBase.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            RootTable = New GridEXTable(Me)
        End Sub

        Public Property AllowCardSizing As Boolean
        Public Property AllowEdit As InheritableBoolean
        Public Shadows Property BorderStyle As BorderStyle
        Public Property BoundMode As BoundMode
        Public Property BuiltInTextsData As String
        Public Property ColumnAutoResize As Boolean
        ''' <summary>Stored only: the DataSource is the table shown.</summary>
        Public Shadows Property DataMember As String
        Public Property DesignTimeLayout As GridEXLayout
        Public Property FilterMode As FilterMode
        Public Property FilterRowButtonStyle As FilterRowButtonStyle
        Public Property FilterRowUpdateMode As FilterRowUpdateMode
        Public Property GroupByBoxVisible As Boolean
        Public Property Hierarchical As Boolean
        Public Property HierarchicalExpandBoxStyle As ExpandBoxStyle
        Public Property RecordNavigator As Boolean
        Public Shadows Property SelectionMode As SelectionMode
        Public Property VisualStyle As VisualStyle

        Public ReadOnly Property RootTable As GridEXTable

        ''' <summary>Position of the current row (-1 when none); setting it makes that row current.</summary>
        Public Property Row As Integer
            Get
                Return CurrentCellAddress.Y
            End Get
            Set(value As Integer)
                CurrentCell = Rows(value).Cells(0)
            End Set
        End Property

        ''' <summary>Adds a top-level row of the root table.</summary>
        Public Function AddItem() As GridEXRow
            Return AddItem(Nothing, RootTable)
        End Function

        ''' <summary>Adds a row of the given table under parentRow.</summary>
        Public Function AddItem(parentRow As GridEXRow, table As GridEXTable) As GridEXRow
            Dim r As New GridEXRow(table, parentRow)
            If parentRow Is Nothing Then
                Roots.Add(r)
                ShowRow(r, -1)
            Else
                Dim after As GridEXRow = LastShown(parentRow)
                parentRow.Children.Add(r)
                If Expanded AndAlso after.ViewRow IsNot Nothing AndAlso after.ViewRow.DataGridView Is Me Then ShowRow(r, after.ViewRow.Index + 1)
            End If
            Return r
        End Function

        ''' <summary>Removes every row (and the bound table).</summary>
        Public Sub ClearItems()
            Roots.Clear()
            If DataSource IsNot Nothing Then DataSource = Nothing
            Rows.Clear()
        End Sub

        Public Sub ExpandRecords()
            Expanded = True
            Rebuild()
        End Sub

        Public Sub CollapseRecords()
            Expanded = False
            Rebuild()
        End Sub

        ''' <summary>The current row; Nothing when there is none or the grid is bound.</summary>
        Public Function GetRow() As GridEXRow
            If CurrentRow Is Nothing Then Return Nothing
            Return TryCast(CurrentRow.Tag, GridEXRow)
        End Function

        ''' <summary>The rows whose tick box is ticked, parents before their children.</summary>
        Public Function GetCheckedRows() As GridEXRow()
            Dim found As New List(Of GridEXRow)
            For Each r In Roots
                r.CollectChecked(found)
            Next
            Return found.ToArray()
        End Function

        ''' <summary>A dialog listing the columns, where ticking shows a column and unticking hides it.</summary>
        Public Sub ShowFieldChooser(owner As Form)
            Dim cols = Columns.Cast(Of DataGridViewColumn)().Where(Function(c) TypeOf c Is DataGridViewTextBoxColumn AndAlso c.HeaderText <> "").ToList()
            Using f As New Form With {.Text = "Campi", .Size = New Size(240, 320), .StartPosition = FormStartPosition.CenterParent, .ShowInTaskbar = False}
                Dim list As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
                For Each c In cols
                    list.Items.Add(c.HeaderText, c.Visible)
                Next
                AddHandler list.ItemCheck, Sub(s, e) cols(e.Index).Visible = (e.NewValue = CheckState.Checked)
                f.Controls.Add(list)
                f.ShowDialog(owner)
            End Using
        End Sub

        Protected Overrides Sub OnCurrentCellDirtyStateChanged(e As EventArgs)
            MyBase.OnCurrentCellDirtyStateChanged(e)
            If IsCurrentCellDirty AndAlso TypeOf CurrentCell Is DataGridViewCheckBoxCell Then CommitEdit(DataGridViewDataErrorContexts.Commit)
        End Sub

        Protected Overrides Sub OnCellValueChanged(e As DataGridViewCellEventArgs)
            MyBase.OnCellValueChanged(e)
            If e.ColumnIndex = 0 AndAlso e.RowIndex >= 0 AndAlso TypeOf Rows(e.RowIndex).Tag Is GridEXRow Then
                CType(Rows(e.RowIndex).Tag, GridEXRow).Checked = CBool(If(Rows(e.RowIndex).Cells(0).Value, False))
            End If
        End Sub

        ''' <summary>A root-table column got its name: it becomes the header of that grid column.</summary>
        Friend Sub ColumnNamed(table As GridEXTable, index As Integer, name As String)
            If table IsNot RootTable Then Return
            EnsureColumns(index + 1)
            Columns(index + 1).HeaderText = name
        End Sub

        Friend Sub ShowCell(r As GridEXRow, index As Integer)
            If r.ViewRow Is Nothing OrElse r.ViewRow.DataGridView IsNot Me Then Return
            EnsureColumns(index + 1)
            r.ViewRow.Cells(index + 1).Value = r.Values(index)
        End Sub

        ' Column 0 is the tick box; table column k is shown in grid column k + 1.
        Private Sub EnsureColumns(count As Integer)
            If ColumnCount = 0 Then Columns.Add(New DataGridViewCheckBoxColumn With {.Width = 24, .HeaderText = ""})
            Do While ColumnCount < count + 1
                Columns.Add(New DataGridViewTextBoxColumn With {.ReadOnly = True, .SortMode = DataGridViewColumnSortMode.NotSortable})
            Loop
        End Sub

        Private Sub Rebuild()
            Rows.Clear()
            For Each r In Roots
                ShowRow(r, -1)
            Next
        End Sub

        ' Shows r at the given grid position (-1: at the end, followed by its children when expanded).
        Private Sub ShowRow(r As GridEXRow, index As Integer)
            EnsureColumns(r.Values.Count)
            Dim append As Boolean = index < 0
            If append Then
                index = Rows.Add()
            Else
                Rows.Insert(index, 1)
            End If
            Dim v As DataGridViewRow = Rows(index)
            v.Tag = r
            r.ViewRow = v
            v.DefaultCellStyle.Padding = New Padding(16 * r.Depth, 0, 0, 0)
            v.Cells(0).Value = r.Checked
            For k = 0 To r.Values.Count - 1
                v.Cells(k + 1).Value = r.Values(k)
            Next
            If Expanded AndAlso append Then
                For Each c In r.Children
                    ShowRow(c, -1)
                Next
            End If
        End Sub

        Private Shared Function LastShown(r As GridEXRow) As GridEXRow
            If r.Children.Count = 0 Then Return r
            Return LastShown(r.Children(r.Children.Count - 1))
        End Function
    End Class

    ''' <summary>A level of the grid's hierarchy: its columns and its child tables, both made when first asked for.</summary>
    Public Class GridEXTable
        Friend ReadOnly Grid As GridEX
        Friend ReadOnly Key As String
        Friend ReadOnly Columns As New List(Of String)
        Private ReadOnly Children As New List(Of GridEXTable)

        Friend Sub New(grid As GridEX, Optional key As String = "")
            Me.Grid = grid
            Me.Key = key
        End Sub

        Public ReadOnly Property ChildTables(key As String) As GridEXTable
            Get
                Dim t = Children.Find(Function(c) String.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase))
                If t Is Nothing Then
                    t = New GridEXTable(Grid, key)
                    Children.Add(t)
                End If
                Return t
            End Get
        End Property

        Public ReadOnly Property ChildTables(index As Integer) As GridEXTable
            Get
                Do While Children.Count <= index
                    Children.Add(New GridEXTable(Grid))
                Loop
                Return Children(index)
            End Get
        End Property

        ' Column names are matched without regard to case.
        Friend Function ColumnIndex(name As String) As Integer
            Dim i = Columns.FindIndex(Function(c) String.Equals(c, name, StringComparison.OrdinalIgnoreCase))
            If i < 0 Then
                Columns.Add(name)
                i = Columns.Count - 1
                Grid.ColumnNamed(Me, i, name)
            End If
            Return i
        End Function

        Friend Sub EnsureColumn(index As Integer)
            Do While Columns.Count <= index
                Columns.Add("")
            Loop
        End Sub
    End Class

    Public Class GridEXRow
        Friend ReadOnly Table As GridEXTable
        Private ReadOnly _parent As GridEXRow
        Friend ReadOnly Children As New List(Of GridEXRow)
        Friend ReadOnly Values As New List(Of Object)
        Friend Checked As Boolean
        Friend ViewRow As DataGridViewRow

        Friend Sub New(table As GridEXTable, parent As GridEXRow)
            Me.Table = table
            _parent = parent
        End Sub

        ''' <summary>The row this one was added under; Nothing for a top-level row.</summary>
        Public ReadOnly Property Parent As GridEXRow
            Get
                Return _parent
            End Get
        End Property

        Public ReadOnly Property RowType As RowType
            Get
                Return Global.Janus.Windows.GridEX.RowType.Record
            End Get
        End Property

        Public ReadOnly Property Cells As GridEXCellCollection
            Get
                Return New GridEXCellCollection(Me)
            End Get
        End Property

        Public Function GetChildRows() As GridEXRow()
            Return Children.ToArray()
        End Function

        ''' <summary>Cell values are shown as soon as they are set, so BeginEdit and EndEdit have nothing to do.</summary>
        Public Sub BeginEdit()
        End Sub

        Public Sub EndEdit()
        End Sub

        Friend ReadOnly Property Depth As Integer
            Get
                Return If(_parent Is Nothing, 0, _parent.Depth + 1)
            End Get
        End Property

        Friend Sub SetValue(index As Integer, value As Object)
            Do While Values.Count <= index
                Values.Add(Nothing)
            Loop
            Values(index) = value
            Table.Grid.ShowCell(Me, index)
        End Sub

        Friend Sub CollectChecked(found As List(Of GridEXRow))
            If Checked Then found.Add(Me)
            For Each c In Children
                c.CollectChecked(found)
            Next
        End Sub
    End Class

    Public Class GridEXCellCollection
        Private ReadOnly Row As GridEXRow

        Friend Sub New(row As GridEXRow)
            Me.Row = row
        End Sub

        ''' <summary>Number of columns of the row's table.</summary>
        Public ReadOnly Property Count As Integer
            Get
                Return Row.Table.Columns.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As GridEXCell
            Get
                Return New GridEXCell(Row, Row.Table.ColumnIndex(name))
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As GridEXCell
            Get
                Row.Table.EnsureColumn(index)
                Return New GridEXCell(Row, index)
            End Get
        End Property
    End Class

    Public Class GridEXCell
        Private ReadOnly Row As GridEXRow
        Private ReadOnly Index As Integer

        Friend Sub New(row As GridEXRow, index As Integer)
            Me.Row = row
            Me.Index = index
        End Sub

        ''' <summary>The cell's value; Nothing until set.</summary>
        Public Property Value As Object
            Get
                Return If(Index < Row.Values.Count, Row.Values(Index), Nothing)
            End Get
            Set(value As Object)
                Row.SetValue(Index, value)
            End Set
        End Property
    End Class

End Namespace
