Imports System.Threading
Imports System.IO
Imports System.DirectoryServices.AccountManagement
Imports System.Globalization
Imports DevExpress.XtraEditors
Partial Public NotInheritable Class frmStart

    ''' <summary>
    ''' Clears the close and run flags at start; TimerChiudi ends the process whenever "Chiudi" is
    ''' non-empty, so a stale value would stop this run.
    ''' </summary>
    Public Sub InizializzaMaschera()

        'Controlla se il programma  stato chiuso altrimenti  in running
        SaveSetting("FatturaPAUI", "Costanti", "Chiudi", "")
        'Controlla se il programma  stato chiuso altrimenti  in running
        SaveSetting("FatturaPAUI", "Run", "MessaggioCaratteri", "")
        AvvioEsterno = False
        ' Separators are forced after choosing it-IT, so user overrides of the regional settings
        ' are ignored; this applies only to the current thread.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("it-IT")
        Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyDecimalSeparator = ","
        Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyGroupSeparator = "."
        Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = ","
        Thread.CurrentThread.CurrentCulture.NumberFormat.NumberGroupSeparator = "."
        Thread.CurrentThread.CurrentCulture.DateTimeFormat.DateSeparator = "/"
        Thread.CurrentThread.CurrentCulture.DateTimeFormat.TimeSeparator = ":"

        'Imposta il titolo
        If My.Application.Info.Title <> "" Then
            ApplicationTitle.Text = My.Application.Info.Title
        Else
            ApplicationTitle.Text = IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If

        'Legge l'ultima versione
        Dim UltimaVersione As String
        UltimaVersione = GetSetting("FatturaPAUI", "Costanti", "Versione", "")

        ' Empty on first install, so release notes open only after an upgrade.
        If Len(UltimaVersione) > 0 Then
            Dim Versione As String
            ' Digits are joined with no separator, e.g. 2.5.1 gives "251"; the value saved below
            ' uses the same form, and Build is ignored.
            Versione = My.Application.Info.Version.Major & My.Application.Info.Version.Minor & My.Application.Info.Version.Revision
            If UltimaVersione <> Versione Then
                'Mostra le novità delle versioni
                MsgBox("Il programma è stato aggiornato ad una nuova release." & System.Environment.NewLine & "Verranno visualizzate le note di rilascio.", vbOKOnly + vbInformation, "Controllo:")
                ApriSito("https://www.zallafen.it/prodotti/fatturapa/novitaversione")
            End If
        End If

        Version.Text = Version.Text & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision

        'Salva nel registro
        SaveSetting("FatturaPAUI", "Costanti", "Versione", My.Application.Info.Version.Major & My.Application.Info.Version.Minor & My.Application.Info.Version.Revision)

        'Controlla se il programma  stato chiuso altrimenti  in running
        SaveSetting("FatturaPAUI", "Run", "Invio", "")


        'Setta le costanti
        SaveSetting("FatturaPAUI", "Costanti", "Programma", Application.StartupPath)
        Copyright.Text = My.Application.Info.Copyright

        Try
            Version.Refresh()
            Copyright.Refresh()
        Catch ex As System.Exception

        End Try

        Try
            ' Falls back to a fixed name when the current principal cannot be read.
            UtenteUI = NomeUtenteCorrente()
        Catch ex As Exception
            UtenteUI = "ZallaFen"
        End Try

    End Sub

    ''' <summary>
    ''' Kept apart from InizializzaMaschera so that, where System.DirectoryServices.AccountManagement
    ''' is missing (Mono), loading it fails inside the caller's Try and the fallback name is used.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Shared Function NomeUtenteCorrente() As String
        Return UserPrincipal.Current.Name
    End Function

    Public Sub EseguiProgramma()

        Me.Enabled = False

        Cursor.Current = Cursors.WaitCursor

        'Creo le tabelle temporanee
        AggiornaTMP(False)

        'Apro i database
        RiapriDTB()

        'Controlla i dati di Licenza
        PrimoControlloLicenza()

        'Controlla se ci sono fatture da aggiornare
        lblConversioni.Visible = True

        lblConversioni.Refresh()
        Me.Refresh()

        ' Lets the label paint before Conversioni blocks the UI thread.
        Application.DoEvents()

        'Vede se ce ne sono da convertire
        If Conversioni(False) Then
            'Carica la maschera per iniziare a lavorare

            lblConversioni.Visible = False
            ' When Conversioni returns False the form stays disabled with the wait cursor.
            Cursor.Current = System.Windows.Forms.Cursors.Default
            Me.Enabled = True

            frmInputAzienda.Show(Me)

            ' Hidden rather than closed because it owns frmInputAzienda.
            Me.Hide()

        End If

    End Sub

    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub

    Private Sub TimerChiudi_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerChiudi.Tick

        Try

            Dim Risp As String
            Risp = GetSetting("FatturaPAUI", "Costanti", "Chiudi")

            If Len(Risp) > 0 Then
                'Chiude
                End

            End If
        Catch ex As Exception
            End
        End Try

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        ' Stopped first so a tick queued during DoEvents cannot start EseguiProgramma twice.
        Timer1.Enabled = False

        EseguiProgramma()

    End Sub


End Class
