Namespace My

    ''' <summary>
    ''' The program's settings: the address of the LiveUpdate service (app.config, section
    ''' ElvaRo.My.MySettings); the default is the local stand-in server (stubs/Servizi).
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
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:8765/LiveUpdate/ServizioLiveUpdate.asmx")>
        Public ReadOnly Property ElvaRo_WebServiceLiveUpdate_ServizioLiveUpdate() As String
            Get
                Return CType(Me("ElvaRo_WebServiceLiveUpdate_ServizioLiveUpdate"), String)
            End Get
        End Property
    End Class

End Namespace
