' Licence activation (012): frmAttivazioneLicenza as the program opens it, against the local licence
' service (stubs/Servizi), which refuses every activation; and the 30-day trial, built from the
' first-run date kept in Dati.mdb (table AttivazioneDB) and read back by the licence check (009).
Public Class RegistrazioneTest
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own instance and so its own folder and its own Dati.mdb, because xUnit
    ''' builds the class again for every Fact.
    ''' </summary>
    Private ReadOnly Cartella As String = Path.Combine(Path.GetTempPath(), "registrazione-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly FileLicenza As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "ZallaFen", "backupftpa.xml")
    Private ReadOnly LicenzaPrima As String = If(File.Exists(FileLicenza), File.ReadAllText(FileLicenza), Nothing)
    ''' <summary>
    ''' Chr(0) is the default, so an absent setting can be told apart from one stored as an empty
    ''' string; Dispose deletes the setting instead of restoring it when this sentinel comes back.
    ''' </summary>
    Private ReadOnly ConnessionePrima As String = GetSetting("FatturaPAUI", "Costanti", "Connessione", Chr(0))
    Private ReadOnly CulturaPrima As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
    Private ReadOnly Db As String = Path.Combine(Cartella, "Dati.mdb")

    Public Sub New()
        Directory.CreateDirectory(Cartella)
        ' Every test starts with no licence file, so the form opens on the purchase choice and the
        ' licence check finds nothing.
        If File.Exists(FileLicenza) Then File.Delete(FileLicenza)
        ' the program runs in Italian (frmStart)
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("it-IT")
        ' These shared module flags keep their values between tests, so they are cleared here
        ' before each test.
        Registrazione.basRegistrazione.Uscita = False
        Registrazione.basRegistrazione.LicenzaCorretta = False
        File.WriteAllBytes(Db, {})
        Dim cn As New ADODB.Connection
        cn.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Db)
        ' The table starts empty, so the first trial code writes today's date as the first run;
        ' the third test adds an older row first.
        cn.Execute("CREATE TABLE AttivazioneDB (AttivazioneDB DATETIME)")
        cn.Close()
        ' The program finds Dati.mdb through this registry value, so the wizard and the licence
        ' check both use the database made above.
        SaveSetting("FatturaPAUI", "Costanti", "Connessione", Db)
    End Sub

    <Fact>
    Public Sub LAttivazioneRifiutataDalServizioLasciaSpenteLeLicenze()
        Using servizi As New ServiziLocali
            Registrazione.My.MySettings.Default("ElteRo_WBFE_ServizioFattElettronica") = servizi.Url & "ServizioFattElettronica.asmx"
            Dim frm As New Registrazione.frmAttivazioneLicenza
            frm.Show()
            Assert.True(frm.optAcquista.Checked)
            frm.optAttivazione.Checked = True
            frm.txtLicenza.Text = "GUID-PROVA"
            ' The first Next only leaves the choice page; the second one sends the code to the
            ' service, and its one refusal message gets "OK".
            frm.cmdNext.PerformClick()
            Using r As New Risposte("OK")
                frm.cmdNext.PerformClick()
                ' No prepared answer is left unused, and Single proves that exactly one message
                ' box was shown.
                Assert.Equal(0, r.Restanti)
                Assert.StartsWith("ZallaFen Stato 1:", r.Visti.Single())
            End Using
            ' a refusal moves the wizard on to the activation by phone
            Assert.True(frm.optAttivazioneTel.Checked)
            Assert.False(frm.IsDisposed)
            frm.Close()
            ' The stub logs each call with its method and code, which shows that the refusal came
            ' from an actual AttivaLicenza call.
            Assert.Contains("|AttivaLicenza|GUID-PROVA", File.ReadAllText(Path.Combine(servizi.Cartella, "licenze.log")))
        End Using
        Assert.False(Registrazione.basRegistrazione.Uscita)
        Assert.False(Registrazione.basRegistrazione.LicenzaCorretta)
        ' A fresh check reads the stored state back, so the flags below reflect only what the
        ' refused activation left, not the form's memory.
        Dim l As New Licenza.LicenzaFattEl
        l.ControlloLicenza()
        Assert.False(l.RestuiscimLicenza())
        Assert.False(l.RestuisciM30GG())
        Assert.False(l.RestuiscimProfessionalPlus())
        Assert.Equal("", l.RecuperaGUID())
    End Sub

    <Fact>
    Public Sub LaProvaDaUnCodiceCheIlControlloLeggeComeProvaDiTrentaGiorni()
        Dim frm As New Registrazione.frmAttivazioneLicenza
        frm.Show()
        frm.optTipoLicenza30.Checked = True
        ' Choosing the trial closes the form and sets Uscita, so the program can go on past the
        ' licence screen.
        frm.cmdNext.PerformClick()
        Assert.True(frm.IsDisposed)
        Assert.True(Registrazione.basRegistrazione.Uscita)

        Dim l As New Licenza.LicenzaFattEl
        l.ControlloLicenza()
        Assert.True(l.RestuisciM30GG())
        Assert.False(l.RestuiscimLicenza())
        Assert.False(l.RestuiscimLicenzaMultiAz())
        ' The it-IT culture set in the constructor makes dd/MM/yyyy the format the check is
        ' compared with.
        Assert.Equal(Today.ToString("dd/MM/yyyy"), l.RestituiscimDataScadenza())
        ' the first run is recorded for the next trial codes
        Dim cn As New ADODB.Connection
        cn.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Db)
        Assert.Equal(Today, CDate(cn.Execute("SELECT AttivazioneDB FROM AttivazioneDB")("AttivazioneDB").Value).Date)
        cn.Close()
    End Sub

    <Fact>
    Public Sub LaProvaContaDallaPrimaEsecuzioneEDopoTrentaGiorniNonSiRinnova()
        Dim cn As New ADODB.Connection
        cn.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Db)
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT AttivazioneDB FROM AttivazioneDB", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        rs.AddNew()
        ' A first run 40 days back is more than 30 days old, so the trial requested just after
        ' must not renew.
        rs("AttivazioneDB").Value = Today.AddDays(-40)
        rs.Update()
        rs.Close()
        cn.Close()

        Dim frm As New Registrazione.frmAttivazioneLicenza
        frm.Show()
        frm.optTipoLicenza30.Checked = True
        frm.cmdNext.PerformClick()

        Dim riaperta As New Registrazione.frmAttivazioneLicenza
        riaperta.Show()
        ' The reopened form reads the expired first run: the trial option is disabled and
        ' relabelled, and the purchase option is selected.
        Assert.False(riaperta.optTipoLicenza30.Enabled)
        Assert.Equal("Periodo di valutazione prodotto scaduta.", riaperta.optTipoLicenza30.Text)
        Assert.True(riaperta.optAcquista.Checked)
        riaperta.Close()
    End Sub

    <Fact>
    Public Sub IlRinnovoRifiutatoDalServizioLasciaIlCodiceDiPrima()
        Dim prova As New Registrazione.frmAttivazioneLicenza
        prova.Show()
        prova.optTipoLicenza30.Checked = True
        prova.cmdNext.PerformClick()
        Dim l As New Licenza.LicenzaFattEl
        ' The trial code is kept so that it can be compared after the refused renewal.
        Dim codice = l.RecuperaLicenza()
        ' The renewal sends the stored GUID, so the service log must show this value.
        l.SalvaGUID("GUID-PROVA")

        Using servizi As New ServiziLocali
            Registrazione.My.MySettings.Default("ElteRo_WBFE_ServizioFattElettronica") = servizi.Url & "ServizioFattElettronica.asmx"
            Dim frm As New Registrazione.frmRinnovoLicenza
            frm.Show()
            Using r As New Risposte("OK")
                frm.cmdRinnova.PerformClick()
                Assert.Equal(0, r.Restanti)
                Assert.StartsWith("ZallaFen Stato 1:", r.Visti.Single())
            End Using
            ' Unlike activation, a refused renewal still closes its form.
            Assert.True(frm.IsDisposed)
            Assert.Contains("|AttivaLicenza|GUID-PROVA", File.ReadAllText(Path.Combine(servizi.Cartella, "licenze.log")))
        End Using
        ' The stored code is unchanged, and the next check still reads it as a 30-day trial.
        Assert.Equal(codice, l.RecuperaLicenza())
        l.ControlloLicenza()
        Assert.True(l.RestuisciM30GG())
        Assert.False(l.RestuiscimLicenza())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Threading.Thread.CurrentThread.CurrentCulture = CulturaPrima
        If LicenzaPrima Is Nothing Then File.Delete(FileLicenza) Else File.WriteAllText(FileLicenza, LicenzaPrima)
        If ConnessionePrima <> Chr(0) Then
            SaveSetting("FatturaPAUI", "Costanti", "Connessione", ConnessionePrima)
        Else
            DeleteSetting("FatturaPAUI", "Costanti", "Connessione")
        End If
        ' Recursive delete also removes Dati.mdb, so no database is carried over to the next test.
        Directory.Delete(Cartella, True)
    End Sub
End Class
