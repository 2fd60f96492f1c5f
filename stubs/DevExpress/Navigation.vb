' Stand-in for the DevExpress navigation controls (DevExpress.XtraBars.Navigation): accordion (a TreeView raising
' ElementClick), office navigation bar (a ToolStrip of items with SelectedItem), tab pane (page buttons over pages
' raising SelectedPageChanged).

Namespace DevExpress.XtraBars.Navigation

    ''' <summary>
    ''' Each navigation control keeps its items in a list-based collection and mirrors them into a
    ''' plain Windows Forms control. The accordion rebuilds a TreeView on EndInit and on handle
    ''' creation, the navigation bar rebuilds ToolStrip buttons on each Add, AddRange and EndInit,
    ''' and the tab pane rebuilds its buttons on each page added and each caption change. Rebuilding
    ''' the tree sets every element's owner, even when the element is hidden, so an element's
    ''' PerformClick reaches ElementClick only after a build. Tree clicks, the Enter key and button
    ''' clicks go through PerformClick or the selection setters. Those setters return early when the
    ''' same item or page is set again, and otherwise refresh the checked buttons and raise their
    ''' change event. The first page added becomes the selected page, and only the selected page is
    ''' visible.
    ''' </summary>
    Public Enum AccordionControlViewType
        Standard
        HamburgerMenu
    End Enum

    Public Enum AnimationType
        [Default]
        None
        Spline
        Bounce
    End Enum

    Public Enum ScrollBarMode
        [Default]
        Auto
        Touch
        Fluent
        Hidden
    End Enum

    Public Enum ShowFilterControl
        [Default]
        Always
        Auto
        Never
    End Enum

    Public Enum ElementStyle
        [Default]
        Group
        Item
    End Enum

    Public Enum CustomizationButtonVisibility
        [Default]
        Always
        Hidden
    End Enum

    Public Class AccordionControlElementCollection
        Inherits List(Of AccordionControlElement)
        Public Overloads Sub AddRange(elements As AccordionControlElement())
            MyBase.AddRange(elements)
        End Sub
    End Class

    Public Class AccordionControlElementEventArgs
        Inherits EventArgs
        Public Sub New(element As AccordionControlElement)
            Me.Element = element
        End Sub
        Public ReadOnly Property Element As AccordionControlElement
    End Class

    Public Class ElementClickEventArgs
        Inherits AccordionControlElementEventArgs
        Public Sub New(element As AccordionControlElement)
            MyBase.New(element)
        End Sub
        ''' <summary>
        ''' Nothing reads Handled in this stub, so setting it changes nothing, unlike DevExpress,
        ''' where a handled click skips the element's default processing.
        ''' </summary>
        Public Property Handled As Boolean
    End Class

    Public Delegate Sub ElementClickEventHandler(sender As Object, e As ElementClickEventArgs)

    ''' <summary>An accordion element (group or item); a click raises Click and the control's ElementClick.</summary>
    Public Class AccordionControlElement
        Inherits Component
        Public ReadOnly Property Elements As New AccordionControlElementCollection
        Public Property Expanded As Boolean
        Public Property Name As String
        Public Property Style As ElementStyle
        Public Property Text As String
        Public Property Tag As Object
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
        Public ReadOnly Property ImageOptions As New BarItemImageOptions
        Friend Owner As AccordionControl

        Public Event Click As EventHandler

        ''' <summary>Does what a user's click does.</summary>
        Public Sub PerformClick()
            If Not Enabled Then Return
            RaiseEvent Click(Me, EventArgs.Empty)
            Owner?.RaiseElementClick(Me)
        End Sub
    End Class

    ''' <summary>The accordion on a TreeView: groups as parent nodes, items as children.</summary>
    Public Class AccordionControl
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _tree As New TreeView With {.Dock = DockStyle.Fill, .HideSelection = False, .FullRowSelect = True, .ShowLines = False}

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            Controls.Add(_tree)
            AddHandler _tree.NodeMouseClick, Sub(s, e) TryCast(e.Node.Tag, AccordionControlElement)?.PerformClick()
            AddHandler _tree.KeyDown, Sub(s, e)
                                          If e.KeyCode = Keys.Enter Then TryCast(_tree.SelectedNode?.Tag, AccordionControlElement)?.PerformClick()
                                      End Sub
        End Sub

        Public Property AnimationType As AnimationType
        Public ReadOnly Property Elements As New AccordionControlElementCollection
        Public Property ScrollBarMode As ScrollBarMode
        Public Property ShowFilterControl As ShowFilterControl
        ''' <summary>
        ''' The tree looks the same whatever this holds, unlike DevExpress, where HamburgerMenu
        ''' changes the accordion's layout.
        ''' </summary>
        Public Property ViewType As AccordionControlViewType
        Public Property OptionsMinimizing As Object

        Public Event ElementClick As ElementClickEventHandler

        Friend Sub RaiseElementClick(element As AccordionControlElement)
            RaiseEvent ElementClick(Me, New ElementClickEventArgs(element))
        End Sub

        ''' <summary>Finds an element by Name anywhere in the tree.</summary>
        Public Function FindElement(name As String) As AccordionControlElement
            Dim walk As Func(Of IEnumerable(Of AccordionControlElement), AccordionControlElement) = Nothing
            walk = Function(list)
                       For Each el In list
                           If el.Name = name Then Return el
                           Dim f = walk(el.Elements)
                           If f IsNot Nothing Then Return f
                       Next
                       Return Nothing
                   End Function
            Return walk(Elements)
        End Function

        ''' <summary>Builds the tree from Elements.</summary>
        Public Sub BuildTree()
            _tree.Nodes.Clear()
            Dim add As Action(Of TreeNodeCollection, AccordionControlElement) = Nothing
            add = Sub(nodes, el)
                      el.Owner = Me
                      If Not el.Visible Then Return
                      Dim n = nodes.Add(el.Name, el.Text)
                      n.Tag = el
                      For Each c In el.Elements
                          add(n.Nodes, c)
                      Next
                      If el.Expanded Then n.Expand()
                  End Sub
            For Each el In Elements
                add(_tree.Nodes, el)
            Next
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            BuildTree()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            BuildTree()
        End Sub
    End Class

    '--- office navigation bar ------------------------------------------------------------------------

    Public Class NavigationBarItem
        Inherits Component
        Public Property Name As String
        Public Property Tag As Object
        Public Property Text As String
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
    End Class

    Public Class NavigationBarItemCollection
        Inherits List(Of NavigationBarItem)
        Private ReadOnly _owner As OfficeNavigationBar
        Friend Sub New(owner As OfficeNavigationBar)
            _owner = owner
        End Sub
        Public Overloads Sub AddRange(items As NavigationBarItem())
            MyBase.AddRange(items)
            _owner.BuildItems()
        End Sub
        Public Overloads Sub Add(item As NavigationBarItem)
            MyBase.Add(item)
            _owner.BuildItems()
        End Sub
    End Class

    Public Class NavigationBarItemEventArgs
        Inherits EventArgs
        Public Sub New(item As NavigationBarItem)
            Me.Item = item
        End Sub
        Public ReadOnly Property Item As NavigationBarItem
    End Class

    Public Delegate Sub NavigationBarItemClickEventHandler(sender As Object, e As NavigationBarItemEventArgs)

    ''' <summary>A row of item buttons; clicking one selects it (SelectedItem) and raises ItemClick and SelectedItemChanged.</summary>
    Public Class OfficeNavigationBar
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _strip As New ToolStrip With {.Dock = DockStyle.Fill, .GripStyle = ToolStripGripStyle.Hidden}
        Private _selected As NavigationBarItem

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            Items = New NavigationBarItemCollection(Me)
            Controls.Add(_strip)
            Height = 30
        End Sub

        Public ReadOnly Property AppearanceItem As New DevExpress.Utils.StateAppearances
        Public Property CustomizationButtonVisibility As CustomizationButtonVisibility
        Public ReadOnly Property Items As NavigationBarItemCollection

        Public Event ItemClick As NavigationBarItemClickEventHandler
        Public Event SelectedItemChanged As NavigationBarItemClickEventHandler

        Public Property SelectedItem As NavigationBarItem
            Get
                Return _selected
            End Get
            Set(value As NavigationBarItem)
                If _selected Is value Then Return
                _selected = value
                For Each b In _strip.Items.OfType(Of ToolStripButton)()
                    b.Checked = b.Tag Is value
                Next
                RaiseEvent SelectedItemChanged(Me, New NavigationBarItemEventArgs(value))
            End Set
        End Property

        ''' <summary>Does what a user's click on the item does.</summary>
        Public Sub PerformClick(item As NavigationBarItem)
            SelectedItem = item
            RaiseEvent ItemClick(Me, New NavigationBarItemEventArgs(item))
        End Sub

        Friend Sub BuildItems()
            _strip.Items.Clear()
            For Each it In Items
                Dim item = it
                If Not item.Visible Then Continue For
                Dim b As New ToolStripButton(item.Text) With {.Tag = item, .Name = item.Name, .Checked = item Is _selected, .Enabled = item.Enabled}
                AddHandler b.Click, Sub() PerformClick(item)
                _strip.Items.Add(b)
            Next
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            BuildItems()
        End Sub
    End Class

    '--- tab pane ------------------------------------------------------------------------------------

    ''' <summary>A page of a navigation container: a panel with a Caption.</summary>
    Public Class NavigationPageBase
        Inherits Panel
        Private _caption As String
        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = value
                CaptionChanged?.Invoke()
            End Set
        End Property
        Friend CaptionChanged As Action
        Public ReadOnly Property Appearance As New DevExpress.Utils.AppearanceObject
        Public Property PageText As String
    End Class

    Public Class TabNavigationPage
        Inherits NavigationPageBase
    End Class

    Public Class NavigationPageCollection
        Inherits List(Of NavigationPageBase)
        Private ReadOnly _owner As TabPane
        Friend Sub New(owner As TabPane)
            _owner = owner
        End Sub
        Public Overloads Sub AddRange(pages As NavigationPageBase())
            For Each p In pages
                Add(p)
            Next
        End Sub
        Public Overloads Sub Add(page As NavigationPageBase)
            MyBase.Add(page)
            _owner.PageAdded(page)
        End Sub
    End Class

    Public Class SelectedPageChangedEventArgs
        Inherits EventArgs
        Public Sub New(oldPage As NavigationPageBase, page As NavigationPageBase)
            Me.OldPage = oldPage
            Me.Page = page
        End Sub
        Public ReadOnly Property OldPage As NavigationPageBase
        Public ReadOnly Property Page As NavigationPageBase
    End Class

    Public Delegate Sub SelectedPageChangedEventHandler(sender As Object, e As SelectedPageChangedEventArgs)

    Public Class TabPanePageProperties
        Public ReadOnly Property AppearanceCaption As New DevExpress.Utils.AppearanceObject
    End Class

    ''' <summary>Pages with a strip of page buttons on top; the selected page fills the rest.</summary>
    Public Class TabPane
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _strip As New ToolStrip With {.Dock = DockStyle.Top, .GripStyle = ToolStripGripStyle.Hidden}
        Private _selected As NavigationPageBase

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            Pages = New NavigationPageCollection(Me)
            Controls.Add(_strip)
        End Sub

        Public ReadOnly Property Appearance As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property AppearanceButton As New DevExpress.Utils.StateAppearances
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Public ReadOnly Property PageProperties As New TabPanePageProperties
        Public ReadOnly Property Pages As NavigationPageCollection
        Public Property RegularSize As Size
        Public Property AllowCollapse As DevExpress.Utils.DefaultBoolean

        Public Event SelectedPageChanged As SelectedPageChangedEventHandler

        Friend Sub PageAdded(page As NavigationPageBase)
            If Not Controls.Contains(page) Then Controls.Add(page)
            page.Dock = DockStyle.Fill
            page.CaptionChanged = AddressOf BuildButtons
            If _selected Is Nothing Then _selected = page
            BuildButtons()
            ShowSelected()
        End Sub

        Private Sub BuildButtons()
            _strip.Items.Clear()
            For Each p In Pages
                Dim page = p
                Dim b As New ToolStripButton(If(page.Caption, page.Name)) With {.Tag = page, .Name = page.Name & "Button", .Checked = page Is _selected}
                AddHandler b.Click, Sub() SelectedPage = page
                _strip.Items.Add(b)
            Next
        End Sub

        Private Sub ShowSelected()
            For Each p In Pages
                p.Visible = p Is _selected
            Next
            _selected?.BringToFront()
            For Each b In _strip.Items.OfType(Of ToolStripButton)()
                b.Checked = b.Tag Is _selected
            Next
        End Sub

        Public Property SelectedPage As NavigationPageBase
            Get
                Return _selected
            End Get
            Set(value As NavigationPageBase)
                If value Is _selected Then Return
                Dim old = _selected
                _selected = value
                ShowSelected()
                RaiseEvent SelectedPageChanged(Me, New SelectedPageChangedEventArgs(old, value))
            End Set
        End Property

        Public Property SelectedPageIndex As Integer
            Get
                Return Pages.IndexOf(_selected)
            End Get
            Set(value As Integer)
                If value >= 0 AndAlso value < Pages.Count Then SelectedPage = Pages(value)
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            BuildButtons()
            ShowSelected()
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraBars.FluentDesignSystem

    ''' <summary>The content area of a fluent form (a panel).</summary>
    Public Class FluentDesignFormContainer
        Inherits Panel
        Public ReadOnly Property Appearance As New DevExpress.Utils.AppearanceObject
    End Class

    ''' <summary>The title bar control of a fluent form (an empty strip here).</summary>
    Public Class FluentDesignFormControl
        Inherits Control
        Implements ISupportInitialize
        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        End Sub
        Public Property FluentDesignForm As Form
        Public ReadOnly Property Items As New List(Of BarItem)
        Public Property Manager As Object
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class FluentDesignForm
        Inherits DevExpress.XtraEditors.XtraForm
        Public Property ControlContainer As FluentDesignFormContainer
        Public Property FluentDesignFormControl As FluentDesignFormControl
        Public Property FormBorderEffect As DevExpress.XtraEditors.FormBorderEffect
        Public Property NavigationControl As Control
    End Class

End Namespace

Namespace DevExpress.XtraBars.Docking

    Public Enum DockingStyle
        Float
        Top
        Bottom
        Left
        Right
        Fill
    End Enum

    Public Class DockPanelOptions
        Public Property ShowCloseButton As Boolean = True
        Public Property ShowAutoHideButton As Boolean = True
        Public Property ShowMaximizeButton As Boolean = True
    End Class

    ''' <summary>The content of a dock panel.</summary>
    Public Class ControlContainer
        Inherits Panel
    End Class

    ''' <summary>A docked panel: a Panel with a caption bar showing Text, docked on its side of the form.</summary>
    Public Class DockPanel
        Inherits Panel
        Private ReadOnly _caption As New Label With {.Dock = DockStyle.Top, .Height = 20, .BackColor = SystemColors.ActiveCaption,
            .ForeColor = SystemColors.ActiveCaptionText, .TextAlign = ContentAlignment.MiddleLeft}
        Public Sub New()
            BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Controls.Add(_caption)
        End Sub
        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            _caption.Text = Text
        End Sub
        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If e.Control IsNot _caption Then _caption.SendToBack()
        End Sub
        Public Property ID As Guid
        ''' <summary>
        ''' The caption label has no buttons, so these options change nothing here, unlike
        ''' DevExpress, which shows or hides the close, auto-hide and maximize buttons by them.
        ''' </summary>
        Public ReadOnly Property Options As New DockPanelOptions
        Public Property OriginalSize As Size
        Public Property FloatSize As Size
        Public Property FloatLocation As Point
        Public Property SavedDock As DockingStyle
        Public Property DockedAsTabbedDocument As Boolean
        Public Property Index As Integer
        Public Property ControlContainer As ControlContainer
    End Class

    Public Class DockPanelCollection
        Inherits List(Of DockPanel)
        Public Overloads Sub AddRange(panels As DockPanel())
            MyBase.AddRange(panels)
        End Sub
    End Class

    ''' <summary>Keeps the form's dock panels (stored only; the panels dock themselves as Windows Forms panels).</summary>
    Public Class DockManager
        Inherits Component
        Implements ISupportInitialize
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub
        Public Property Form As Control
        Public ReadOnly Property RootPanels As New DockPanelCollection
        Public ReadOnly Property TopZIndexControls As New System.Collections.Specialized.StringCollection
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
