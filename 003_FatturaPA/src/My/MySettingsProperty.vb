Namespace My

    ' The My.Settings accessor of the program's settings (My/MySettings.Designer.vb).
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Friend Module MySettingsProperty

        ''' <summary>
        ''' Ties F1 help on this property to the "My.Settings" keyword; HideModuleName on the module
        ''' lets callers write My.Settings without naming the module.
        ''' </summary>
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.FatturaPA.My.MySettings
            Get
                ' Every read hands back MySettings.Default instead of building a new object.
                Return Global.FatturaPA.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
