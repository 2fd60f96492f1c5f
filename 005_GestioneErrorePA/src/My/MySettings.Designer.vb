Namespace My

    ''' <summary>
    ''' The part's settings: the address of the error service. The host program's app.config may
    ''' set it (section GestioneErrorePA.My.MySettings); the default is the local stand-in server.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:8765/ServizioErroriZallaFen.asmx")>
        Public ReadOnly Property GestioneErrorePA_ServizioErroriZallafen_ServizioErroriZallaFen() As String
            Get
                Return CType(Me("GestioneErrorePA_ServizioErroriZallafen_ServizioErroriZallaFen"), String)
            End Get
        End Property
    End Class

End Namespace
