' Stand-in for the Janus command bars (Janus.Windows.UI.CommandBars), on ToolStrip and
' ContextMenuStrip. The manager holds the commands; a bar or context menu holds entries that name a
' command by Key and shows it (text, tooltip, image from the manager's ImageList, sub-commands as a
' drop-down, a hosted control, a label or a separator). Clicking an entry raises the manager's
' CommandClick with that command. Style settings are stored only.
Namespace Janus.Windows.UI.CommandBars

    Public Enum CommandBarType
        Menu
    End Enum

    Public Enum CommandStyle
        TextImage
    End Enum

    Public Enum CommandType
        ''' <summary>An ordinary command (the default).</summary>
        Command
        Separator
        DropDownForm
        ControlContainer
        Text
    End Enum

    Public Enum DropDownButtonStyle
        VSSplitButton
    End Enum

    Public Class CommandEventArgs
        Inherits EventArgs

        Public Sub New(command As UICommand)
            Me.Command = command
        End Sub

        Public ReadOnly Property Command As UICommand
    End Class

    Public Class UICommand
        Friend ReadOnly Items As New List(Of ToolStripItem)
        Private _isEnabled As Boolean = True

        Public Sub New(key As String)
            Me.Key = key
        End Sub

        Public Property Key As String
        Public Property Name As String
        Public Property Text As String
        Public Property ToolTipText As String
        Public Property ImageIndex As Integer = -1
        Public Property CommandStyle As CommandStyle
        Public Property CommandType As CommandType
        ''' <summary>The control shown by a ControlContainer command.</summary>
        Public Property Control As Control
        Public Property ControlWidth As Integer
        Public Property DropDownButtonStyle As DropDownButtonStyle
        Public Property Visible As InheritableBoolean = InheritableBoolean.[True]
        ''' <summary>The sub-commands shown in this command's drop-down.</summary>
        Public ReadOnly Property Commands As New UICommandCollection

        ''' <summary>Enables or disables every entry that shows this command.</summary>
        Public Property IsEnabled As Boolean
            Get
                Return _isEnabled
            End Get
            Set(value As Boolean)
                _isEnabled = value
                For Each i In Items
                    i.Enabled = value
                Next
            End Set
        End Property
    End Class

    Public Class UICommandCollection
        Inherits List(Of UICommand)

        ''' <summary>The command with this Key; Nothing when there is none.</summary>
        Default Public Overloads ReadOnly Property Item(key As String) As UICommand
            Get
                Return Find(Function(c) c.Key = key)
            End Get
        End Property
    End Class

    Public Class UICommandManager
        Inherits Component
        Implements ISupportInitialize

        Public Event CommandClick As EventHandler(Of CommandEventArgs)

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public ReadOnly Property Commands As New UICommandCollection
        Public ReadOnly Property CommandBars As New List(Of UICommandBar)
        Public ReadOnly Property ContextMenus As New List(Of UIContextMenu)
        Public ReadOnly Property EditContextMenu As New UIContextMenu
        Public Property ContainerControl As Control
        Public Property Id As Guid
        Public Property ImageList As ImageList
        Public Property TopRebar As UIRebar
        Public Property BottomRebar As UIRebar
        Public Property LeftRebar As UIRebar
        Public Property RightRebar As UIRebar
        Public Property VisualStyle As Janus.Windows.UI.VisualStyle

        ''' <summary>Right-clicking the control opens the menu.</summary>
        Public Sub SetContextMenu(control As Control, menu As UIContextMenu)
            control.ContextMenuStrip = menu
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ' The entry that shows c (an entry of a bar, a menu or a drop-down); what it shows comes from
        ' the manager's command with the same Key, unless c sets it itself.
        Friend Function MakeItem(c As UICommand, inMenu As Boolean) As ToolStripItem
            Dim m As UICommand = If(Commands(c.Key), c)
            Dim type As CommandType = If(c.CommandType <> CommandType.Command, c.CommandType, m.CommandType)
            Dim item As ToolStripItem
            Select Case type
                Case CommandType.Separator
                    Return New ToolStripSeparator()
                Case CommandType.ControlContainer
                    Dim host As New ToolStripControlHost(If(c.Control, m.Control))
                    If c.ControlWidth > 0 Then host.Width = c.ControlWidth
                    item = host
                Case CommandType.Text
                    item = New ToolStripLabel()
                Case Else
                    If m.Commands.Count = 0 Then
                        item = If(inMenu, New ToolStripMenuItem(), CType(New ToolStripButton(), ToolStripItem))
                        AddHandler item.Click, Sub() RaiseEvent CommandClick(Me, New CommandEventArgs(m))
                    Else
                        Dim dropDown As ToolStripDropDownItem
                        If inMenu Then
                            dropDown = New ToolStripMenuItem()
                        ElseIf type = CommandType.DropDownForm Then
                            Dim split As New ToolStripSplitButton()
                            AddHandler split.ButtonClick, Sub() RaiseEvent CommandClick(Me, New CommandEventArgs(m))
                            dropDown = split
                        Else
                            dropDown = New ToolStripDropDownButton()
                        End If
                        For Each child In m.Commands
                            dropDown.DropDownItems.Add(MakeItem(child, True))
                        Next
                        item = dropDown
                    End If
            End Select
            If type <> CommandType.ControlContainer Then item.Text = If(String.IsNullOrEmpty(c.Text), m.Text, c.Text)
            item.ToolTipText = If(String.IsNullOrEmpty(c.ToolTipText), m.ToolTipText, c.ToolTipText)
            Dim image As Integer = If(c.ImageIndex >= 0, c.ImageIndex, m.ImageIndex)
            If ImageList IsNot Nothing AndAlso image >= 0 AndAlso image < ImageList.Images.Count Then item.Image = ImageList.Images(image)
            If c.Visible = InheritableBoolean.[False] OrElse m.Visible = InheritableBoolean.[False] Then item.Visible = False
            item.Enabled = m.IsEnabled
            m.Items.Add(item)
            Return item
        End Function
    End Class

    Public Class UICommandBar
        Inherits ToolStrip
        Implements ISupportInitialize

        Public Sub New()
            MyBase.New(New ToolStripItem() {})
        End Sub

        Public Property CommandBarType As CommandBarType
        Public Property CommandManager As UICommandManager
        Public ReadOnly Property Commands As New UICommandCollection
        Public Property Key As String
        Public Property RowIndex As Integer

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        ''' <summary>Builds the bar's entries from its commands.</summary>
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Items.Clear()
            For Each c In Commands
                Items.Add(CommandManager.MakeItem(c, False))
            Next
        End Sub
    End Class

    Public Class UIContextMenu
        Inherits ContextMenuStrip
        Implements ISupportInitialize

        Public Property CommandManager As UICommandManager
        Public ReadOnly Property Commands As New UICommandCollection
        Public Property Key As String

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        ''' <summary>Builds the menu's entries from its commands.</summary>
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Items.Clear()
            For Each c In Commands
                Items.Add(CommandManager.MakeItem(c, True))
            Next
        End Sub
    End Class

    ''' <summary>The strip along one side of the container that holds command bars (the designer adds them as child controls).</summary>
    Public Class UIRebar
        Inherits Panel
        Implements ISupportInitialize

        Public Property CommandManager As UICommandManager
        Public ReadOnly Property CommandBars As New List(Of UICommandBar)

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
