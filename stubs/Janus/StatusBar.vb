' Stand-in for the Janus status bar (Janus.Windows.UI.StatusBar), on the Windows Forms StatusStrip:
' each panel is shown as a progress bar (the only kind the code makes).
Namespace Janus.Windows.UI.StatusBar

    ''' <summary>
    ''' Each panel owns one ToolStripProgressBar that AddRange puts on the strip; Visible,
    ''' ProgressBarValue and ProgressBarMaxValue write through to it, while AutoSize, BorderColor,
    ''' PanelType and the bar's VisualStyle are only stored.
    ''' </summary>
    Public Enum StatusBarPanelType
        ProgressBar
    End Enum

    Public Class UIStatusBar
        Inherits StatusStrip

        Public Sub New()
            Panels = New UIStatusBarPanelCollection(Me)
        End Sub

        Public ReadOnly Property Panels As UIStatusBarPanelCollection
        Public Property VisualStyle As Janus.Windows.UI.VisualStyle
    End Class

    Public Class UIStatusBarPanelCollection
        Private ReadOnly Bar As UIStatusBar
        Private ReadOnly List As New List(Of UIStatusBarPanel)

        Friend Sub New(bar As UIStatusBar)
            Me.Bar = bar
        End Sub

        Public Sub AddRange(panels As UIStatusBarPanel())
            For Each p In panels
                List.Add(p)
                Bar.Items.Add(p.Item)
            Next
        End Sub

        ''' <summary>The panel with this Key; Nothing when there is none.</summary>
        Default Public ReadOnly Property Item(key As String) As UIStatusBarPanel
            Get
                Return List.Find(Function(p) p.Key = key)
            End Get
        End Property
    End Class

    Public Class UIStatusBarPanel
        Friend ReadOnly Item As New ToolStripProgressBar()
        Private _value As Integer
        Private _maxValue As Integer = 100
        Private _visible As Boolean = True

        Public Property AutoSize As StatusBarPanelAutoSize
        Public Property BorderColor As Color
        Public Property Key As String
        Public Property PanelType As StatusBarPanelType

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                Item.Visible = value
            End Set
        End Property

        ''' <summary>The bar shows the value limited to 0..ProgressBarMaxValue.</summary>
        Public Property ProgressBarValue As Integer
            Get
                Return _value
            End Get
            Set(value As Integer)
                _value = value
                Item.Value = Math.Max(0, Math.Min(value, _maxValue))
            End Set
        End Property

        Public Property ProgressBarMaxValue As Integer
            Get
                Return _maxValue
            End Get
            Set(value As Integer)
                _maxValue = value
                Item.Value = 0
                Item.Maximum = value
                Item.Value = Math.Max(0, Math.Min(_value, value))
            End Set
        End Property
    End Class

End Namespace
