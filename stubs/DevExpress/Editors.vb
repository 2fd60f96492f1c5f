' Stand-in for the DevExpress editors (DevExpress.XtraEditors and its Controls, Drawing and ViewInfo
' namespaces): forms, text and button editors, buttons, tiles, built on Windows Forms controls.

Namespace DevExpress.XtraEditors

    Public Enum FormBorderEffect
        [Default]
        None
        Shadow
        Glow
    End Enum

    Public Enum ImageAlignToText
        None
        LeftCenter
        TopCenter
        RightCenter
        BottomCenter
    End Enum

    Public Class FormIconOptions
        Private ReadOnly _form As Form
        Friend Sub New(form As Form)
            _form = form
        End Sub
        Private _icon As Icon
        Public Property Icon As Icon
            Get
                Return _icon
            End Get
            Set(value As Icon)
                _icon = value
                If value IsNot Nothing Then _form.Icon = value
            End Set
        End Property
        ''' <summary>
        ''' Image and ShowIcon are only stored here and do not touch the form's icon. In DevExpress
        ''' they set the form's icon image and whether it is shown.
        ''' </summary>
        Public Property Image As Image
        Public Property ShowIcon As Boolean = True
    End Class

    ''' <summary>A Windows Forms Form with the skin settings stored.</summary>
    Public Class XtraForm
        Inherits Form
        Public Sub New()
            IconOptions = New FormIconOptions(Me)
        End Sub
        Public ReadOnly Property Appearance As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property IconOptions As FormIconOptions
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
    End Class

    Public Class XtraUserControl
        Inherits UserControl
        Public ReadOnly Property Appearance As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
    End Class

    Public Class BaseControl
        Inherits Control
        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        End Sub
        Public Property ToolTip As String
        Public Property SuperTip As DevExpress.Utils.SuperToolTip
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Public Property MenuManager As Object
    End Class

    Public Class BaseStyleControl
        Inherits BaseControl
        Public ReadOnly Property Appearance As New DevExpress.Utils.AppearanceObject
    End Class

    ''' <summary>An editor: EditValue, EditValueChanged, Properties (its repository item).</summary>
    Public Class BaseEdit
        Inherits BaseControl

        Private _properties As DevExpress.XtraEditors.Repository.RepositoryItem
        Private _editValue As Object

        Public ReadOnly Property Properties As DevExpress.XtraEditors.Repository.RepositoryItem
            Get
                If _properties Is Nothing Then
                    _properties = CreateProperties()
                    _properties.OwnerEdit = Me
                End If
                Return _properties
            End Get
        End Property

        Protected Overridable Function CreateProperties() As DevExpress.XtraEditors.Repository.RepositoryItem
            Return New DevExpress.XtraEditors.Repository.RepositoryItem()
        End Function

        Public Event EditValueChanged As EventHandler
        ''' <summary>
        ''' EditValueChanging is declared but never raised in this stub, so a handler can neither
        ''' see nor cancel a coming change. DevExpress raises it before each EditValue change and
        ''' drops the change when the handler sets Cancel.
        ''' </summary>
        Public Event EditValueChanging As DevExpress.XtraEditors.Controls.ChangingEventHandler

        Public Overridable Property EditValue As Object
            Get
                Return _editValue
            End Get
            Set(value As Object)
                If Object.Equals(_editValue, value) Then Return
                _editValue = value
                OnEditValueChanged()
            End Set
        End Property

        Protected Overridable Sub OnEditValueChanged()
            RaiseEvent EditValueChanged(Me, EventArgs.Empty)
        End Sub

        Public Overridable Property [ReadOnly] As Boolean

        ''' <summary>Called when the repository item changes, so the control shows it.</summary>
        Protected Friend Overridable Sub OnPropertiesChanged()
        End Sub

        ''' <summary>Passes the inner control's input events on as this control's.</summary>
        Protected Sub Forward(inner As Control)
            AddHandler inner.Click, Sub(s, e) OnClick(e)
            AddHandler inner.DoubleClick, Sub(s, e) OnDoubleClick(e)
            AddHandler inner.MouseDown, Sub(s, e) OnMouseDown(e)
            AddHandler inner.MouseUp, Sub(s, e) OnMouseUp(e)
            AddHandler inner.KeyDown, Sub(s, e) OnKeyDown(e)
            AddHandler inner.KeyUp, Sub(s, e) OnKeyUp(e)
            AddHandler inner.KeyPress, Sub(s, e) OnKeyPress(e)
            AddHandler inner.LostFocus, Sub(s, e) OnLostFocus(e)
            AddHandler inner.Leave, Sub(s, e) OnLeave(e)
        End Sub
    End Class

    ''' <summary>A text editor on a TextBox.</summary>
    Public Class TextEdit
        Inherits BaseEdit

        Protected ReadOnly Box As New TextBox
        Private _settingText As Boolean

        Public Sub New()
            Box.Dock = DockStyle.Fill
            Box.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Controls.Add(Box)
            Size = New Size(100, 20)
            Forward(Box)
            AddHandler Box.TextChanged, AddressOf Box_TextChanged
        End Sub

        Protected Overrides Function CreateProperties() As DevExpress.XtraEditors.Repository.RepositoryItem
            Return New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        End Function

        Public Shadows ReadOnly Property Properties As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
            Get
                Return CType(MyBase.Properties, DevExpress.XtraEditors.Repository.RepositoryItemTextEdit)
            End Get
        End Property

        Private Sub Box_TextChanged(sender As Object, e As EventArgs)
            OnTextChanged(e)
            If Not _settingText Then OnEditValueChanged()
        End Sub

        Public Overrides Property Text As String
            Get
                Return Box.Text
            End Get
            Set(value As String)
                Box.Text = If(value, "")
            End Set
        End Property

        ''' <summary>The text; setting Nothing or DBNull empties it.</summary>
        Public Overrides Property EditValue As Object
            Get
                ' Reading gives back the box's text as a String rather than the object that was
                ' set. Assigning 5 with a "0.00" DisplayFormat reads back "5.00" with the current
                ' culture's separator. DevExpress keeps the assigned value in EditValue and
                ' formats only the shown text.
                Return Box.Text
            End Get
            Set(value As Object)
                If value Is Nothing OrElse TypeOf value Is DBNull Then
                    Box.Text = ""
                Else
                    Dim f = Properties.DisplayFormat.NetFormat
                    If f <> "" AndAlso TypeOf value Is IFormattable Then
                        Box.Text = CType(value, IFormattable).ToString(f, Nothing)
                    Else
                        Box.Text = value.ToString()
                    End If
                End If
            End Set
        End Property

        Public Overrides Property [ReadOnly] As Boolean
            Get
                Return Box.ReadOnly
            End Get
            Set(value As Boolean)
                Box.ReadOnly = value
            End Set
        End Property

        Public Overridable Sub SelectAll()
            Box.SelectAll()
        End Sub

        Public Overrides Property BackColor As Color
            Get
                Return Box.BackColor
            End Get
            Set(value As Color)
                If value.A < 255 Then MyBase.BackColor = value Else Box.BackColor = value
            End Set
        End Property

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            Box.Focus()
        End Sub

        Protected Friend Overrides Sub OnPropertiesChanged()
            Dim p = Properties
            Box.MaxLength = If(p.MaxLength > 0, p.MaxLength, 32767)
            If p.ReadOnly Then Box.ReadOnly = True
            If p.Appearance.BackColor.A = 255 Then Box.BackColor = p.Appearance.BackColor
        End Sub
    End Class

    ''' <summary>A text editor with buttons on its right; a click raises ButtonClick.</summary>
    Public Class ButtonEdit
        Inherits TextEdit

        Private ReadOnly _buttons As New List(Of Button)
        Private _hideText As Boolean

        Public Sub New()
            Box.Dock = DockStyle.None
        End Sub

        ''' <summary>Buttons at the right end, the text box in the rest.</summary>
        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            If _buttons Is Nothing Then Return
            Dim x = ClientSize.Width
            For i = _buttons.Count - 1 To 0 Step -1
                ' Every visible button sits at the right end and is 22 pixels wide, or an equal
                ' share of the width when the text is hidden. EditorButton.IsLeft and
                ' EditorButton.Width are ignored, unlike DevExpress, which puts IsLeft buttons on
                ' the left and honours a positive Width.
                Dim w = If(_hideText, ClientSize.Width \ _buttons.Count, 22)
                _buttons(i).SetBounds(x - w, 0, w, ClientSize.Height)
                x -= w
            Next
            Box.SetBounds(0, 0, Math.Max(0, x), ClientSize.Height)
            Box.Visible = Not _hideText
        End Sub

        Protected Overrides Function CreateProperties() As DevExpress.XtraEditors.Repository.RepositoryItem
            Return New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        End Function

        Public Shadows ReadOnly Property Properties As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
            Get
                Return CType(MyBase.Properties, DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit)
            End Get
        End Property

        Public Event ButtonClick As DevExpress.XtraEditors.Controls.ButtonPressedEventHandler

        ''' <summary>Clicks the editor button at index (what a user's click on it does).</summary>
        Public Sub PerformButtonClick(Optional index As Integer = 0)
            OnButtonClick(Properties.Buttons(index))
        End Sub

        Protected Overridable Sub OnButtonClick(button As DevExpress.XtraEditors.Controls.EditorButton)
            Dim e As New DevExpress.XtraEditors.Controls.ButtonPressedEventArgs(button)
            RaiseEvent ButtonClick(Me, e)
            Properties.RaiseButtonClick(Me, e)
        End Sub

        Protected Friend Overrides Sub OnPropertiesChanged()
            MyBase.OnPropertiesChanged()
            Dim p = Properties
            Box.ReadOnly = p.ReadOnly OrElse p.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
            _hideText = p.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            For Each old In _buttons
                Controls.Remove(old)
                old.Dispose()
            Next
            _buttons.Clear()
            For Each b In p.Buttons
                If Not b.Visible Then Continue For
                Dim eb = b
                Dim btn As New Button With {.Width = 22, .Margin = Padding.Empty, .Name = "Button" & _buttons.Count,
                    .Text = eb.DisplayText, .Enabled = eb.Enabled, .FlatStyle = FlatStyle.Flat}
                If eb.ImageOptions.Image IsNot Nothing Then btn.Image = eb.ImageOptions.Image : btn.Text = ""
                AddHandler btn.Click, Sub() OnButtonClick(eb)
                _buttons.Add(btn)
                Controls.Add(btn)
            Next
            PerformLayout()
        End Sub
    End Class

    ''' <summary>A picture editor on a PictureBox.</summary>
    Public Class PictureEdit
        Inherits BaseEdit
        Private ReadOnly _box As New PictureBox With {.Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.Zoom}
        Public Sub New()
            Controls.Add(_box)
            Forward(_box)
        End Sub
        Protected Overrides Function CreateProperties() As DevExpress.XtraEditors.Repository.RepositoryItem
            Return New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit()
        End Function
        Public Shadows ReadOnly Property Properties As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
            Get
                Return CType(MyBase.Properties, DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit)
            End Get
        End Property
        Public Property Image As Image
            Get
                Return _box.Image
            End Get
            Set(value As Image)
                EditValue = value
            End Set
        End Property
        Protected Overrides Sub OnEditValueChanged()
            _box.Image = TryCast(MyBase.EditValue, Image)
            If _box.Image Is Nothing AndAlso TypeOf MyBase.EditValue Is Byte() Then
                Try
                    _box.Image = Image.FromStream(New System.IO.MemoryStream(CType(MyBase.EditValue, Byte())))
                Catch
                End Try
            End If
            MyBase.OnEditValueChanged()
        End Sub
    End Class

    ''' <summary>A zoom slider on a TrackBar.</summary>
    Public Class ZoomTrackBarControl
        Inherits BaseEdit
        Implements ISupportInitialize
        Private ReadOnly _bar As New TrackBar With {.Dock = DockStyle.Fill, .TickStyle = TickStyle.None, .Maximum = 100}
        Public Sub New()
            Controls.Add(_bar)
            Forward(_bar)
            AddHandler _bar.ValueChanged, Sub() MyBase.EditValue = _bar.Value
        End Sub
        Protected Overrides Function CreateProperties() As DevExpress.XtraEditors.Repository.RepositoryItem
            Return New DevExpress.XtraEditors.Repository.RepositoryItemZoomTrackBar()
        End Function
        Public Shadows ReadOnly Property Properties As DevExpress.XtraEditors.Repository.RepositoryItemZoomTrackBar
            Get
                Return CType(MyBase.Properties, DevExpress.XtraEditors.Repository.RepositoryItemZoomTrackBar)
            End Get
        End Property
        Public Property Value As Integer
            Get
                Return _bar.Value
            End Get
            Set(value As Integer)
                If value > _bar.Maximum Then _bar.Maximum = value
                _bar.Value = Math.Max(_bar.Minimum, value)
            End Set
        End Property
        Public Overrides Property EditValue As Object
            Get
                Return _bar.Value
            End Get
            Set(value As Object)
                Me.Value = CInt(value)
            End Set
        End Property
        Protected Friend Overrides Sub OnPropertiesChanged()
            _bar.Maximum = Math.Max(_bar.Minimum + 1, Properties.Maximum)
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class SimpleButtonImageOptions
        Private ReadOnly _button As Button
        Friend Sub New(button As Button)
            _button = button
        End Sub
        Public Property Image As Image
            Get
                Return _button.Image
            End Get
            Set(value As Image)
                _button.Image = value
            End Set
        End Property
        Public Property ImageList As ImageList
            Get
                Return _button.ImageList
            End Get
            Set(value As ImageList)
                _button.ImageList = value
            End Set
        End Property
        Public Property ImageIndex As Integer
            Get
                Return _button.ImageIndex
            End Get
            Set(value As Integer)
                _button.ImageIndex = value
            End Set
        End Property
        ''' <summary>
        ''' SvgImage, ImageToTextAlignment and Location are only stored and never reach the
        ''' underlying Button, so an SVG image does not show. DevExpress draws it and places the
        ''' image as these settings say.
        ''' </summary>
        Public Property SvgImage As DevExpress.Utils.Svg.SvgImage
        Public Property ImageToTextAlignment As ImageAlignToText
        Public Property Location As ImageAlignToText
    End Class

    ''' <summary>Button base on the Windows Forms Button (so AcceptButton, DialogResult work).</summary>
    Public Class BaseButton
        Inherits Button
        Public Property ToolTip As String
        Public Property SuperTip As DevExpress.Utils.SuperToolTip
        Public ReadOnly Property Appearance As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
    End Class

    Public Class SimpleButton
        Inherits BaseButton
        Public Sub New()
            ImageOptions = New SimpleButtonImageOptions(Me)
            TextImageRelation = TextImageRelation.ImageBeforeText
        End Sub
        Public ReadOnly Property ImageOptions As SimpleButtonImageOptions

        ''' <summary>An undocked button shows over its siblings: the designer adds a grid filling the page first (frmFatturadev's DDT page).</summary>
        Protected Overrides Sub OnParentChanged(e As EventArgs)
            MyBase.OnParentChanged(e)
            If Parent IsNot Nothing AndAlso Dock = DockStyle.None Then BringToFront()
        End Sub
    End Class

    '--- tiles -------------------------------------------------------------------------------------

    Public Enum TileItemContentAlignment
        [Default]
        TopLeft
        TopCenter
        TopRight
        MiddleLeft
        MiddleCenter
        MiddleRight
        BottomLeft
        BottomCenter
        BottomRight
        Manual
    End Enum

    Public Enum TileItemImageScaleMode
        [Default]
        NoScale
        Stretch
        Squeeze
        ZoomInside
        ZoomOutside
    End Enum

    Public Enum TileItemSize
        [Default]
        Small
        Medium
        Wide
        Large
    End Enum

    Public Class TileItemAppearances
        Inherits DevExpress.Utils.StateAppearances
    End Class

    Public Class TileItemImageOptions
        Public Property Image As Image
        Public Property ImageAlignment As TileItemContentAlignment
        Public Property ImageScaleMode As TileItemImageScaleMode
        Public Property SvgImage As DevExpress.Utils.Svg.SvgImage
    End Class

    Public Class TileItemElement
        Public ReadOnly Property Appearance As New TileItemAppearances
        Public ReadOnly Property ImageOptions As New TileItemImageOptions
        Public Property MaxWidth As Integer
        Public Property Text As String
        Public Property TextAlignment As TileItemContentAlignment
        Public Property TextLocation As Point
    End Class

    Public Class TileItemElementCollection
        Inherits List(Of TileItemElement)
    End Class

    Public Class TileItemEventArgs
        Inherits EventArgs
        Public Sub New(item As TileItem)
            Me.Item = item
        End Sub
        Public ReadOnly Property Item As TileItem
    End Class

    Public Delegate Sub TileItemClickEventHandler(sender As Object, e As TileItemEventArgs)

    ''' <summary>A tile: shown as a button with the texts of its elements; a click raises ItemClick.</summary>
    Public Class TileItem
        Public ReadOnly Property AppearanceItem As New TileItemAppearances
        Public ReadOnly Property Elements As New TileItemElementCollection
        Public Property Id As Integer
        Public Property ItemSize As TileItemSize
        Public Property Name As String
        Public Property Tag As Object
        Public Property Text As String
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
        Public Property SuperTip As DevExpress.Utils.SuperToolTip
        Public Event ItemClick As TileItemClickEventHandler

        Public ReadOnly Property Caption As String
            Get
                If Not String.IsNullOrEmpty(Text) Then Return Text
                Return String.Join(" ", Elements.Select(Function(el) el.Text).Where(Function(t) Not String.IsNullOrEmpty(t)))
            End Get
        End Property

        ''' <summary>Clicks the tile.</summary>
        Public Sub PerformClick()
            RaiseEvent ItemClick(Me, New TileItemEventArgs(Me))
        End Sub
    End Class

    Public Class TileItemCollection
        Inherits List(Of TileItem)
    End Class

    Public Class TileGroup
        Public ReadOnly Property Items As New TileItemCollection
        Public Property Name As String
        Public Property Text As String
    End Class

    Public Class TileGroupCollection
        Inherits List(Of TileGroup)
    End Class

    ''' <summary>Tiles laid out as buttons in a flow panel (built when the control is created).</summary>
    Public Class TileControl
        Inherits BaseControl
        Private ReadOnly _panel As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True}
        Public Sub New()
            Controls.Add(_panel)
        End Sub
        Public Property AllowItemHover As Boolean
        Public ReadOnly Property AppearanceText As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property Groups As New TileGroupCollection
        Public Property IndentBetweenGroups As Integer
        Public Property MaxId As Integer
        Public Property ShowText As Boolean

        ''' <summary>
        ''' Tiles are built once, when the handle is created. Changes to Groups or their items after
        ''' that show only if BuildTiles is called again. DevExpress's TileControl updates its
        ''' display when its tiles change.
        ''' </summary>
        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            BuildTiles()
        End Sub

        ''' <summary>Rebuilds the tile buttons from Groups.</summary>
        Public Sub BuildTiles()
            _panel.Controls.Clear()
            For Each g In Groups
                For Each it In g.Items
                    Dim item = it
                    If Not item.Visible Then Continue For
                    Dim b As New Button With {.Text = item.Caption, .Name = item.Name, .Enabled = item.Enabled,
                        .Size = If(item.ItemSize = TileItemSize.Wide, New Size(240, 110), New Size(110, 110))}
                    If item.AppearanceItem.Normal.BackColor <> Color.Empty Then b.BackColor = item.AppearanceItem.Normal.BackColor
                    If item.AppearanceItem.Normal.ForeColor <> Color.Empty Then b.ForeColor = item.AppearanceItem.Normal.ForeColor
                    Dim img = item.Elements.Select(Function(el) el.ImageOptions.Image).FirstOrDefault(Function(i) i IsNot Nothing)
                    If img IsNot Nothing Then b.Image = img : b.TextImageRelation = TextImageRelation.ImageAboveText
                    AddHandler b.Click, Sub() item.PerformClick()
                    _panel.Controls.Add(b)
                Next
            Next
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Controls

    Public Enum BorderStyles
        [Default]
        NoBorder
        Simple
        Flat
        HotFlat
        UltraFlat
        Style3D
        Office2003
    End Enum

    Public Enum ButtonPredefines
        Glyph
        Close
        Right
        Left
        Up
        Down
        Ellipsis
        Combo
        Clear
        Plus
        Minus
        Delete
        OK
        Search
        DropDown
    End Enum

    Public Enum CameraMenuItemVisibility
        Auto
        Always
        Never
    End Enum

    Public Enum PictureSizeMode
        Clip
        Stretch
        Zoom
        Squeeze
    End Enum

    Public Enum StyleIndeterminate
        Grayed
        Unchecked
        Checked
    End Enum

    Public Enum TextEditStyles
        Standard
        DisableTextEditor
        HideTextEditor
    End Enum

    Public Class EditorButtonImageOptions
        Public Property AllowGlyphSkinning As DevExpress.Utils.DefaultBoolean
        Public Property Image As Image
        Public Property SvgImage As DevExpress.Utils.Svg.SvgImage
    End Class

    ''' <summary>A button of a button editor.</summary>
    Public Class EditorButton
        Public Sub New()
            Me.New(ButtonPredefines.Ellipsis)
        End Sub
        Public Sub New(kind As ButtonPredefines)
            Me.Kind = kind
        End Sub
        Public Sub New(kind As ButtonPredefines, caption As String, width As Integer, enabled As Boolean, visible As Boolean,
                       isLeft As Boolean, imageOptions As EditorButtonImageOptions, shortcut As DevExpress.Utils.KeyShortcut,
                       appearance As DevExpress.Utils.AppearanceObject, appearanceHovered As DevExpress.Utils.AppearanceObject,
                       appearancePressed As DevExpress.Utils.AppearanceObject, appearanceDisabled As DevExpress.Utils.AppearanceObject,
                       toolTip As String, tag As Object, superTip As DevExpress.Utils.SuperToolTip, toolTipAnchor As DevExpress.Utils.ToolTipAnchor)
            ' The shortcut, the four appearances, superTip and toolTipAnchor arguments are
            ' accepted but dropped by this stub, while DevExpress keeps them on the button.
            Me.Kind = kind
            Me.Caption = caption
            Me.Width = width
            Me.Enabled = enabled
            Me.Visible = visible
            Me.IsLeft = isLeft
            If imageOptions IsNot Nothing Then Me.ImageOptions = imageOptions
            Me.ToolTip = toolTip
            Me.Tag = tag
        End Sub
        Public Property Kind As ButtonPredefines
        Public Property Caption As String = ""
        Public Property Width As Integer = -1
        Public Property Enabled As Boolean = True
        Public Property Visible As Boolean = True
        Public Property IsLeft As Boolean
        Public Property ImageOptions As New EditorButtonImageOptions
        Public Property ToolTip As String
        Public Property Tag As Object
        Public ReadOnly Property Index As Integer
            Get
                Return If(Collection Is Nothing, -1, Collection.IndexOf(Me))
            End Get
        End Property
        Friend Collection As EditorButtonCollection

        ''' <summary>What the button shows when it has no image.</summary>
        Friend ReadOnly Property DisplayText As String
            Get
                If Not String.IsNullOrEmpty(Caption) Then Return Caption
                ' Predefined kinds show these plain characters on a flat Windows Forms button,
                ' unlike DevExpress, which paints a skinned glyph for each kind.
                Select Case Kind
                    Case ButtonPredefines.Combo, ButtonPredefines.DropDown, ButtonPredefines.Down : Return "v"
                    Case ButtonPredefines.Clear, ButtonPredefines.Delete, ButtonPredefines.Close : Return "x"
                    Case ButtonPredefines.Plus : Return "+"
                    Case ButtonPredefines.Minus : Return "-"
                    Case ButtonPredefines.OK : Return "OK"
                    Case Else : Return "..."
                End Select
            End Get
        End Property
    End Class

    Public Class EditorButtonCollection
        Inherits System.Collections.ObjectModel.Collection(Of EditorButton)
        Friend Owner As DevExpress.XtraEditors.Repository.RepositoryItem
        Public Sub AddRange(buttons As EditorButton())
            For Each b In buttons
                Add(b)
            Next
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As EditorButton)
            item.Collection = Me
            MyBase.InsertItem(index, item)
            Owner?.OnChanged()
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            Owner?.OnChanged()
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            Owner?.OnChanged()
        End Sub
    End Class

    Public Class ButtonPressedEventArgs
        Inherits EventArgs
        Public Sub New(button As EditorButton)
            Me.Button = button
        End Sub
        Public ReadOnly Property Button As EditorButton
    End Class

    Public Delegate Sub ButtonPressedEventHandler(sender As Object, e As ButtonPressedEventArgs)

    Public Class ChangingEventArgs
        Inherits CancelEventArgs
        Public Sub New(oldValue As Object, newValue As Object)
            Me.OldValue = oldValue
            Me.NewValue = newValue
        End Sub
        Public ReadOnly Property OldValue As Object
        Public Property NewValue As Object
    End Class

    Public Delegate Sub ChangingEventHandler(sender As Object, e As ChangingEventArgs)

    Public Class CloseUpEventArgs
        Inherits EventArgs
        Public Sub New(value As Object)
            Me.Value = value
        End Sub
        Public Property Value As Object
        Public Property AcceptValue As Boolean = True
    End Class

    ''' <summary>An item of a combo box: a value.</summary>
    Public Class ComboBoxItem
        Public Sub New(value As Object)
            Me.Value = value
        End Sub
        Public Property Value As Object
        Public Overrides Function ToString() As String
            Return If(Value Is Nothing, "", Value.ToString())
        End Function
    End Class

    ''' <summary>An item with a shown description and a value.</summary>
    Public Class ImageComboBoxItem
        Inherits ComboBoxItem
        Public Sub New(description As String, value As Object, imageIndex As Integer)
            MyBase.New(value)
            Me.Description = description
            Me.ImageIndex = imageIndex
        End Sub
        Public Property Description As String
        Public Property ImageIndex As Integer
        Public Overrides Function ToString() As String
            Return If(Description, "")
        End Function
    End Class

    ''' <summary>Items of a combo box (strings or ComboBoxItem); changes notify the owner.</summary>
    Public Class ComboBoxItemCollection
        Inherits System.Collections.ObjectModel.Collection(Of Object)
        Public Event Changed As EventHandler
        Public Sub AddRange(items As Object())
            For Each i In items
                Add(i)
            Next
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As Object)
            MyBase.InsertItem(index, item)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub SetItem(index As Integer, item As Object)
            MyBase.SetItem(index, item)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Drawing
    ''' <summary>The editor button found under a point.</summary>
    Public Class EditorButtonObjectInfoArgs
        Public Sub New(button As DevExpress.XtraEditors.Controls.EditorButton, bounds As Rectangle)
            Me.Button = button
            Me.Bounds = bounds
        End Sub
        Public ReadOnly Property Button As DevExpress.XtraEditors.Controls.EditorButton
        Public ReadOnly Property Bounds As Rectangle
    End Class
