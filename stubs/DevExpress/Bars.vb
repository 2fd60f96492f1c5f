' Stand-in for the DevExpress bars (DevExpress.XtraBars): bar items shown as ToolStrip items (in a ribbon page, a bar,
' a popup menu or a submenu) that raise ItemClick on the item and on its BarManager or RibbonControl; PerformClick does
' what a user's click does.

Namespace DevExpress.XtraBars

    Public Enum BarDockStyle
        None
        Left
        Top
        Right
        Bottom
        Standalone
    End Enum

    Public Enum BarItemVisibility
        Always
        Never
        OnlyInCustomizing
        OnlyInRuntime
    End Enum

    Public Enum CheckBoxVisibility
        None
        BeforeText
        AfterText
    End Enum

    Public Enum PopupShowMode
        [Default]
        Classic
        Inplace
    End Enum

    Public Class BarItemImageOptions
        Public Property Image As Image
        Public Property LargeImage As Image
        Public Property ImageIndex As Integer = -1
        Public Property LargeImageIndex As Integer = -1
        Public Property SvgImage As DevExpress.Utils.Svg.SvgImage
    End Class

    Public Class ItemClickEventArgs
        Inherits EventArgs
        Public Sub New(item As BarItem, link As BarItemLink)
            Me.Item = item
            Me.Link = link
        End Sub
        Public ReadOnly Property Item As BarItem
        Public ReadOnly Property Link As BarItemLink
    End Class

    Public Delegate Sub ItemClickEventHandler(sender As Object, e As ItemClickEventArgs)

    ''' <summary>The place of an item in a container (ribbon group, menu, bar).</summary>
    Public Class BarItemLink
        Public Sub New(item As BarItem, beginGroup As Boolean)
            Me.Item = item
            Me.BeginGroup = beginGroup
        End Sub
        Public ReadOnly Property Item As BarItem
        Public Property BeginGroup As Boolean
        Public ReadOnly Property Caption As String
            Get
                Return Item.Caption
            End Get
        End Property
    End Class

    Public Class BarItemLinkCollection
        Inherits List(Of BarItemLink)
        Public Overloads Function Add(item As BarItem) As BarItemLink
            Return Add(item, False)
        End Function
        Public Overloads Function Add(item As BarItem, beginGroup As Boolean) As BarItemLink
            Dim l As New BarItemLink(item, beginGroup)
            MyBase.Add(l)
            Return l
        End Function
        Public Overloads Sub AddRange(items As BarItem())
            For Each i In items
                Add(i)
            Next
        End Sub

        ''' <summary>ToolStrip items for the links (a separator before each group start).</summary>
        Friend Function CreateToolStripItems() As List(Of ToolStripItem)
            Dim result As New List(Of ToolStripItem)
            For Each l In Me
                If l.BeginGroup AndAlso result.Count > 0 Then result.Add(New ToolStripSeparator)
                result.Add(l.Item.CreateToolStripItem(l))
            Next
            Return result
        End Function
    End Class

    Public Class LinkPersistInfo
        Public Sub New(item As BarItem)
            Me.New(item, False)
        End Sub
        Public Sub New(item As BarItem, beginGroup As Boolean)
            Me.Item = item
            Me.BeginGroup = beginGroup
        End Sub
        Public ReadOnly Property Item As BarItem
        Public ReadOnly Property BeginGroup As Boolean
    End Class

    ''' <summary>Links given as LinkPersistInfo; they go to the owner's ItemLinks.</summary>
    Public Class LinksInfo
        Inherits List(Of LinkPersistInfo)
        Private ReadOnly _links As BarItemLinkCollection
        Friend Sub New(links As BarItemLinkCollection)
            _links = links
        End Sub
        Public Overloads Sub AddRange(infos As LinkPersistInfo())
            For Each i In infos
                Add(i)
                _links.Add(i.Item, i.BeginGroup)
            Next
        End Sub
    End Class

    ''' <summary>An item of bars, menus and ribbons: Caption shown, ItemClick raised by a click or PerformClick.</summary>
    Public Class BarItem
        Inherits Component

        Private _caption As String = ""
        Private _enabled As Boolean = True
        Private _visibility As BarItemVisibility
        Protected ReadOnly Shown As New List(Of ToolStripItem)

        Public Property Id As Integer
        Public Property Name As String
        Public Property Tag As Object
        Public Property Hint As String
        Public Property SuperTip As DevExpress.Utils.SuperToolTip
        Public Property RibbonStyle As DevExpress.XtraBars.Ribbon.RibbonItemStyles
        Public ReadOnly Property ImageOptions As New BarItemImageOptions
        Public ReadOnly Property ItemAppearance As New DevExpress.Utils.StateAppearances
        Public Property Manager As BarManager
        Public Property Ribbon As DevExpress.XtraBars.Ribbon.RibbonControl

        Public Event ItemClick As ItemClickEventHandler

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = If(value, "")
                For Each t In Shown
                    If Not TypeOf t Is ToolStripControlHost Then t.Text = _caption
                Next
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                For Each t In Shown
                    t.Enabled = value
                Next
            End Set
        End Property

        Public Property Visibility As BarItemVisibility
            Get
                Return _visibility
            End Get
            Set(value As BarItemVisibility)
                _visibility = value
                For Each t In Shown
                    t.Visible = IsVisible
                Next
            End Set
        End Property

        Friend ReadOnly Property IsVisible As Boolean
            Get
                Return _visibility = BarItemVisibility.Always OrElse _visibility = BarItemVisibility.OnlyInRuntime
            End Get
        End Property

        ''' <summary>The ToolStrip items showing this item (one per place it is linked).</summary>
        Public ReadOnly Property ToolStripItems As IList(Of ToolStripItem)
            Get
                Return Shown.AsReadOnly()
            End Get
        End Property

        ''' <summary>Does what a user's click does: raises ItemClick on the item, then on its manager or ribbon.</summary>
        Public Overridable Sub PerformClick()
            If Not _enabled Then Return
            ' Link is always Nothing here, even when the click came from a shown ToolStrip item;
            ' DevExpress passes the link that was clicked.
            Dim e As New ItemClickEventArgs(Me, Nothing)
            RaiseEvent ItemClick(Me, e)
            Manager?.RaiseItemClick(e)
            Ribbon?.RaiseItemClick(e)
        End Sub

        Friend Function CreateToolStripItem(link As BarItemLink) As ToolStripItem
            Dim t = MakeToolStripItem()
            t.Name = Name
            ' Editors shown through a ToolStripControlHost get no caption here, where DevExpress
            ' can show a BarEditItem's Caption beside its editor.
            If Not TypeOf t Is ToolStripControlHost Then t.Text = _caption
            t.Enabled = _enabled
            t.Visible = IsVisible
            t.Tag = Me
            ' Only ImageOptions.Image is shown; LargeImage, SvgImage and the image indexes into
            ' the manager's Images are ignored here, though DevExpress draws them.
            If ImageOptions.Image IsNot Nothing Then t.Image = ImageOptions.Image
            ' Hint is never shown and a SuperTip appears only as its ToString() text, where
            ' DevExpress shows Hint as a tooltip and a SuperTip as a formatted one.
            If SuperTip IsNot Nothing Then t.ToolTipText = SuperTip.ToString()
            Shown.Add(t)
            Return t
        End Function

        Protected Overridable Function MakeToolStripItem() As ToolStripItem
            Dim b As New ToolStripButton
            AddHandler b.Click, Sub() PerformClick()
            Return b
        End Function
    End Class

    Public Class BarBaseButtonItem
        Inherits BarItem
    End Class

    Public Class BarButtonItem
        Inherits BarBaseButtonItem
        Public Property ButtonStyle As Integer
        Public Property DropDownControl As Object
    End Class

    ''' <summary>A checkable button; a click toggles Checked and raises CheckedChanged, then ItemClick.</summary>
    Public Class BarCheckItem
        Inherits BarBaseButtonItem
        Private _checked As Boolean
        ''' <summary>
        ''' CheckBoxVisibility is ignored: the item always shows as a pressed or unpressed button,
        ''' where DevExpress can draw a check box before or after the text.
        ''' </summary>
        Public Property CheckBoxVisibility As CheckBoxVisibility
        Public Event CheckedChanged As ItemClickEventHandler

        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                If _checked = value Then Return
                _checked = value
                For Each t In Shown
                    Dim b = TryCast(t, ToolStripButton)
                    If b IsNot Nothing Then b.Checked = value
                Next
                RaiseEvent CheckedChanged(Me, New ItemClickEventArgs(Me, Nothing))
            End Set
        End Property

        Public Property BindableChecked As Boolean
            Get
                Return Checked
            End Get
            Set(value As Boolean)
                Checked = value
            End Set
        End Property

        Public Overrides Sub PerformClick()
            If Not Enabled Then Return
            Checked = Not Checked
            MyBase.PerformClick()
        End Sub

        Protected Overrides Function MakeToolStripItem() As ToolStripItem
            Dim b As New ToolStripButton With {.Checked = _checked}
            AddHandler b.Click, Sub() PerformClick()
            Return b
        End Function
    End Class

    ''' <summary>A text shown in a bar; a click raises ItemClick.</summary>
    Public Class BarStaticItem
        Inherits BarItem
        Protected Overrides Function MakeToolStripItem() As ToolStripItem
            Dim l As New ToolStripLabel
            If ItemAppearance.Normal.BackColor <> Color.Empty Then l.BackColor = ItemAppearance.Normal.BackColor
            AddHandler l.Click, Sub() PerformClick()
            Return l
        End Function
    End Class

    Public Class BarCustomContainerItem
        Inherits BarItem
        Public Sub New()
            ItemLinks = New BarItemLinkCollection()
            LinksPersistInfo = New LinksInfo(ItemLinks)
        End Sub
        Public ReadOnly Property ItemLinks As BarItemLinkCollection
        Public ReadOnly Property LinksPersistInfo As LinksInfo
    End Class

    ''' <summary>A submenu: a drop-down button listing its links.</summary>
    Public Class BarSubItem
        Inherits BarCustomContainerItem
        Public Property MenuCaption As String
        Public Property ShowNavigationHeader As DevExpress.Utils.DefaultBoolean
        Protected Overrides Function MakeToolStripItem() As ToolStripItem
            Dim d As New ToolStripDropDownButton
            AddHandler d.DropDownOpening, Sub()
                                              d.DropDownItems.Clear()
                                              d.DropDownItems.AddRange(ItemLinks.CreateToolStripItems().ToArray())
                                          End Sub
            d.DropDownItems.Add(New ToolStripMenuItem(""))
            AddHandler d.Click, Sub() PerformClick()
            Return d
        End Function
    End Class

    ''' <summary>An editor in a bar: EditValue; shown as a combo box, a date picker or a text box by its Edit.</summary>
    Public Class BarEditItem
        Inherits BarItem
        Private _editValue As Object
        Private _setting As Boolean
        Public Property Edit As DevExpress.XtraEditors.Repository.RepositoryItem
        Public Property EditWidth As Integer = 100
        Public Event EditValueChanged As EventHandler

        Public Property EditValue As Object
            Get
                Return _editValue
            End Get
            Set(value As Object)
                _editValue = value
                _setting = True
                Try
                    For Each t In Shown
                        Dim host = TryCast(t, ToolStripControlHost)
                        If host Is Nothing Then Continue For
                        Dim dtp = TryCast(host.Control, DateTimePicker)
                        If dtp IsNot Nothing Then
                            ' A DateTimePicker cannot be empty, so a Nothing or DBNull EditValue
                            ' leaves the last date shown, where the DevExpress date editor shows a
                            ' blank field.
                            If TypeOf value Is Date Then dtp.Value = CDate(value)
                        Else
                            host.Control.Text = If(value Is Nothing OrElse TypeOf value Is DBNull, "", value.ToString())
                        End If
                    Next
                Finally
                    _setting = False
                End Try
                RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Private Sub Changed(v As Object)
            If _setting Then Return
            _editValue = v
            RaiseEvent EditValueChanged(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Function MakeToolStripItem() As ToolStripItem
            Dim combo = TryCast(Edit, DevExpress.XtraEditors.Repository.RepositoryItemComboBox)
            If combo IsNot Nothing Then
                Dim cb As New ToolStripComboBox With {.Width = EditWidth}
                For Each i In combo.Items
                    cb.Items.Add(i)
                Next
                AddHandler combo.Items.Changed, Sub()
                                                    cb.Items.Clear()
                                                    For Each i In combo.Items
                                                        cb.Items.Add(i)
                                                    Next
                                                End Sub
                If _editValue IsNot Nothing Then cb.Text = _editValue.ToString()
                AddHandler cb.TextChanged, Sub() Changed(cb.Text)
                Return cb
            End If
            If TypeOf Edit Is DevExpress.XtraEditors.Repository.RepositoryItemDateEdit Then
                Dim dtp As New DateTimePicker With {.Format = DateTimePickerFormat.Short, .Width = EditWidth}
                If TypeOf _editValue Is Date Then dtp.Value = CDate(_editValue)
                AddHandler dtp.ValueChanged, Sub() Changed(dtp.Value.Date)
                Return New ToolStripControlHost(dtp)
            End If
            ' Any other Edit, such as a spin or check editor, is shown here as a plain text box,
            ' where DevExpress shows that editor itself.
            Dim tb As New ToolStripTextBox With {.Width = EditWidth}
            If _editValue IsNot Nothing Then tb.Text = _editValue.ToString()
            AddHandler tb.TextChanged, Sub() Changed(tb.Text)
            Return tb
        End Function
    End Class

    Public Class SkinDropDownButtonItem
        Inherits BarItem
    End Class

    Public Class SkinPaletteDropDownButtonItem
        Inherits BarItem
    End Class

    ''' <summary>A toolbar of a BarManager, shown as a ToolStrip on the manager's form.</summary>
    Public Class Bar
        Public Sub New()
            ItemLinks = New BarItemLinkCollection()
            LinksPersistInfo = New LinksInfo(ItemLinks)
        End Sub
        Public Property BarName As String
        Public Property DockCol As Integer
        Public Property DockRow As Integer
        Public Property DockStyle As BarDockStyle
        Public Property Text As String
        Public Property Manager As BarManager
        Public ReadOnly Property ItemLinks As BarItemLinkCollection
        Public ReadOnly Property LinksPersistInfo As LinksInfo
        Public Property ToolStrip As ToolStrip
    End Class

    Public Class BarItems
        Inherits List(Of BarItem)
        Private ReadOnly _manager As BarManager
        Friend Sub New(manager As BarManager)
            _manager = manager
        End Sub
        Public Overloads Sub Add(item As BarItem)
            item.Manager = _manager
            MyBase.Add(item)
        End Sub
        Public Overloads Sub AddRange(items As BarItem())
            For Each i In items
                Add(i)
            Next
        End Sub
    End Class

    Public Class BarDockControls
        Inherits List(Of BarDockControl)
    End Class

    Public Class Bars
        Inherits List(Of Bar)
        Public Overloads Sub AddRange(bars As Bar())
            MyBase.AddRange(bars)
        End Sub
    End Class

    ''' <summary>Holds the bar items of a form; its bars are shown as ToolStrips on Form when it is initialised.</summary>
    Public Class BarManager
        Inherits Component
        Implements ISupportInitialize

        Public Sub New()
            Items = New BarItems(Me)
        End Sub
        Public Sub New(container As IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public ReadOnly Property Items As BarItems
        Public ReadOnly Property Bars As New Bars
        Public ReadOnly Property DockControls As New BarDockControls
        Public Property Form As Control
        Public Property MaxItemId As Integer
        Public Property MainMenu As Bar
        Public Property StatusBar As Bar
        Public Property Images As Object
        Public Property LargeImages As Object

        Public Event ItemClick As ItemClickEventHandler

        Friend Sub RaiseItemClick(e As ItemClickEventArgs)
            RaiseEvent ItemClick(Me, e)
        End Sub

        ''' <summary>Adds a ToolStrip for each bar to Form.</summary>
        Public Sub ShowBars()
            If Form Is Nothing Then Return
            For Each b In Bars
                If b.ToolStrip IsNot Nothing Then Continue For
                Dim ts As New ToolStrip With {.Name = b.BarName, .Text = b.Text}
                ts.Items.AddRange(b.ItemLinks.CreateToolStripItems().ToArray())
                ' Only Bottom docks at the bottom; Left, Right, None and Standalone bars go to the
                ' top, and DockRow and DockCol are ignored, where DevExpress places each bar on
                ' its named side, row and column.
                ts.Dock = If(b.DockStyle = BarDockStyle.Bottom, DockStyle.Bottom, DockStyle.Top)
                b.ToolStrip = ts
                Form.Controls.Add(ts)
            Next
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ' DevExpress docks bars inside BarDockControls; here each bar becomes a ToolStrip
            ' added straight to Form, and DockControls is never used.
            ShowBars()
        End Sub
    End Class

    ''' <summary>The docking area of a manager's bars (an empty control here).</summary>
    Public Class BarDockControl
        Inherits Control
        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        End Sub
        Public Property Manager As BarManager
    End Class

    ''' <summary>A context menu (ContextMenuStrip) listing its links.</summary>
    Public Class PopupMenu
        Inherits Component
        Implements ISupportInitialize

        Public Sub New()
            ItemLinks = New BarItemLinkCollection()
            LinksPersistInfo = New LinksInfo(ItemLinks)
        End Sub
        Public Sub New(container As IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public ReadOnly Property ItemLinks As BarItemLinkCollection
        Public ReadOnly Property LinksPersistInfo As LinksInfo
        Public Property Manager As BarManager
        Public Property Ribbon As DevExpress.XtraBars.Ribbon.RibbonControl
        Public Property Name As String
        ''' <summary>The menu last shown (Nothing before ShowPopup).</summary>
        Public Property Menu As ContextMenuStrip

        Public Sub ShowPopup(screenPoint As Point)
            Menu?.Dispose()
            Menu = New ContextMenuStrip
            Menu.Items.AddRange(ItemLinks.CreateToolStripItems().ToArray())
            Menu.Show(screenPoint)
        End Sub

        Public Sub HidePopup()
            Menu?.Close()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
