' Stand-in for the DevExpress ribbon (DevExpress.XtraBars.Ribbon): a control docked at the top showing a tab per page
' and, on each, a ToolStrip with the groups' item links; item clicks raise ItemClick.

Namespace DevExpress.XtraBars.Ribbon

    Public Enum RibbonControlStyle
        [Default]
        Office2007
        Office2010
        Office2013
        Office2019
        OfficeUniversal
    End Enum

    <Flags>
    Public Enum RibbonItemStyles
        [Default] = 0
        Large = 1
        SmallWithText = 2
        SmallWithoutText = 4
        All = 7
    End Enum

    Public Class RibbonPageGroup
        Inherits Component
        Public ReadOnly Property ItemLinks As New BarItemLinkCollection
        Public Property Name As String
        Public Property Text As String
        Public Property Visible As Boolean = True
        Public Property AllowTextClipping As Boolean = True
    End Class

    Public Class RibbonPageGroupCollection
        Inherits List(Of RibbonPageGroup)
        Public Overloads Sub AddRange(groups As RibbonPageGroup())
            MyBase.AddRange(groups)
        End Sub
    End Class

    Public Class RibbonPage
        Inherits Component
        Public ReadOnly Property Groups As New RibbonPageGroupCollection
        Public Property Name As String
        Public Property Text As String
        Public Property Visible As Boolean = True
    End Class

    Public Class RibbonPageCollection
        Inherits List(Of RibbonPage)
        Public Overloads Sub AddRange(pages As RibbonPage())
            MyBase.AddRange(pages)
        End Sub
    End Class

    Public Class RibbonBarItems
        Inherits List(Of BarItem)
        Private ReadOnly _ribbon As RibbonControl
        Friend Sub New(ribbon As RibbonControl)
            _ribbon = ribbon
        End Sub
        Public Overloads Sub Add(item As BarItem)
            item.Ribbon = _ribbon
            MyBase.Add(item)
        End Sub
        Public Overloads Sub AddRange(items As BarItem())
            For Each i In items
                Add(i)
            Next
        End Sub
    End Class

    Public Class RibbonQuickAccessToolbar
        Public Property ShowCustomizeItem As Boolean = True
    End Class

    ''' <summary>The menu of the application button: its links, dropped down from the ribbon's "File" button.</summary>
    Public Class ApplicationMenu
        Inherits Component
        Implements ISupportInitialize
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub
        Public ReadOnly Property ItemLinks As New BarItemLinkCollection
        Public Property Name As String
        Public Property Ribbon As RibbonControl
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>
    ''' The ribbon: a TabControl with one tab per visible page, each holding a ToolStrip with the page's groups (a label
    ''' per group, then its items); the application button, the quick toolbar and page header links go in a ToolStrip above.
    ''' Built at EndInit.
    ''' </summary>
    Public Class RibbonControl
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _tabs As New TabControl With {.Dock = DockStyle.Fill}
        Private ReadOnly _top As New ToolStrip With {.Dock = DockStyle.Top, .GripStyle = ToolStripGripStyle.Hidden}
        Private _initCount As Integer

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            Items = New RibbonBarItems(Me)
            Dock = DockStyle.Top
            Controls.Add(_tabs)
            Controls.Add(_top)
            ExpandCollapseItem = New BarButtonItem With {.Name = "ExpandCollapseItem"}
            AddHandler _tabs.SelectedIndexChanged, Sub() RaiseEvent SelectedPageChanged(Me, EventArgs.Empty)
        End Sub

        Public Property ApplicationButtonDropDownControl As Object
        Public ReadOnly Property ExpandCollapseItem As BarItem
        Public Property Images As Object
        Public Property LargeImages As Object
        Public ReadOnly Property Items As RibbonBarItems
        Public Property MaxItemId As Integer
        Public ReadOnly Property PageHeaderItemLinks As New BarItemLinkCollection
        Public ReadOnly Property QuickToolbarItemLinks As New BarItemLinkCollection
        Public ReadOnly Property Pages As New RibbonPageCollection
        Public Property PopupShowMode As PopupShowMode
        Public ReadOnly Property RepositoryItems As New DevExpress.XtraEditors.Repository.RepositoryItemCollection
        Public Property RibbonStyle As RibbonControlStyle
        Public Property ShowToolbarCustomizeItem As Boolean
        Public Property ShowApplicationButton As DevExpress.Utils.DefaultBoolean
        Public ReadOnly Property Toolbar As New RibbonQuickAccessToolbar
        Public Property MdiMergeStyle As Integer

        Public Event ItemClick As ItemClickEventHandler
        Public Event SelectedPageChanged As EventHandler

        Friend Sub RaiseItemClick(e As ItemClickEventArgs)
            RaiseEvent ItemClick(Me, e)
        End Sub

        Public Property SelectedPage As RibbonPage
            Get
                Dim tp = _tabs.SelectedTab
                Return If(tp Is Nothing, Nothing, TryCast(tp.Tag, RibbonPage))
            End Get
            Set(value As RibbonPage)
                For Each tp As TabPage In _tabs.TabPages
                    If tp.Tag Is value Then _tabs.SelectedTab = tp
                Next
            End Set
        End Property

        ''' <summary>Builds the tabs and strips from Pages and the links.</summary>
        Public Sub BuildRibbon()
            ' The ribbon is built only here, and the last EndInit calls it. Pages, groups, links
            ' or Visible flags changed later show nothing until BuildRibbon is called again,
            ' unlike DevExpress, where the ribbon updates as they change.
            _tabs.TabPages.Clear()
            _top.Items.Clear()
            Dim menu = TryCast(ApplicationButtonDropDownControl, ApplicationMenu)
            If menu IsNot Nothing Then
                Dim file As New ToolStripDropDownButton("File") With {.Name = "ApplicationButton"}
                file.DropDownItems.AddRange(menu.ItemLinks.CreateToolStripItems().ToArray())
                _top.Items.Add(file)
            End If
            _top.Items.AddRange(QuickToolbarItemLinks.CreateToolStripItems().ToArray())
            _top.Items.AddRange(PageHeaderItemLinks.CreateToolStripItems().ToArray())
            _top.Visible = _top.Items.Count > 0
            ' Setting Height goes through SetBoundsCore, which swaps it for the fixed height, so
            ' this resets the height for the new visibility of the top strip.
            Height = 0
            For Each p In Pages
                If Not p.Visible Then Continue For
                Dim tp As New TabPage(p.Text) With {.Tag = p, .Name = p.Name}
                Dim ts As New ToolStrip With {.Dock = DockStyle.Fill, .GripStyle = ToolStripGripStyle.Hidden, .Name = p.Name & "Strip"}
                For Each g In p.Groups
                    If Not g.Visible Then Continue For
                    If ts.Items.Count > 0 Then ts.Items.Add(New ToolStripSeparator)
                    ' Each group shows as a grey "Text:" label followed by its items on the page's
                    ' single strip, not as a captioned box as in DevExpress.
                    If Not String.IsNullOrEmpty(g.Text) Then ts.Items.Add(New ToolStripLabel(g.Text & ":") With {.ForeColor = SystemColors.GrayText})
                    ts.Items.AddRange(g.ItemLinks.CreateToolStripItems().ToArray())
                Next
                tp.Controls.Add(ts)
                _tabs.TabPages.Add(tp)
            Next
        End Sub

        ''' <summary>The ribbon sizes its own height (tabs and strip, plus the top strip when it has items).</summary>
        Protected Overrides Sub SetBoundsCore(x As Integer, y As Integer, width As Integer, height As Integer, specified As BoundsSpecified)
            ' Any requested height is ignored for a fixed one: 110, plus 28 when the top strip is
            ' visible (138). This holds whatever the pages hold or RibbonStyle is, unlike
            ' DevExpress, whose ribbon sizes itself from its style and content.
            MyBase.SetBoundsCore(x, y, width, If(_top IsNot Nothing AndAlso _top.Visible, 28, 0) + 110, specified)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initCount += 1
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initCount = Math.Max(0, _initCount - 1)
            If _initCount = 0 Then BuildRibbon()
        End Sub
    End Class

End Namespace
