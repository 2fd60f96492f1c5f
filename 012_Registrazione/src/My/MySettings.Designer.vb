Namespace My

    ''' <summary>
    ''' The part's settings: the address of the licence activation service (section
    ''' Registrazione.My.MySettings of the program's .config); the default is the local stand-in
    ''' server (stubs/Servizi).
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
    End Class

End Namespace
