' Stand-in for the Janus CalendarCombo date picker, on the Windows Forms DateTimePicker (short dates).
Namespace Janus.Windows.CalendarCombo

    Public Enum VisualStyle
        Office2007
    End Enum

    Public Class CalendarCombo
        Inherits DateTimePicker

        Public Sub New()
            Format = DateTimePickerFormat.Short
        End Sub

        Public ReadOnly Property DropDownCalendar As New DropDownCalendar
        Public Property VisualStyle As VisualStyle
    End Class

    ''' <summary>Settings of the calendar that drops down; stored only.</summary>
    Public Class DropDownCalendar
        Public Property VisualStyle As VisualStyle
    End Class

End Namespace
