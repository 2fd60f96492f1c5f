Option Strict On
Option Explicit On


Namespace My
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "17.7.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
        If My.Application.SaveMySettingsOnExit Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                
#If _MyType = "WindowsForms" Then
               If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property
        
        'Base addresses of the exchange system's services (ricevi_file, ricevi_notifica), production and test.
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://servizi.fatturapa.it/")>  _
        Public ReadOnly Property IndirizzoSdI() As String
            Get
                Return CType(Me("IndirizzoSdI"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:8765/ServiziIPA.asmx")>  _
        Public ReadOnly Property FatturaPA_clsWBIPA_ServiziIPA() As String
            Get
                Return CType(Me("FatturaPA_clsWBIPA_ServiziIPA"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://testservizi.fatturapa.it/")>  _
        Public ReadOnly Property IndirizzoSdITest() As String
            Get
                Return CType(Me("IndirizzoSdITest"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://zallafen.example/ScaricaRicevutaMA.asmx")>  _
        Public ReadOnly Property FatturaPA_ScaricaRicevutaMAJ_ScaricaRicevutaMA() As String
            Get
                Return CType(Me("FatturaPA_ScaricaRicevutaMAJ_ScaricaRicevutaMA"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://www.zallafen.example/scaricaricevutama.asmx")>  _
        Public ReadOnly Property FatturaPA_ScaricaRIcevutaMAJ2_ScaricaRicevutaMA() As String
            Get
                Return CType(Me("FatturaPA_ScaricaRIcevutaMAJ2_ScaricaRicevutaMA"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://zallafen.example/SdIRiceviFileMA.asmx")>  _
        Public ReadOnly Property FatturaPA_SdIRiceviFileMA_SdIRiceviFileMA() As String
            Get
                Return CType(Me("FatturaPA_SdIRiceviFileMA_SdIRiceviFileMA"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://www.zallafen.example/SdIRiceviFileMA.asmx")>  _
        Public ReadOnly Property FatturaPA_SdIRiceviFileMA2_SdIRiceviFileMA() As String
            Get
                Return CType(Me("FatturaPA_SdIRiceviFileMA2_SdIRiceviFileMA"),String)
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property ApplicationSkinName() As String
            Get
                Return CType(Me("ApplicationSkinName"),String)
            End Get
            Set
                Me("ApplicationSkinName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property ActiveSvgPaletteName() As String
            Get
                Return CType(Me("ActiveSvgPaletteName"),String)
            End Get
            Set
                Me("ActiveSvgPaletteName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property CompactUIModeForced() As String
            Get
                Return CType(Me("CompactUIModeForced"),String)
            End Get
            Set
                Me("CompactUIModeForced") = value
            End Set
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://zallafen.example/ScaricaRicevutaMA.asmx")>  _
        Public ReadOnly Property FatturaPA_TESTScaricaRicevutaMAJ_ScaricaRicevutaMA() As String
            Get
                Return CType(Me("FatturaPA_TESTScaricaRicevutaMAJ_ScaricaRicevutaMA"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://zallafen.example/SdIRiceviFileMA.asmx")>  _
        Public ReadOnly Property FatturaPA_TestSdIRiceviFileMA_SdIRiceviFileMA() As String
            Get
                Return CType(Me("FatturaPA_TestSdIRiceviFileMA_SdIRiceviFileMA"),String)
            End Get
        End Property
    End Class
End Namespace
