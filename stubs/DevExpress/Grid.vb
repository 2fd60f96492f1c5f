' Stand-in for the DevExpress data grid (DevExpress.XtraGrid and its Columns, Controls, Views.Base, Views.Grid and
' Views.Grid.ViewInfo namespaces): a GridControl hosting a DataGridView bound to the DataSource/DataMember, and a
' GridView that reads and writes the bound rows (row handle = position in the bound list) and raises its events from
' the DataGridView's events.

Namespace DevExpress.XtraGrid

    Public Class NavigatorButton
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
    End Class

    Public Class NavigatorButtons
        Public ReadOnly Property Append As New NavigatorButton
        Public ReadOnly Property CancelEdit As New NavigatorButton
        Public ReadOnly Property Edit As New NavigatorButton
        Public ReadOnly Property EndEdit As New NavigatorButton
        Public ReadOnly Property First As New NavigatorButton
        Public ReadOnly Property Last As New NavigatorButton
        Public ReadOnly Property [Next] As New NavigatorButton
        Public ReadOnly Property NextPage As New NavigatorButton
        Public ReadOnly Property Prev As New NavigatorButton
        Public ReadOnly Property PrevPage As New NavigatorButton
        Public ReadOnly Property Remove As New NavigatorButton
    End Class

    Public Class ControlNavigator
        Public ReadOnly Property Buttons As New NavigatorButtons
    End Class

    Public Class GridLevelNode
        Public Property LevelTemplate As DevExpress.XtraGrid.Views.Base.BaseView
        Public Property RelationName As String
        Public ReadOnly Property Nodes As New GridLevelNodeCollection
    End Class

    Public Class GridLevelNodeCollection
        Inherits List(Of GridLevelNode)
    End Class

    Public Class GridLevelTree
        Public ReadOnly Property Nodes As New GridLevelNodeCollection
    End Class

    Public Class ViewRepositoryCollection
        Inherits List(Of DevExpress.XtraGrid.Views.Base.BaseView)
    End Class

    ''' <summary>
    ''' The grid: a DataGridView (InnerGrid) filling the control, bound to DataSource/DataMember; MainView decides the
    ''' columns and raises the view events. Click, DoubleClick, MouseDown and MouseUp of the DataGridView are raised
    ''' as this control's (MouseUp not for a click on a cell's link or button, which its editor takes).
    ''' </summary>
    Public Class GridControl
        Inherits Control
        Implements ISupportInitialize

        Public Const InvalidRowHandle As Integer = Integer.MinValue
        Public Const NewItemRowHandle As Integer = Integer.MinValue + 1

        Public ReadOnly Property InnerGrid As DataGridView = New GrigliaInterna

        ''' <summary>The DataGridView of the grid: Enter ends the cell's edit and stays on its row, as in the grid it stands for (Mono's moves down, onto the new row too).</summary>
        Private Class GrigliaInterna
            Inherits DataGridView

            Protected Overrides Function ProcessDataGridViewKey(e As KeyEventArgs) As Boolean
                If e.KeyData <> Keys.Enter Then Return MyBase.ProcessDataGridViewKey(e)
                EndEdit()
                Return True
            End Function

            ''' <summary>
            ''' Mono adds to the list from within the move onto its new row, moves onto the new row again and adds a second
            ''' item: the row is added once, by the view, after the move, in the column entered.
            ''' </summary>
            Protected Overrides Sub OnUserAddedRow(e As DataGridViewRowEventArgs)
                Dim col = CurrentCell.ColumnIndex
                BeginInvoke(Sub()
                                Dim view = Vista()
                                If view Is Nothing Then Return
                                CurrentCell = Nothing
                                view.AddNewRow()
                                _aggiunta = view.GetFocusedDataRow()
                                If CurrentRow IsNot Nothing Then CurrentCell = CurrentRow.Cells(col)
                            End Sub)
            End Sub

            ''' <summary>The row added from the new row, until the current cell leaves it.</summary>
            Private _aggiunta As DataRow

            ''' <summary>A row added from the new row and left with nothing typed is cancelled.</summary>
            Protected Overrides Sub OnCurrentCellChanged(e As EventArgs)
                MyBase.OnCurrentCellChanged(e)
                Dim a = _aggiunta
                If a Is Nothing OrElse CurrentRow Is Nothing OrElse TryCast(CurrentRow.DataBoundItem, DataRowView)?.Row Is a Then Return
                _aggiunta = Nothing
                If a.RowState = DataRowState.Detached OrElse a.ItemArray.Any(Function(v) v & "" <> "") Then Return
                BeginInvoke(Sub()
                                Dim view = Vista()
                                For h = 0 To view.RowCount - 1
                                    If view.GetDataRow(h) Is a Then view.DeleteRow(h) : Exit For
                                Next
                            End Sub)
            End Sub

            Private Function Vista() As DevExpress.XtraGrid.Views.Grid.GridView
                Return TryCast(TryCast(Parent, GridControl)?.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
            End Function
        End Class
        Private _dataSource As Object
        Private _dataMember As String = ""
        Private _mainView As DevExpress.XtraGrid.Views.Base.BaseView
        Private _initCount As Integer
        Private _findControl As DevExpress.XtraGrid.Controls.FindControl

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            With InnerGrid
                .Dock = DockStyle.Fill
                .AutoGenerateColumns = False
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeRows = False
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .MultiSelect = False
                .RowHeadersWidth = 24
                .BackgroundColor = SystemColors.Window
            End With
            Controls.Add(InnerGrid)
            Size = New Size(400, 200)
            AddHandler InnerGrid.Click, Sub(s, e) OnClick(e)
            AddHandler InnerGrid.DoubleClick, Sub(s, e) OnDoubleClick(e)
            AddHandler InnerGrid.MouseDown, Sub(s, e) OnMouseDown(e)
            AddHandler InnerGrid.MouseUp, Sub(s, e) If Not EditorClick Then OnMouseUp(e)
            AddHandler InnerGrid.KeyDown, Sub(s, e) OnKeyDown(e)
            AddHandler InnerGrid.KeyPress, Sub(s, e) OnKeyPress(e)
            AddHandler InnerGrid.DataError, Sub(s, e) e.ThrowException = False
        End Sub

        Public Event EditorKeyPress As KeyPressEventHandler

        ''' <summary>True from a click on a cell's editor (link, button) until the editor's event: the grid's MouseUp is the editor's.</summary>
        Friend EditorClick As Boolean

        Friend Sub RaiseEditorKeyPress(sender As Object, e As KeyPressEventArgs)
            RaiseEvent EditorKeyPress(sender, e)
        End Sub

        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                Rebind()
            End Set
        End Property

        Public Property DataMember As String
            Get
                Return _dataMember
            End Get
            Set(value As String)
                _dataMember = If(value, "")
                Rebind()
            End Set
        End Property

        Private _list As IList

        ''' <summary>The bound list (a DataView for table data), or Nothing; the DataGridView shows this same list.</summary>
        Public ReadOnly Property DataList As IList
            Get
                Return _list
            End Get
        End Property

        Private Function ResolveList() As IList
            If _dataSource Is Nothing Then Return Nothing
            If TypeOf _dataSource Is DataSet AndAlso _dataMember = "" Then Return Nothing
            Try
                Return TryCast(ListBindingHelper.GetList(_dataSource, _dataMember), IList)
            Catch
                Return Nothing
            End Try
        End Function

        Public Property MainView As DevExpress.XtraGrid.Views.Base.BaseView
            Get
                Return _mainView
            End Get
            Set(value As DevExpress.XtraGrid.Views.Base.BaseView)
                If _mainView IsNot Nothing Then _mainView.Detach()
                _mainView = value
                If value IsNot Nothing Then
                    If Not ViewCollection.Contains(value) Then ViewCollection.Add(value)
                    value.Attach(Me)
                End If
                Rebind()
            End Set
        End Property

        Public ReadOnly Property DefaultView As DevExpress.XtraGrid.Views.Base.BaseView
            Get
                Return _mainView
            End Get
        End Property

        Public ReadOnly Property ViewCollection As New ViewRepositoryCollection
        Public ReadOnly Property LevelTree As New GridLevelTree
        Public ReadOnly Property EmbeddedNavigator As New ControlNavigator
        ''' <summary>
        ''' LookAndFeel, MenuManager and ToolTipController are only stored in this stub; no code
        ''' here reads them, while DevExpress uses them for the grid's skin, context menus and
        ''' tooltips.
        ''' </summary>
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Public ReadOnly Property RepositoryItems As New DevExpress.XtraEditors.Repository.RepositoryItemCollection
        Public Property MenuManager As Object
        Public Property ToolTipController As DevExpress.Utils.ToolTipController
        ''' <summary>
        ''' UseEmbeddedNavigator and the EmbeddedNavigator buttons are only stored here: no
        ''' navigator bar is ever shown, unlike DevExpress, which draws one under the grid when this
        ''' is True.
        ''' </summary>
        Public Property UseEmbeddedNavigator As Boolean

        ''' <summary>Binds the DataGridView to the source again and lets the view rebuild its columns.</summary>
        Friend Sub Rebind()
            If _initCount > 0 Then Return
            _list = ResolveList()
            Try
                InnerGrid.DataSource = Nothing
                InnerGrid.DataMember = ""
                _mainView?.OnDataSourceChanging()
                If _list IsNot Nothing Then InnerGrid.DataSource = _list
            Catch
            End Try
            _mainView?.OnDataSourceChanged()
        End Sub

        Public Sub RefreshDataSource()
            If TypeOf _list Is IBindingList Then
                TryCast(_mainView, DevExpress.XtraGrid.Views.Grid.GridView)?.ResyncRows()
                InnerGrid.Refresh()
            Else
                Rebind()
            End If
        End Sub

        Private _detailPanel As Panel
        Private _detailCaption As Label

        ''' <summary>The grid showing the child rows of the expanded row (Nothing before a row is expanded).</summary>
        Public Property DetailGrid As GridControl

        ''' <summary>
        ''' Details show here in one panel docked at the bottom of the grid, for one expanded row at
        ''' a time, unlike DevExpress, which opens each detail view inline beneath its master row.
        ''' </summary>
        Friend Sub ShowDetail(view As DevExpress.XtraGrid.Views.Base.BaseView, children As Object, caption As String)
            If _detailPanel Is Nothing Then
                _detailPanel = New Panel With {.Dock = DockStyle.Bottom, .Height = Math.Max(80, Height * 2 \ 5)}
                _detailCaption = New Label With {.Dock = DockStyle.Top, .Height = 18}
                DetailGrid = New GridControl With {.Dock = DockStyle.Fill}
                _detailPanel.Controls.Add(DetailGrid)
                _detailPanel.Controls.Add(_detailCaption)
                Controls.Add(_detailPanel)
            End If
            _detailCaption.Text = caption
            If DetailGrid.MainView IsNot view Then DetailGrid.MainView = view
            DetailGrid.DataSource = children
            _detailPanel.Visible = True
        End Sub

        Friend Sub HideDetail()
            If _detailPanel IsNot Nothing Then _detailPanel.Visible = False
        End Sub

        Friend Sub ShowFindPanel(show As Boolean)
            If show AndAlso _findControl Is Nothing Then
                _findControl = New DevExpress.XtraGrid.Controls.FindControl(Me)
                Controls.Add(_findControl)
                _findControl.BringToFront()
                InnerGrid.BringToFront()
            ElseIf Not show AndAlso _findControl IsNot Nothing Then
                Controls.Remove(_findControl)
                _findControl = Nothing
            End If
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initCount += 1
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initCount = Math.Max(0, _initCount - 1)
            If _initCount = 0 Then Rebind()
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Controls
    ''' <summary>The find panel: a text box over the grid; typing filters a DataView source on the visible columns.</summary>
    Public Class FindControl
        Inherits Control
        Private ReadOnly _grid As GridControl
        Private ReadOnly _box As New TextBox With {.Dock = DockStyle.Fill}
        Public Sub New(grid As GridControl)
            _grid = grid
            Dock = DockStyle.Top
            Height = 24
            Controls.Add(_box)
            AddHandler _box.TextChanged, Sub() ApplyFilter(_box.Text)
        End Sub
        Public Property FindText As String
            Get
                Return _box.Text
            End Get
            Set(value As String)
                _box.Text = value
            End Set
        End Property
        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            _box.Focus()
        End Sub
        ''' <summary>
        ''' The find panel here filters only a DataView source, by setting that DataView's
        ''' RowFilter, so it replaces any RowFilter already on the shared DataView and list sources
        ''' are never filtered; DevExpress filters the view's rows without changing the data source.
        ''' </summary>
        Private Sub ApplyFilter(text As String)
            Dim dv = TryCast(_grid.DataList, DataView)
            Dim view = TryCast(_grid.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
            If dv Is Nothing OrElse view Is Nothing Then Return
            If String.IsNullOrEmpty(text) Then dv.RowFilter = "" : Return
            Dim t = text.Replace("'", "''").Replace("[", "[[]").Replace("%", "[%]").Replace("*", "[*]")
            Dim parts As New List(Of String)
            For Each c In view.Columns
                If c.Visible AndAlso dv.Table.Columns.Contains(c.FieldName) Then
                    parts.Add("Convert([" & c.FieldName & "], 'System.String') LIKE '%" & t & "%'")
                End If
            Next
            Try
                dv.RowFilter = String.Join(" OR ", parts)
            Catch
            End Try
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Columns

    Public Class OptionsColumn
        Public Property AllowEdit As Boolean = True
        Public Property AllowFocus As Boolean = True
        Public Property AllowMove As Boolean = True
        Public Property AllowSize As Boolean = True
        Public Property AllowSort As DevExpress.Utils.DefaultBoolean = DevExpress.Utils.DefaultBoolean.Default
        Public Property [ReadOnly] As Boolean
        Public Property ShowInCustomizationForm As Boolean = True
    End Class

    ''' <summary>A column of a view: FieldName is the bound field; Visible/VisibleIndex, Caption and Width shape it.</summary>
    Public Class GridColumn
        Inherits Component

        Private _view As DevExpress.XtraGrid.Views.Grid.GridView
        Friend DgvColumn As DataGridViewColumn
        Friend AutoCreated As Boolean
        Private _visible As Boolean
        Private _visibleIndex As Integer = -1
        Private _caption As String
        Private _width As Integer = 75
        Private _fieldName As String = ""

        Public Property Name As String
        Public Property Tag As Object
        Public Property CustomizationCaption As String
        ''' <summary>
        ''' UnboundDataType is only stored here: an unbound column gets no values, since
        ''' GetRowCellValue gives Nothing for a field the row lacks, while DevExpress fills such a
        ''' column through its CustomUnboundColumnData event.
        ''' </summary>
        Public Property UnboundDataType As Type
        Public Property ColumnEdit As DevExpress.XtraEditors.Repository.RepositoryItem
        Public ReadOnly Property AppearanceCell As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property AppearanceHeader As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property DisplayFormat As New DevExpress.Utils.FormatInfo
        Public ReadOnly Property OptionsColumn As New OptionsColumn

        Public Property FieldName As String
            Get
                Return _fieldName
            End Get
            Set(value As String)
                _fieldName = If(value, "")
                Changed()
            End Set
        End Property

        Public Property Caption As String
            Get
                Return If(String.IsNullOrEmpty(_caption), _fieldName, _caption)
            End Get
            Set(value As String)
                _caption = value
                Changed()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                If Not value Then _visibleIndex = -1
                Changed()
            End Set
        End Property

        Public Property VisibleIndex As Integer
            Get
                Return _visibleIndex
            End Get
            Set(value As Integer)
                _visibleIndex = value
                _visible = value >= 0
                Changed()
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(value As Integer)
                _width = value
                Changed()
            End Set
        End Property

        ''' <summary>Index in the view's Columns.</summary>
        Public ReadOnly Property AbsoluteIndex As Integer
            Get
                Return If(_view Is Nothing, -1, _view.Columns.IndexOf(Me))
            End Get
        End Property

        ''' <summary>The view the column belongs to.</summary>
        Public ReadOnly Property View As DevExpress.XtraGrid.Views.Base.BaseView
            Get
                Return _view
            End Get
        End Property

        Friend Sub SetView(view As DevExpress.XtraGrid.Views.Grid.GridView)
            _view = view
        End Sub

        Private Sub Changed()
            _view?.SyncColumns()
        End Sub

        Public Overrides Function ToString() As String
            Return Caption
        End Function
    End Class

    Public Class GridColumnSortInfo
        Public Sub New(column As GridColumn, sortOrder As DevExpress.Data.ColumnSortOrder)
            Me.Column = column
            Me.SortOrder = sortOrder
        End Sub
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property SortOrder As DevExpress.Data.ColumnSortOrder
    End Class

    Public Class GridColumnSortInfoCollection
        Inherits List(Of GridColumnSortInfo)
    End Class

    ''' <summary>The view's columns; Item(name) finds a column by FieldName (or Name).</summary>
    Public Class GridColumnCollection
        Inherits System.Collections.ObjectModel.Collection(Of GridColumn)
        Private ReadOnly _view As DevExpress.XtraGrid.Views.Grid.GridView
        Friend Sub New(view As DevExpress.XtraGrid.Views.Grid.GridView)
            _view = view
        End Sub

        Default Public Overloads ReadOnly Property Item(fieldName As String) As GridColumn
            Get
                Return ColumnByFieldName(fieldName)
            End Get
        End Property

        Public Function ColumnByFieldName(fieldName As String) As GridColumn
            For Each c In Me
                If String.Equals(c.FieldName, fieldName, StringComparison.OrdinalIgnoreCase) Then Return c
            Next
            For Each c In Me
                If String.Equals(c.Name, fieldName, StringComparison.OrdinalIgnoreCase) Then Return c
            Next
            Return Nothing
        End Function

        Public Sub AddRange(columns As GridColumn())
            For Each c In columns
                Add(c)
            Next
        End Sub

        Public Function AddField(fieldName As String) As GridColumn
            Dim c As New GridColumn With {.FieldName = fieldName, .Name = "col" & fieldName}
            Add(c)
            Return c
        End Function

        Public Overloads Function Add(column As GridColumn) As GridColumn
            MyBase.Add(column)
            Return column
        End Function

        Protected Overrides Sub InsertItem(index As Integer, item As GridColumn)
            item.SetView(_view)
            MyBase.InsertItem(index, item)
            _view.SyncColumns()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index).SetView(Nothing)
            MyBase.RemoveItem(index)
            _view.SyncColumns()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each c In Me
                c.SetView(Nothing)
            Next
            MyBase.ClearItems()
            _view.SyncColumns()
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Base

    ''' <summary>Base of the views: the grid it belongs to.</summary>
    Public Class BaseView
        Inherits Component
        Implements ISupportInitialize

        Protected Grid As DevExpress.XtraGrid.GridControl
        Private _gridControl As DevExpress.XtraGrid.GridControl
        Protected InitCount As Integer

        Public Property Name As String
        Public Property Tag As Object

        ''' <summary>The GridControl this view is shown in.</summary>
        Public Property GridControl As DevExpress.XtraGrid.GridControl
            Get
                Return If(Grid, _gridControl)
            End Get
            Set(value As DevExpress.XtraGrid.GridControl)
                _gridControl = value
            End Set
        End Property

        Friend Overridable Sub Attach(grid As DevExpress.XtraGrid.GridControl)
            Me.Grid = grid
        End Sub

        Friend Overridable Sub Detach()
            Grid = Nothing
        End Sub

        ''' <summary>Before the DataGridView is bound to the new list.</summary>
        Friend Overridable Sub OnDataSourceChanging()
        End Sub

        ''' <summary>After the DataGridView is bound to the new list.</summary>
        Friend Overridable Sub OnDataSourceChanged()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            InitCount += 1
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            InitCount = Math.Max(0, InitCount - 1)
            If InitCount = 0 Then OnEndInit()
        End Sub

        Protected Overridable Sub OnEndInit()
        End Sub
    End Class

    Public Class ColumnView
        Inherits BaseView
    End Class

    Public Class CellValueChangedEventArgs
        Inherits EventArgs
        Public Sub New(rowHandle As Integer, column As DevExpress.XtraGrid.Columns.GridColumn, value As Object)
            Me.RowHandle = rowHandle
            Me.Column = column
            Me.Value = value
        End Sub
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As DevExpress.XtraGrid.Columns.GridColumn
        Public ReadOnly Property Value As Object
    End Class

    Public Delegate Sub CellValueChangedEventHandler(sender As Object, e As CellValueChangedEventArgs)

    Public Class FocusedRowChangedEventArgs
        Inherits EventArgs
        Public Sub New(prevFocusedRowHandle As Integer, focusedRowHandle As Integer)
            Me.PrevFocusedRowHandle = prevFocusedRowHandle
            Me.FocusedRowHandle = focusedRowHandle
        End Sub
        Public ReadOnly Property PrevFocusedRowHandle As Integer
        Public ReadOnly Property FocusedRowHandle As Integer
    End Class

    Public Delegate Sub FocusedRowChangedEventHandler(sender As Object, e As FocusedRowChangedEventArgs)

    Public Class PrintInitializeEventArgs
        Inherits EventArgs
        Public Sub New(printingSystem As DevExpress.XtraPrinting.PrintingSystem)
            Me.PrintingSystem = printingSystem
        End Sub
        Public ReadOnly Property PrintingSystem As DevExpress.XtraPrinting.PrintingSystem
    End Class

    Public Delegate Sub PrintInitializeEventHandler(sender As Object, e As PrintInitializeEventArgs)

End Namespace

Namespace DevExpress.XtraGrid.Views.Grid

    Public Enum DrawFocusRectStyle
        None
        CellFocus
        RowFocus
        RowFullFocus
    End Enum

    Public Enum GridMultiSelectMode
        RowSelect
        CellSelect
        CheckBoxRowSelect
    End Enum

    Public Enum NewItemRowPosition
        None
        Top
        Bottom
    End Enum

    ''' <summary>
    ''' ShowGroupPanel, ShowAutoFilterRow and ShowFooter are never read in this stub, so no group
    ''' panel, auto filter row or footer is drawn, though DevExpress shows the group panel by
    ''' default.
    ''' </summary>
    Public Class GridOptionsView
        Public Property ColumnAutoWidth As Boolean = True
        Public Property NewItemRowPosition As NewItemRowPosition
        Public Property ShowGroupPanel As Boolean = True
        Public Property ShowIndicator As Boolean = True
        Public Property ShowAutoFilterRow As Boolean
        Public Property ShowFooter As Boolean
    End Class

    ''' <summary>
    ''' EditorShowMode and ImmediateUpdateRowPosition change nothing here; the editor opens as the
    ''' DataGridView opens it, while DevExpress uses EditorShowMode to decide which click or key
    ''' opens a cell's editor.
    ''' </summary>
    Public Class GridOptionsBehavior
        Public Property Editable As Boolean = True
        Public Property [ReadOnly] As Boolean
        Public Property EditorShowMode As DevExpress.Utils.EditorShowMode
        Public Property ImmediateUpdateRowPosition As Boolean = True
    End Class

    ''' <summary>
    ''' Only AllowColumnMoving is read in this stub; AllowFilter, AllowGroup and AllowSort change
    ''' nothing, whereas in DevExpress AllowSort = False stops users from sorting any column.
    ''' </summary>
    Public Class GridOptionsCustomization
        Public Property AllowColumnMoving As Boolean = True
        Public Property AllowFilter As Boolean = True
        Public Property AllowGroup As Boolean = True
        Public Property AllowSort As Boolean = True
    End Class

    Public Class GridOptionsFilter
        Public Property AllowFilterEditor As Boolean = True
    End Class

    Public Class ColumnViewOptionsFind
        Public Property AllowFindInExpandedDetails As DevExpress.Utils.DefaultBoolean
        Public Property AlwaysVisible As Boolean
        Public Property FindNullPrompt As String
        Public Property SearchInPreview As Boolean
    End Class

    Public Class GridOptionsNavigation
        Public Property AutoFocusNewRow As Boolean
    End Class

    Public Class GridOptionsPrint
        Public Property PrintDetails As Boolean
    End Class

    ''' <summary>
    ''' MultiSelectMode and CheckBoxSelectorColumnWidth are ignored here: selection is always of
    ''' whole rows, and CheckBoxRowSelect shows no check box column as it does in DevExpress.
    ''' </summary>
    Public Class GridOptionsSelection
        Public Property CheckBoxSelectorColumnWidth As Integer
        Public Property MultiSelect As Boolean
        Public Property MultiSelectMode As GridMultiSelectMode
    End Class

    ''' <summary>
    ''' None of these view appearances is applied by this stub, nor a column's AppearanceHeader;
    ''' only RowStyle, RowCellStyle and a column's AppearanceCell reach the cells, while DevExpress
    ''' paints headers, rows and the focused row with them.
    ''' </summary>
    Public Class GridViewAppearances
        Public ReadOnly Property HeaderPanel As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property Row As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property EvenRow As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property OddRow As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property FocusedRow As New DevExpress.Utils.AppearanceObject
    End Class

    Public Class CustomMasterRowEventArgs
        Inherits EventArgs
        Public Sub New(rowHandle As Integer, relationIndex As Integer)
            Me.RowHandle = rowHandle
            Me.RelationIndex = relationIndex
        End Sub
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property RelationIndex As Integer
    End Class

    Public Delegate Sub CustomMasterRowEventHandler(sender As Object, e As CustomMasterRowEventArgs)

    Public Class MasterRowGetRelationNameEventArgs
        Inherits CustomMasterRowEventArgs
        Public Sub New(rowHandle As Integer, relationIndex As Integer, relationName As String)
            MyBase.New(rowHandle, relationIndex)
            Me.RelationName = relationName
        End Sub
        Public Property RelationName As String
    End Class

    Public Delegate Sub MasterRowGetRelationNameEventHandler(sender As Object, e As MasterRowGetRelationNameEventArgs)

    Public Class MasterRowGetChildListEventArgs
        Inherits CustomMasterRowEventArgs
        Public Sub New(rowHandle As Integer, relationIndex As Integer)
            MyBase.New(rowHandle, relationIndex)
        End Sub
        Public Property ChildList As IList
    End Class

    Public Delegate Sub MasterRowGetChildListEventHandler(sender As Object, e As MasterRowGetChildListEventArgs)

    Public Class DetailTabAppearances
        Public ReadOnly Property Header As New DevExpress.Utils.AppearanceObject
    End Class

    Public Class DetailTabStyleEventArgs
        Inherits EventArgs
        Public ReadOnly Property Appearance As New DetailTabAppearances
    End Class

    Public Class FilterPopupExcelPrepareTemplateEventArgs
        Inherits EventArgs
        Public Sub New(column As DevExpress.XtraGrid.Columns.GridColumn)
            Me.Column = column
        End Sub
        Public ReadOnly Property Column As DevExpress.XtraGrid.Columns.GridColumn
        Public Property Template As Object
    End Class

    Public Delegate Sub FilterPopupExcelPrepareTemplateEventHandler(sender As Object, e As FilterPopupExcelPrepareTemplateEventArgs)

    Public Class RowStyleEventArgs
        Inherits EventArgs
        Public Sub New(rowHandle As Integer)
            Me.RowHandle = rowHandle
        End Sub
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Appearance As New DevExpress.Utils.AppearanceObject
        Public Property HighPriority As Boolean
    End Class

    Public Delegate Sub RowStyleEventHandler(sender As Object, e As RowStyleEventArgs)

    Public Class RowCellStyleEventArgs
        Inherits EventArgs
        Public Sub New(rowHandle As Integer, column As DevExpress.XtraGrid.Columns.GridColumn, cellValue As Object)
            Me.RowHandle = rowHandle
            Me.Column = column
            Me.CellValue = cellValue
        End Sub
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As DevExpress.XtraGrid.Columns.GridColumn
        Public ReadOnly Property CellValue As Object
        Public ReadOnly Property Appearance As New DevExpress.Utils.AppearanceObject
    End Class

    Public Delegate Sub RowCellStyleEventHandler(sender As Object, e As RowCellStyleEventArgs)

    ''' <summary>The grid's in-place editor as the code sees it (ActiveEditor): SelectAll and MouseUp reach the cell's editing control.</summary>
    Friend Class InplaceEditor
        Inherits DevExpress.XtraEditors.TextEdit
        Private ReadOnly _target As Control
        Public Sub New(target As Control)
            _target = target
            AddHandler target.MouseUp, Sub(s, e) OnMouseUp(e)
        End Sub
        Public Overrides Sub SelectAll()
            Dim tb = TryCast(_target, TextBoxBase)
            If tb IsNot Nothing Then tb.SelectAll()
        End Sub
        Public Overrides Property Text As String
            Get
                Return _target.Text
            End Get
            Set(value As String)
                _target.Text = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The view of a GridControl: its Columns shape the DataGridView; rows are the items of the bound list
    ''' (row handle = index; GetRow gives a DataRowView for table data).
    ''' </summary>
    Public Class GridView
        Inherits DevExpress.XtraGrid.Views.Base.ColumnView

        Private _focused As Integer = 0
        Private ReadOnly _selected As New List(Of Integer)
        Private _syncing As Boolean
        Private ReadOnly _editors As New Dictionary(Of Control, InplaceEditor)
        Private _activeEditor As InplaceEditor

        Public Sub New()
            Columns = New DevExpress.XtraGrid.Columns.GridColumnCollection(Me)
        End Sub

        Public Sub New(grid As DevExpress.XtraGrid.GridControl)
            Me.New()
            GridControl = grid
        End Sub

        Public ReadOnly Property Columns As DevExpress.XtraGrid.Columns.GridColumnCollection
        Public ReadOnly Property SortInfo As New DevExpress.XtraGrid.Columns.GridColumnSortInfoCollection
        Public ReadOnly Property Appearance As New GridViewAppearances
        Public ReadOnly Property OptionsBehavior As New GridOptionsBehavior
        Public ReadOnly Property OptionsCustomization As New GridOptionsCustomization
        Public ReadOnly Property OptionsFilter As New GridOptionsFilter
        Public ReadOnly Property OptionsFind As New ColumnViewOptionsFind
        Public ReadOnly Property OptionsNavigation As New GridOptionsNavigation
        Public ReadOnly Property OptionsPrint As New GridOptionsPrint
        Public ReadOnly Property OptionsSelection As New GridOptionsSelection
        Public ReadOnly Property OptionsView As New GridOptionsView
        ''' <summary>
        ''' ActiveFilterEnabled, BorderStyle, FocusRectStyle, GroupPanelText and NewItemRowText are
        ''' only stored; nothing in this stub draws or applies them, unlike DevExpress, where they
        ''' change the view's look and the new item row's prompt.
        ''' </summary>
        Public Property ActiveFilterEnabled As Boolean = True
        Public Property BorderStyle As DevExpress.XtraEditors.Controls.BorderStyles
        Public Property FocusRectStyle As DrawFocusRectStyle
        Public Property GroupPanelText As String
        Public Property NewItemRowText As String
        ''' <summary>The PrintingSystem handed to the last PrintInitialize.</summary>
        Public Property LastPrintingSystem As DevExpress.XtraPrinting.PrintingSystem

        Public Event CellValueChanged As DevExpress.XtraGrid.Views.Base.CellValueChangedEventHandler
        Public Event CellValueChanging As DevExpress.XtraGrid.Views.Base.CellValueChangedEventHandler
        Public Event FocusedRowChanged As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventHandler
        Public Event PrintInitialize As DevExpress.XtraGrid.Views.Base.PrintInitializeEventHandler
        Public Event RowStyle As RowStyleEventHandler
        Public Event RowCellStyle As RowCellStyleEventHandler
        Public Event ShownEditor As EventHandler
        Public Event DoubleClick As EventHandler
        Public Event Click As EventHandler
        Public Event MouseDown As MouseEventHandler
        Public Event MouseUp As MouseEventHandler
        Public Event KeyDown As KeyEventHandler
        Public Event MasterRowExpanded As CustomMasterRowEventHandler
        Public Event MasterRowGetChildList As MasterRowGetChildListEventHandler
        Public Event MasterRowGetRelationDisplayCaption As MasterRowGetRelationNameEventHandler
        Public Event MasterRowGetRelationName As MasterRowGetRelationNameEventHandler
        Public Event FilterPopupExcelPrepareTemplate As FilterPopupExcelPrepareTemplateEventHandler

        '--- binding ---------------------------------------------------------------------------------

        Private ReadOnly Property Dgv As DataGridView
            Get
                Return Grid?.InnerGrid
            End Get
        End Property

        Friend Overrides Sub Attach(grid As DevExpress.XtraGrid.GridControl)
            MyBase.Attach(grid)
            Dim d = grid.InnerGrid
            AddHandler d.CellValueChanged, AddressOf Dgv_CellValueChanged
            AddHandler d.CurrentCellDirtyStateChanged, AddressOf Dgv_CurrentCellDirtyStateChanged
            AddHandler d.CurrentCellChanged, AddressOf Dgv_CurrentCellChanged
            AddHandler d.CellFormatting, AddressOf Dgv_CellFormatting
            AddHandler d.EditingControlShowing, AddressOf Dgv_EditingControlShowing
            AddHandler d.CellMouseClick, AddressOf Dgv_CellMouseClick
            AddHandler d.DataBindingComplete, AddressOf Dgv_DataBindingComplete
            AddHandler d.MouseDown, AddressOf Dgv_MouseDown
            AddHandler d.CellMouseDown, AddressOf Dgv_CellMouseDown
            AddHandler d.MouseUp, AddressOf Dgv_MouseUp
            AddHandler d.DoubleClick, AddressOf Dgv_DoubleClick
            AddHandler d.Click, AddressOf Dgv_Click
            AddHandler d.KeyDown, AddressOf Dgv_KeyDown
            AddHandler d.RowHeaderMouseClick, AddressOf Dgv_RowHeaderMouseClick
            SyncColumns()
        End Sub

        Friend Overrides Sub Detach()
            Dim d = Dgv
            If d IsNot Nothing Then
                RemoveHandler d.CellValueChanged, AddressOf Dgv_CellValueChanged
                RemoveHandler d.CurrentCellDirtyStateChanged, AddressOf Dgv_CurrentCellDirtyStateChanged
                RemoveHandler d.CurrentCellChanged, AddressOf Dgv_CurrentCellChanged
                RemoveHandler d.CellFormatting, AddressOf Dgv_CellFormatting
                RemoveHandler d.EditingControlShowing, AddressOf Dgv_EditingControlShowing
                RemoveHandler d.CellMouseClick, AddressOf Dgv_CellMouseClick
                RemoveHandler d.DataBindingComplete, AddressOf Dgv_DataBindingComplete
                RemoveHandler d.MouseDown, AddressOf Dgv_MouseDown
                RemoveHandler d.CellMouseDown, AddressOf Dgv_CellMouseDown
                RemoveHandler d.MouseUp, AddressOf Dgv_MouseUp
                RemoveHandler d.DoubleClick, AddressOf Dgv_DoubleClick
                RemoveHandler d.Click, AddressOf Dgv_Click
                RemoveHandler d.KeyDown, AddressOf Dgv_KeyDown
                RemoveHandler d.RowHeaderMouseClick, AddressOf Dgv_RowHeaderMouseClick
            End If
            MyBase.Detach()
        End Sub

        ''' <summary>The bound list (DataView for table data).</summary>
        Public ReadOnly Property DataSource As IList
            Get
                Return Grid?.DataList
            End Get
        End Property

        ''' <summary>Makes the columns (from the data when the view has none) before the DataGridView is bound.</summary>
        Friend Overrides Sub OnDataSourceChanging()
            Dim list = DataSource
            ' Columns made from the data when the view has none of its own.
            Dim auto = Columns.Where(Function(c) c.AutoCreated).ToList()
            If list IsNot Nothing AndAlso (Columns.Count = 0 OrElse auto.Count = Columns.Count) Then
                _syncing = True
                For Each c In auto
                    Columns.Remove(c)
                Next
                Dim i = 0
                For Each p As PropertyDescriptor In ListBindingHelper.GetListItemProperties(list)
                    If GetType(IList).IsAssignableFrom(p.PropertyType) Then Continue For
                    Dim c As New DevExpress.XtraGrid.Columns.GridColumn With {.FieldName = p.Name, .Name = "col" & p.Name, .VisibleIndex = i}
                    c.AutoCreated = True
                    Columns.Add(c)
                    i += 1
                Next
                _syncing = False
            End If
            ApplySort()
            SyncColumns()
        End Sub

        Friend Overrides Sub OnDataSourceChanged()
            If _detailView IsNot Nothing Then CollapseMasterRow(_expandedRow)
            _selected.Clear()
            _focused = If(RowCount > 0, 0, DevExpress.XtraGrid.GridControl.InvalidRowHandle)
            If _lastFocused <> FocusedRowHandle Then RaiseFocusedRowChanged(_lastFocused)
        End Sub

        Private Sub ApplySort()
            Dim dv = TryCast(DataSource, DataView)
            ' Sorting here writes the DataView's Sort, only when the view is bound again and only
            ' if that DataView has no Sort yet; later changes to SortInfo do nothing until the
            ' next binding, while DevExpress sorts the view's rows itself, at once, without
            ' touching the source.
            If dv Is Nothing OrElse SortInfo.Count = 0 OrElse dv.Sort <> "" Then Return
            Try
                dv.Sort = String.Join(", ", SortInfo.Select(Function(s) "[" & s.Column.FieldName & "]" &
                    If(s.SortOrder = DevExpress.Data.ColumnSortOrder.Descending, " DESC", "")))
            Catch
            End Try
        End Sub

        Protected Overrides Sub OnEndInit()
            SyncColumns()
        End Sub

        ''' <summary>Makes the DataGridView's columns follow Columns (visible ones, in VisibleIndex order).</summary>
        Friend Sub SyncColumns()
            Dim d = Dgv
            If d Is Nothing OrElse _syncing OrElse InitCount > 0 Then Return
            _syncing = True
            Dim added = False
            Try
                For Each dc In d.Columns.Cast(Of DataGridViewColumn)().ToList()
                    Dim gc = TryCast(dc.Tag, DevExpress.XtraGrid.Columns.GridColumn)
                    If gc Is Nothing OrElse Not Columns.Contains(gc) Then d.Columns.Remove(dc)
                Next
                Dim ordered = Columns.Where(Function(c) c.Visible).
                    OrderBy(Function(c) If(c.VisibleIndex < 0, Integer.MaxValue, c.VisibleIndex)).ToList()
                ' The DataGridView's columns stand in the order shown (Mono's DisplayIndex can't reorder them): one out of
                ' order is made again at the end.
                Dim last = -1
                For Each gc In ordered.Concat(Columns.Except(ordered))
                    Dim dc = gc.DgvColumn
                    Dim wanted = ColumnKind(gc)
                    If dc Is Nothing OrElse dc.GetType() IsNot wanted.GetType() OrElse Not d.Columns.Contains(dc) OrElse dc.DataPropertyName <> gc.FieldName OrElse dc.Index < last Then
                        If dc IsNot Nothing AndAlso d.Columns.Contains(dc) Then d.Columns.Remove(dc)
                        dc = wanted
                        dc.Tag = gc
                        dc.DataPropertyName = gc.FieldName
                        gc.DgvColumn = dc
                        d.Columns.Add(dc)
                        added = True
                    End If
                    last = dc.Index
                    dc.HeaderText = gc.Caption
                    dc.Name = If(gc.Name, gc.FieldName)
                    dc.Width = Math.Max(5, gc.Width)
                    dc.FillWeight = Math.Max(1, Math.Min(1000, gc.Width))
                    dc.Visible = gc.Visible
                    dc.ReadOnly = Not gc.OptionsColumn.AllowEdit OrElse gc.OptionsColumn.ReadOnly
                    dc.SortMode = If(gc.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False,
                        DataGridViewColumnSortMode.NotSortable, DataGridViewColumnSortMode.Automatic)
                    dc.DefaultCellStyle.Format = gc.DisplayFormat.NetFormat
                    If gc.AppearanceCell.BackColor <> Color.Empty Then dc.DefaultCellStyle.BackColor = gc.AppearanceCell.BackColor
                    If gc.AppearanceCell.ForeColor <> Color.Empty Then dc.DefaultCellStyle.ForeColor = gc.AppearanceCell.ForeColor
                    If gc.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center Then
                        dc.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    End If
                Next
                d.ReadOnly = Not OptionsBehavior.Editable OrElse OptionsBehavior.ReadOnly
                d.MultiSelect = OptionsSelection.MultiSelect
                d.RowHeadersVisible = OptionsView.ShowIndicator
                d.AutoSizeColumnsMode = If(OptionsView.ColumnAutoWidth, DataGridViewAutoSizeColumnsMode.Fill, DataGridViewAutoSizeColumnsMode.None)
                ' Any NewItemRowPosition other than None turns on the DataGridView's own new row,
                ' which always stands last: Top puts it at the bottom in this stub, unlike
                ' DevExpress, which shows it above the data rows.
                d.AllowUserToAddRows = OptionsView.NewItemRowPosition <> NewItemRowPosition.None AndAlso Not d.ReadOnly
                d.AllowUserToOrderColumns = OptionsCustomization.AllowColumnMoving
                Grid.ShowFindPanel(OptionsFind.AlwaysVisible)
                ' Columns added to a grid already bound get their values only from a new binding.
                If added AndAlso d.DataSource IsNot Nothing Then
                    Dim bound = d.DataSource
                    d.DataSource = Nothing
                    d.DataSource = bound
                End If
            Finally
                _syncing = False
            End Try
        End Sub

        ''' <summary>A new DataGridView column of the kind the column's editor asks for.</summary>
        Private Function ColumnKind(gc As DevExpress.XtraGrid.Columns.GridColumn) As DataGridViewColumn
            Dim check = TryCast(gc.ColumnEdit, DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)
            If check IsNot Nothing Then
                Return New DataGridViewCheckBoxColumn With {.TrueValue = check.ValueChecked, .FalseValue = check.ValueUnchecked}
            End If
            If TypeOf gc.ColumnEdit Is DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit Then
                Return New DataGridViewLinkColumn
            End If
            Dim list = DataSource
            If gc.ColumnEdit Is Nothing AndAlso list IsNot Nothing Then
                Dim p = ListBindingHelper.GetListItemProperties(list).Find(gc.FieldName, True)
                If p IsNot Nothing AndAlso p.PropertyType Is GetType(Boolean) Then Return New DataGridViewCheckBoxColumn
            End If
            ' Any other ColumnEdit, such as a combo box or lookup item, gets a plain text box
            ' column here, while DevExpress shows that repository item's editor in the cell.
            Return New DataGridViewTextBoxColumn
        End Function

        '--- rows ------------------------------------------------------------------------------------

        Public ReadOnly Property RowCount As Integer
            Get
                Dim l = DataSource
                Return If(l Is Nothing, 0, l.Count)
            End Get
        End Property

        Public ReadOnly Property DataRowCount As Integer
            Get
                Return RowCount
            End Get
        End Property

        Public Function IsValidRowHandle(rowHandle As Integer) As Boolean
            Return rowHandle >= 0 AndAlso rowHandle < RowCount
        End Function

        ''' <summary>The bound item at a handle (a DataRowView for table data), Nothing when invalid.</summary>
        Public Function GetRow(rowHandle As Integer) As Object
            If Not IsValidRowHandle(rowHandle) Then Return Nothing
            Return DataSource(rowHandle)
        End Function

        Public Function GetDataRow(rowHandle As Integer) As DataRow
            Dim drv = TryCast(GetRow(rowHandle), DataRowView)
            Return If(drv Is Nothing, Nothing, drv.Row)
        End Function

        Public Function GetFocusedRow() As Object
            Return GetRow(FocusedRowHandle)
        End Function

        Public Function GetFocusedDataRow() As DataRow
            Return GetDataRow(FocusedRowHandle)
        End Function

        Private Shared Function FieldOf(column As Object) As String
            Dim gc = TryCast(column, DevExpress.XtraGrid.Columns.GridColumn)
            Return If(gc IsNot Nothing, gc.FieldName, CStr(column))
        End Function

        Public Function GetRowCellValue(rowHandle As Integer, column As Object) As Object
            Dim row = GetRow(rowHandle)
            If row Is Nothing Then Return Nothing
            Dim field = FieldOf(column)
            Dim drv = TryCast(row, DataRowView)
            If drv IsNot Nothing Then
                Return If(drv.DataView.Table.Columns.Contains(field), drv(field), Nothing)
            End If
            Dim p = TypeDescriptor.GetProperties(row).Find(field, True)
            Return If(p Is Nothing, Nothing, p.GetValue(row))
        End Function

        Public Function GetFocusedRowCellValue(column As Object) As Object
            Return GetRowCellValue(FocusedRowHandle, column)
        End Function

        ''' <summary>Writes a cell of the bound row and raises CellValueChanged.</summary>
        Public Sub SetRowCellValue(rowHandle As Integer, column As Object, value As Object)
            Dim row = GetRow(rowHandle)
            If row Is Nothing Then Return
            Dim field = FieldOf(column)
            Dim drv = TryCast(row, DataRowView)
            If drv IsNot Nothing Then
                drv(field) = If(value, DBNull.Value)
            Else
                TypeDescriptor.GetProperties(row).Find(field, True)?.SetValue(row, value)
            End If
            Dgv?.InvalidateRow(rowHandle)
            RaiseEvent CellValueChanged(Me, New DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs(rowHandle, Columns(field), value))
        End Sub

        Public Sub SetFocusedRowCellValue(column As Object, value As Object)
            SetRowCellValue(FocusedRowHandle, column, value)
        End Sub

        Public Property FocusedRowHandle As Integer
            Get
                Dim d = Dgv
                If d IsNot Nothing AndAlso d.CurrentCell IsNot Nothing AndAlso d.CurrentCell.RowIndex < RowCount Then Return d.CurrentCell.RowIndex
                If RowCount = 0 Then Return DevExpress.XtraGrid.GridControl.InvalidRowHandle
                Return Math.Min(_focused, RowCount - 1)
            End Get
            Set(value As Integer)
                _focused = value
                Dim d = Dgv
                If d IsNot Nothing AndAlso value >= 0 AndAlso value < d.Rows.Count Then
                    Dim col = d.Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).FirstOrDefault()
                    If col IsNot Nothing Then
                        Try
                            d.CurrentCell = d.Rows(value).Cells(col.Index)
                        Catch
                        End Try
                    End If
                End If
                If _lastFocused <> FocusedRowHandle Then RaiseFocusedRowChanged(_lastFocused)
            End Set
        End Property

        Private _lastFocused As Integer = DevExpress.XtraGrid.GridControl.InvalidRowHandle

        Private Sub RaiseFocusedRowChanged(old As Integer)
            _lastFocused = FocusedRowHandle
            RaiseEvent FocusedRowChanged(Me, New DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs(old, _lastFocused))
        End Sub

        Public Sub MoveFirst()
            FocusedRowHandle = 0
        End Sub
        Public Sub MoveLast()
            FocusedRowHandle = RowCount - 1
        End Sub
        Public Sub MoveNext()
            If FocusedRowHandle < RowCount - 1 Then FocusedRowHandle += 1
        End Sub
        Public Sub MovePrev()
            If FocusedRowHandle > 0 Then FocusedRowHandle -= 1
        End Sub

        ''' <summary>The selected row handles in order; the focused row when none is selected.</summary>
        Public Function GetSelectedRows() As Integer()
            Dim d = Dgv
            Dim result As New List(Of Integer)
            If d IsNot Nothing AndAlso d.Rows.Count > 0 Then
                For Each r As DataGridViewRow In d.SelectedRows
                    If r.Index < RowCount Then result.Add(r.Index)
                Next
            Else
                result.AddRange(_selected.Where(Function(h) IsValidRowHandle(h)))
            End If
            If result.Count = 0 AndAlso IsValidRowHandle(FocusedRowHandle) Then result.Add(FocusedRowHandle)
            result = result.Distinct().ToList()
            result.Sort()
            Return result.ToArray()
        End Function

        Public ReadOnly Property SelectedRowsCount As Integer
            Get
                Return GetSelectedRows().Length
            End Get
        End Property

        Public Sub SelectRow(rowHandle As Integer)
            If Not _selected.Contains(rowHandle) Then _selected.Add(rowHandle)
            Dim d = Dgv
            If d IsNot Nothing AndAlso rowHandle >= 0 AndAlso rowHandle < d.Rows.Count Then d.Rows(rowHandle).Selected = True
        End Sub

        Public Sub UnselectRow(rowHandle As Integer)
            _selected.Remove(rowHandle)
            Dim d = Dgv
            If d IsNot Nothing AndAlso rowHandle >= 0 AndAlso rowHandle < d.Rows.Count Then d.Rows(rowHandle).Selected = False
        End Sub

        Public Sub ClearSelection()
            _selected.Clear()
            Dgv?.ClearSelection()
        End Sub

        Public Sub SelectAll()
            For i = 0 To RowCount - 1
                SelectRow(i)
            Next
        End Sub

        ''' <summary>Adds a row to the bound list and focuses it.</summary>
        Public Sub AddNewRow()
            UpdateCurrentRow()
            Dim bl = TryCast(DataSource, IBindingList)
            If bl Is Nothing OrElse Not bl.AllowNew Then Return
            ' Mono's DataGridView fails when its list adds a row while it shows its own new row: that row is hidden meanwhile.
            Dim newRow = Dgv IsNot Nothing AndAlso Dgv.AllowUserToAddRows
            If newRow Then Dgv.AllowUserToAddRows = False
            Dim item = bl.AddNew()
            Dim drv = TryCast(item, DataRowView)
            If drv IsNot Nothing Then
                Try
                    drv.EndEdit()
                Catch
                End Try
            End If
            If newRow Then Dgv.AllowUserToAddRows = True
            Dim idx = bl.IndexOf(item)
            ResyncRows()
            FocusedRowHandle = If(idx >= 0, idx, RowCount - 1)
        End Sub

        Public Sub DeleteRow(rowHandle As Integer)
            Dim row = GetRow(rowHandle)
            If row Is Nothing Then Return
            Dim drv = TryCast(row, DataRowView)
            If drv IsNot Nothing Then
                ' Mono moves the current cell of a removed row onto the next one, its new row too (which adds a row).
                Dim f = FocusedRowHandle
                If Dgv IsNot Nothing Then Dgv.CurrentCell = Nothing
                drv.Delete()
                ResyncRows()
                If RowCount > 0 Then FocusedRowHandle = Math.Max(0, Math.Min(f, RowCount - 1))
            Else
                DataSource.RemoveAt(rowHandle)
                If Not TypeOf DataSource Is IBindingList Then Grid?.RefreshDataSource()
            End If
        End Sub

        Public Sub DeleteSelectedRows()
            For Each h In GetSelectedRows().OrderByDescending(Function(x) x)
                DeleteRow(h)
            Next
            _selected.Clear()
            ResyncRows()
        End Sub

        ''' <summary>Binds the DataGridView again when its rows no longer match the list (keeps the focused row).</summary>
        Friend Sub ResyncRows()
            Dim d = Dgv
            If d Is Nothing OrElse d.DataSource Is Nothing Then Return
            Dim shown = d.Rows.Count - If(d.AllowUserToAddRows, 1, 0)
            If shown = RowCount Then Return
            Dim f = FocusedRowHandle
            Dim bound = d.DataSource
            ' Mono keeps the current cell of the rows it drops (its focus handling then fails on it).
            d.CurrentCell = Nothing
            d.DataSource = Nothing
            d.DataSource = bound
            If RowCount > 0 Then FocusedRowHandle = Math.Max(0, Math.Min(f, RowCount - 1))
        End Sub

        ''' <summary>Ends the cell edit in progress (none while its value is being posted).</summary>
        Public Sub PostEditor()
            If _posting Then Return
            Try
                Dgv?.EndEdit()
            Catch
            End Try
        End Sub

        Public Sub CloseEditor()
            PostEditor()
        End Sub

        ''' <summary>Ends the cell edit and commits the focused row to its table.</summary>
        Public Sub UpdateCurrentRow()
            PostEditor()
            Dim drv = TryCast(GetFocusedRow(), DataRowView)
            Try
                If drv IsNot Nothing AndAlso (drv.IsEdit OrElse drv.IsNew) Then drv.EndEdit()
            Catch
            End Try
        End Sub

        Public Sub RefreshData()
            Grid?.RefreshDataSource()
        End Sub

        Public Sub RefreshRow(rowHandle As Integer)
            InvalidateRow(rowHandle)
        End Sub

        Public Sub InvalidateRow(rowHandle As Object)
            Dim d = Dgv
            Dim h = CInt(rowHandle)
            If d IsNot Nothing AndAlso h >= 0 AndAlso h < d.Rows.Count Then d.InvalidateRow(h)
        End Sub

        Public Sub Focus()
            Grid?.InnerGrid.Focus()
        End Sub

        Public Sub LayoutChanged()
            SyncColumns()
        End Sub

        Public Sub ShowFindPanel()
            OptionsFind.AlwaysVisible = True
            Grid?.ShowFindPanel(True)
        End Sub

        ''' <summary>
        ''' Empty in this stub: no window opens, unlike DevExpress, which shows the column
        ''' customization form.
        ''' </summary>
        Public Sub ShowCustomization()
        End Sub

        '--- master/detail: the child rows of one expanded row are shown in a grid under this one -------

        Private _expandedRow As Integer = DevExpress.XtraGrid.GridControl.InvalidRowHandle
        Private _expandedRelation As Integer
        Private _detailView As GridView

        ''' <summary>The child relations of the bound table (none for list data).</summary>
        Private Function ChildRelations() As DataRelationCollection
            Dim dv = TryCast(DataSource, DataView)
            Return If(dv Is Nothing, Nothing, dv.Table.ChildRelations)
        End Function

        ''' <summary>Shows the child rows of a row (relation relationIndex) and raises MasterRowExpanded.</summary>
        Public Sub ExpandMasterRow(rowHandle As Object, Optional relationIndex As Integer = 0)
            Dim h = CInt(rowHandle)
            Dim drv = TryCast(GetRow(h), DataRowView)
            Dim rels = ChildRelations()
            If drv Is Nothing OrElse rels Is Nothing OrElse relationIndex < 0 OrElse relationIndex >= rels.Count OrElse Grid Is Nothing Then Return
            Dim rel = rels(relationIndex)
            Dim ce As New MasterRowGetChildListEventArgs(h, relationIndex)
            RaiseEvent MasterRowGetChildList(Me, ce)
            Dim children As Object = If(ce.ChildList, CType(drv.CreateChildView(rel), Object))
            Dim node = Grid.LevelTree.Nodes.FirstOrDefault(Function(n) n.RelationName = rel.RelationName)
            Dim view = If(TryCast(node?.LevelTemplate, GridView), New GridView With {.Name = rel.RelationName})
            Dim ne As New MasterRowGetRelationNameEventArgs(h, relationIndex, rel.RelationName)
            RaiseEvent MasterRowGetRelationDisplayCaption(Me, ne)
            _expandedRow = h
            _expandedRelation = relationIndex
            _detailView = view
            Grid.ShowDetail(view, children, ne.RelationName)
            RaiseEvent MasterRowExpanded(Me, New CustomMasterRowEventArgs(h, relationIndex))
        End Sub

        Public Sub CollapseMasterRow(rowHandle As Object, Optional relationIndex As Integer = 0)
            If CInt(rowHandle) <> _expandedRow Then Return
            _expandedRow = DevExpress.XtraGrid.GridControl.InvalidRowHandle
            _detailView = Nothing
            Grid?.HideDetail()
        End Sub

        Public Function GetMasterRowExpanded(rowHandle As Integer) As Boolean
            Return rowHandle = _expandedRow AndAlso _detailView IsNot Nothing
        End Function

        ''' <summary>The view showing the child rows of an expanded row, Nothing when it is not expanded.</summary>
        Public Function GetDetailView(rowHandle As Object, relationIndex As Object) As DevExpress.XtraGrid.Views.Base.BaseView
            If CInt(rowHandle) = _expandedRow AndAlso CInt(relationIndex) = _expandedRelation Then Return _detailView
            Return Nothing
        End Function

        ''' <summary>A click on a row header expands or collapses the row when the data has child rows.</summary>
        Private Sub Dgv_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs)
            Dim rels = ChildRelations()
            If rels Is Nothing OrElse rels.Count = 0 OrElse e.RowIndex < 0 Then Return
            If GetMasterRowExpanded(e.RowIndex) Then CollapseMasterRow(e.RowIndex) Else ExpandMasterRow(e.RowIndex)
        End Sub

        '--- editor ----------------------------------------------------------------------------------

        ''' <summary>The cell editor being shown (Nothing when none).</summary>
        Public ReadOnly Property ActiveEditor As DevExpress.XtraEditors.BaseEdit
            Get
                If Dgv Is Nothing OrElse Dgv.EditingControl Is Nothing Then Return Nothing
                Return _activeEditor
            End Get
        End Property

        Public Property FocusedColumn As DevExpress.XtraGrid.Columns.GridColumn
            Get
                Dim d = Dgv
                If d Is Nothing OrElse d.CurrentCell Is Nothing Then Return Nothing
                Return TryCast(d.Columns(d.CurrentCell.ColumnIndex).Tag, DevExpress.XtraGrid.Columns.GridColumn)
            End Get
            Set(value As DevExpress.XtraGrid.Columns.GridColumn)
                Dim d = Dgv
                If d Is Nothing OrElse value?.DgvColumn Is Nothing OrElse Not IsValidRowHandle(FocusedRowHandle) Then Return
                Try
                    d.CurrentCell = d.Rows(FocusedRowHandle).Cells(value.DgvColumn.Index)
                Catch
                End Try
            End Set
        End Property

        Public Sub ShowEditor()
            Dgv?.BeginEdit(True)
        End Sub

        '--- hit testing -----------------------------------------------------------------------------

        Public Function CalcHitInfo(pt As Point) As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo
            Dim info As New DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo With {.HitPoint = pt}
            Dim d = Dgv
            If d Is Nothing Then Return info
            Dim ht = d.HitTest(pt.X, pt.Y)
            If ht.ColumnIndex >= 0 Then info.Column = TryCast(d.Columns(ht.ColumnIndex).Tag, DevExpress.XtraGrid.Columns.GridColumn)
            info.RowHandle = If(ht.RowIndex >= 0, ht.RowIndex, DevExpress.XtraGrid.GridControl.InvalidRowHandle)
            Select Case ht.Type
                Case DataGridViewHitTestType.Cell : info.HitTest = DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitTest.RowCell
                Case DataGridViewHitTestType.RowHeader : info.HitTest = DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitTest.RowIndicator
                Case DataGridViewHitTestType.ColumnHeader : info.HitTest = DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitTest.Column
                Case Else : info.HitTest = DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitTest.EmptyRow
            End Select
            Return info
        End Function

        Public Function GetViewInfo() As Object
            Return New DevExpress.XtraGrid.Views.Grid.ViewInfo.GridViewInfo(Me)
        End Function

        ''' <summary>Where a cell lies on the grid (client coordinates).</summary>
        Friend Function CellBounds(rowHandle As Integer, column As DevExpress.XtraGrid.Columns.GridColumn) As Rectangle
            Dim d = Dgv
            If d Is Nothing OrElse column?.DgvColumn Is Nothing OrElse rowHandle < 0 OrElse rowHandle >= d.Rows.Count Then Return Rectangle.Empty
            Return d.GetCellDisplayRectangle(column.DgvColumn.Index, rowHandle, False)
        End Function

        '--- printing and export -----------------------------------------------------------------------

        ''' <summary>Raises PrintInitialize with a new PrintingSystem and keeps it (no preview window).</summary>
        Public Sub ShowRibbonPrintPreview()
            ' No preview window opens and nothing is printed in this stub, for ShowPrintPreview
            ' and Print as well; PrintInitialize is only raised with a new PrintingSystem, which
            ' stays in LastPrintingSystem.
            LastPrintingSystem = New DevExpress.XtraPrinting.PrintingSystem With {.Document = Me}
            RaiseEvent PrintInitialize(Me, New DevExpress.XtraGrid.Views.Base.PrintInitializeEventArgs(LastPrintingSystem))
        End Sub

        Public Sub ShowPrintPreview()
            ShowRibbonPrintPreview()
        End Sub

        Public Sub Print()
            ShowRibbonPrintPreview()
        End Sub

        ''' <summary>Writes the visible columns of every row as CSV (captions first).</summary>
        Public Sub ExportToCsv(filePath As String)
            Dim cols = Columns.Where(Function(c) c.Visible).OrderBy(Function(c) c.VisibleIndex).ToList()
            Dim q = Function(v As Object) As String
                        Dim s = If(v Is Nothing OrElse TypeOf v Is DBNull, "", v.ToString())
                        Return If(s.IndexOfAny({";"c, ","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0, """" & s.Replace("""", """""") & """", s)
                    End Function
            Using w As New System.IO.StreamWriter(filePath, False, System.Text.Encoding.UTF8)
                w.WriteLine(String.Join(";", cols.Select(Function(c) q(c.Caption))))
                For h = 0 To RowCount - 1
                    Dim r = h
                    w.WriteLine(String.Join(";", cols.Select(Function(c) q(GetRowCellValue(r, c)))))
                Next
            End Using
        End Sub

        ''' <summary>Writes the same content as ExportToCsv (a plain CSV file).</summary>
        Public Sub ExportToXlsx(filePath As String)
            ' ExportToXlsx and ExportToXls write the text of ExportToCsv under the given path, not
            ' an Excel workbook as DevExpress does.
            ExportToCsv(filePath)
        End Sub

        Public Sub ExportToXls(filePath As String)
            ExportToCsv(filePath)
        End Sub

        '--- events from the DataGridView ------------------------------------------------------------

        Private Function ColumnAt(index As Integer) As DevExpress.XtraGrid.Columns.GridColumn
            If index < 0 OrElse Dgv Is Nothing Then Return Nothing
            Return TryCast(Dgv.Columns(index).Tag, DevExpress.XtraGrid.Columns.GridColumn)
        End Function

        ''' <summary>True while CellValueChanged is raised for a value the DataGridView commits: it is already posted.</summary>
        Private _posting As Boolean

        Private Sub Dgv_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            Dim v = Dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
            _posting = True
            Try
                RaiseEvent CellValueChanged(Me, New DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs(e.RowIndex, ColumnAt(e.ColumnIndex), v))
            Finally
                _posting = False
            End Try
        End Sub

        Private Sub Dgv_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs)
            Dim d = Dgv
            If d.CurrentCell Is Nothing OrElse Not d.IsCurrentCellDirty Then Return
            ' CellValueChanging is raised here only when the current cell turns dirty, so after
            ' the first change it stays silent until the edit is committed or cancelled;
            ' DevExpress raises it each time the editor's value changes.
            Dim v = d.CurrentCell.EditedFormattedValue
            RaiseEvent CellValueChanging(Me, New DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs(d.CurrentCell.RowIndex, ColumnAt(d.CurrentCell.ColumnIndex), v))
            If TypeOf d.CurrentCell Is DataGridViewCheckBoxCell Then d.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End Sub

        Private Sub Dgv_CurrentCellChanged(sender As Object, e As EventArgs)
            Dim d = Dgv
            If d.CurrentCell Is Nothing Then Return
            Dim now = d.CurrentCell.RowIndex
            If now <> _lastFocused Then
                Dim old = _lastFocused
                _focused = now
                RaiseFocusedRowChanged(old)
                If _detailView IsNot Nothing AndAlso now <> _expandedRow Then ExpandMasterRow(now, _expandedRelation)
            End If
        End Sub

        Private Sub Dgv_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs)
            Dim d = Dgv
            If IsValidRowHandle(_focused) AndAlso _focused < d.Rows.Count AndAlso (d.CurrentCell Is Nothing OrElse d.CurrentCell.RowIndex <> _focused) Then
                FocusedRowHandle = _focused
            End If
            For Each h In _selected
                If h >= 0 AndAlso h < d.Rows.Count Then d.Rows(h).Selected = True
            Next
        End Sub

        ''' <summary>Row and cell styles asked of the handlers, applied to the cell.</summary>
        Private Sub Dgv_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs)
            ' RowStyle is raised here once for every cell that is formatted, not once per row as
            ' in DevExpress, and only for cells of bound rows; HighPriority is never read, and the
            ' RowCellStyle appearance is always applied after the row's.
            If e.RowIndex < 0 OrElse e.RowIndex >= RowCount Then Return
            Dim rs As New RowStyleEventArgs(e.RowIndex)
            RaiseEvent RowStyle(Me, rs)
            Apply(rs.Appearance, e.CellStyle)
            Dim rc As New RowCellStyleEventArgs(e.RowIndex, ColumnAt(e.ColumnIndex), e.Value)
            RaiseEvent RowCellStyle(Me, rc)
            Apply(rc.Appearance, e.CellStyle)
        End Sub

        Private Shared Sub Apply(a As DevExpress.Utils.AppearanceObject, style As DataGridViewCellStyle)
            If a.BackColor <> Color.Empty Then style.BackColor = a.BackColor
            If a.ForeColor <> Color.Empty Then style.ForeColor = a.ForeColor
            If a.Font IsNot Nothing Then style.Font = a.Font
        End Sub

        Private Sub Dgv_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs)
            Dim c = e.Control
            If Not _editors.ContainsKey(c) Then
                _editors(c) = New InplaceEditor(c)
                AddHandler c.KeyPress, Sub(s, k) Grid?.RaiseEditorKeyPress(Grid, k)
            End If
            _activeEditor = _editors(c)
            RaiseEvent ShownEditor(Me, EventArgs.Empty)
        End Sub

        ''' <summary>A click on a button editor's button or on a link cell raises the repository item's event.</summary>
        Private Sub Dgv_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse e.Button <> MouseButtons.Left Then Return
            Dim gc = ColumnAt(e.ColumnIndex)
            If gc Is Nothing Then Return
            Dim link = TryCast(gc.ColumnEdit, DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit)
            If link IsNot Nothing Then
                AfterClick(Sub() link.RaiseClick(Me, EventArgs.Empty))
                Return
            End If
            Dim be = TryCast(gc.ColumnEdit, DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit)
            If be IsNot Nothing Then
                Dim r = Dgv.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False)
                Dim vi As New DevExpress.XtraEditors.ViewInfo.ButtonEditViewInfo(be, New Rectangle(0, 0, r.Width, r.Height))
                Dim hit = vi.ButtonInfoByPoint(e.Location)
                If hit IsNot Nothing Then AfterClick(Sub() be.RaiseButtonClick(Me, New DevExpress.XtraEditors.Controls.ButtonPressedEventArgs(hit.Button)))
            End If
        End Sub

        ''' <summary>Raises an editor's event once Mono's DataGridView has ended its handling of the click (the handler may remove the row).</summary>
        Private Sub AfterClick(raise As Action)
            Grid.EditorClick = True
            Dgv.BeginInvoke(Sub()
                                Grid.EditorClick = False
                                raise()
                            End Sub)
        End Sub

        ''' <summary>Clicks the first button of a button-editor cell (what a user's click on it does).</summary>
        Public Sub PerformCellButtonClick(rowHandle As Integer, column As DevExpress.XtraGrid.Columns.GridColumn, Optional buttonIndex As Integer = 0)
            FocusedRowHandle = rowHandle
            Dim link = TryCast(column.ColumnEdit, DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit)
            If link IsNot Nothing Then link.RaiseClick(Me, EventArgs.Empty) : Return
            Dim be = TryCast(column.ColumnEdit, DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit)
            If be IsNot Nothing Then be.RaiseButtonClick(Me, New DevExpress.XtraEditors.Controls.ButtonPressedEventArgs(be.Buttons(buttonIndex)))
        End Sub

        Private _kept As List(Of Integer)

        Private Sub Dgv_MouseDown(sender As Object, e As MouseEventArgs)
            _kept = If(Control.ModifierKeys = Keys.Control, Dgv.SelectedRows.Cast(Of DataGridViewRow)().Select(Function(r) r.Index).ToList(), Nothing)
            RaiseEvent MouseDown(Me, e)
        End Sub

        ''' <summary>Ctrl+click: Mono's bound DataGridView leaves only the clicked row selected before it toggles it; the rows selected before come back.</summary>
        Private Sub Dgv_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs)
            If _kept Is Nothing Then Return
            For Each r As DataGridViewRow In Dgv.Rows
                r.Selected = _kept.Contains(r.Index)
            Next
        End Sub
        Private Sub Dgv_MouseUp(sender As Object, e As MouseEventArgs)
            If Not Grid.EditorClick Then RaiseEvent MouseUp(Me, e)
        End Sub
        Private Sub Dgv_DoubleClick(sender As Object, e As EventArgs)
            RaiseEvent DoubleClick(Me, e)
        End Sub
        Private Sub Dgv_Click(sender As Object, e As EventArgs)
            RaiseEvent Click(Me, e)
        End Sub
        Private Sub Dgv_KeyDown(sender As Object, e As KeyEventArgs)
            RaiseEvent KeyDown(Me, e)
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Grid.ViewInfo

    Public Enum GridHitTest
        None
        Row
        RowCell
        RowIndicator
        Column
        EmptyRow
    End Enum

    Public Class GridHitInfo
        Public Property HitPoint As Point
        Public Property HitTest As GridHitTest
        Public Property RowHandle As Integer = DevExpress.XtraGrid.GridControl.InvalidRowHandle
        Public Property Column As DevExpress.XtraGrid.Columns.GridColumn
        Public ReadOnly Property InRow As Boolean
            Get
                Return HitTest = GridHitTest.Row OrElse HitTest = GridHitTest.RowCell OrElse HitTest = GridHitTest.RowIndicator
            End Get
        End Property
        Public ReadOnly Property InRowCell As Boolean
            Get
                Return HitTest = GridHitTest.RowCell
            End Get
        End Property
    End Class

    ''' <summary>A cell on screen: its column, its value area (grid coordinates) and the editor's layout.</summary>
    Public Class GridCellInfo
        Public Property Column As DevExpress.XtraGrid.Columns.GridColumn
        Public Property RowHandle As Integer
        Public Property CellValueRect As Rectangle
        Public Property Bounds As Rectangle
        Public Property ViewInfo As DevExpress.XtraEditors.ViewInfo.BaseEditViewInfo
    End Class

    Public Class GridViewInfo
        Private ReadOnly _view As GridView
        Public Sub New(view As GridView)
            _view = view
        End Sub
        Public ReadOnly Property View As GridView
            Get
                Return _view
            End Get
        End Property

        ''' <summary>The cell under a hit, or Nothing when the hit is not on a cell.</summary>
        Public Function GetGridCellInfo(hit As GridHitInfo) As GridCellInfo
            If hit Is Nothing OrElse hit.Column Is Nothing OrElse hit.RowHandle < 0 Then Return Nothing
            Dim r = _view.CellBounds(hit.RowHandle, hit.Column)
            Dim info As New GridCellInfo With {.Column = hit.Column, .RowHandle = hit.RowHandle, .CellValueRect = r, .Bounds = r}
            Dim be = TryCast(hit.Column.ColumnEdit, DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit)
            Dim local As New Rectangle(0, 0, r.Width, r.Height)
            If be IsNot Nothing Then
                info.ViewInfo = New DevExpress.XtraEditors.ViewInfo.ButtonEditViewInfo(be, local)
            Else
                info.ViewInfo = New DevExpress.XtraEditors.ViewInfo.BaseEditViewInfo(hit.Column.ColumnEdit, local)
            End If
            Return info
        End Function
    End Class

End Namespace
