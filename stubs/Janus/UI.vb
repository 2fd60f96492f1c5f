' Stand-in for the Janus.Windows.UI enums shared by the Janus command bars, panels and edit controls.
Namespace Janus.Windows.UI

    Public Enum InheritableBoolean
        [False]
        [True]
    End Enum

    ''' <summary>Look of the controls; stored only.</summary>
    Public Enum VisualStyle
        Office2007
    End Enum

End Namespace
