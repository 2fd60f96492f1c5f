' Stand-in for the Janus GridEX EditBox (a text box with a button), on the Windows Forms TextBox.
' The button settings are stored only.
Namespace Janus.Windows.GridEX.EditControls

    Public Enum EditButtonStyle
        Image
    End Enum

    Public Class EditBox
        Inherits TextBox

        Public Shadows Property BorderStyle As Janus.Windows.GridEX.BorderStyle
        Public Property ButtonImage As Image
        Public Property ButtonStyle As EditButtonStyle
    End Class

End Namespace
