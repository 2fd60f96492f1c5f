' Stand-in for the Janus edit controls (Janus.Windows.EditControls): button, combo box, group box and
' track bar, on the Windows Forms controls of the same kind. Style settings are stored only.
Namespace Janus.Windows.EditControls

    Public Enum ComboStyle
        DropDownList
    End Enum

    Public Enum FrameStyle
        None
    End Enum

    Public Class UIButton
        Inherits Button

        Public Property ToolTipText As String
        Public Property VisualStyle As Janus.Windows.UI.VisualStyle
    End Class

    Public Class UIComboBox
        Inherits ComboBox

        Private _comboStyle As ComboStyle

        ''' <summary>DropDownList: the text can only be one of the items.</summary>
        Public Property ComboStyle As ComboStyle
            Get
                Return _comboStyle
            End Get
            Set(value As ComboStyle)
                _comboStyle = value
                DropDownStyle = ComboBoxStyle.DropDownList
            End Set
        End Property

        Public Property VisualStyle As Janus.Windows.UI.VisualStyle
    End Class

    Public Class UIGroupBox
        Inherits Panel
        Implements ISupportInitialize

        Public Property FrameStyle As FrameStyle
        Public Property VisualStyle As Janus.Windows.UI.Dock.PanelVisualStyle

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class UITrackBar
        Inherits TrackBar
    End Class

End Namespace