End Namespace

Namespace DevExpress.XtraEditors.ViewInfo
    Public Class BaseEditViewInfo
        Public Sub New(item As DevExpress.XtraEditors.Repository.RepositoryItem, bounds As Rectangle)
            Me.Item = item
            Me.Bounds = bounds
        End Sub
        Public ReadOnly Property Item As DevExpress.XtraEditors.Repository.RepositoryItem
        ''' <summary>The cell value area, relative to the cell itself (origin 0,0).</summary>
        Public ReadOnly Property Bounds As Rectangle
    End Class

    ''' <summary>Where a button editor's buttons lie: at its right end, each as wide as the cell is high (min 20).</summary>
    Public Class ButtonEditViewInfo
        Inherits BaseEditViewInfo
        Public Sub New(item As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit, bounds As Rectangle)
            MyBase.New(item, bounds)
        End Sub

        ''' <summary>The button under a point relative to the cell value area, or Nothing.</summary>
        Public Function ButtonInfoByPoint(pt As Point) As DevExpress.XtraEditors.Drawing.EditorButtonObjectInfoArgs
            Dim ri = CType(Item, DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit)
            Dim visible = ri.Buttons.Where(Function(b) b.Visible).ToList()
            If visible.Count = 0 Then Return Nothing
            Dim hideText = ri.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            Dim w = If(hideText, Bounds.Width \ visible.Count, Math.Max(20, Bounds.Height))
            Dim right = Bounds.Width
            ' This hit test also ignores IsLeft and Width and assumes all visible buttons sit at
            ' the right edge. DevExpress computes button bounds from each button's side and width.
            For i = visible.Count - 1 To 0 Step -1
                Dim r As New Rectangle(right - w, 0, w, Bounds.Height)
                If r.Contains(pt) Then Return New DevExpress.XtraEditors.Drawing.EditorButtonObjectInfoArgs(visible(i), r)
                right -= w
            Next
            Return Nothing
        End Function
    End Class
End Namespace
