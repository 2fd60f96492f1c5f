Namespace My

    ''' <summary>
    ''' The program's settings: the addresses of the three licence services (app.config, section
    ''' ElteRo.My.MySettings); the defaults are the local stand-in server (stubs/Servizi).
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
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:8765/ServizioFattElettronica.asmx")>
        Public ReadOnly Property ElteRo_WBFE_ServizioFattElettronica() As String
            Get
                Return CType(Me("ElteRo_WBFE_ServizioFattElettronica"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:8765/ServizioAttivazioniFatturazioneNet.asmx")>
        Public ReadOnly Property ElteRo_WBFatturazione_ServizioAttivazioniFatturazioneNet() As String
            Get
                Return CType(Me("ElteRo_WBFatturazione_ServizioAttivazioniFatturazioneNet"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:8765/ServizioAttivazioniParcellazione.asmx")>
        Public ReadOnly Property ElteRo_WBParcellazione_ServizioAttivazioniParcellazione() As String
            Get
                Return CType(Me("ElteRo_WBParcellazione_ServizioAttivazioniParcellazione"), String)
            End Get
        End Property
    End Class

End Namespace
