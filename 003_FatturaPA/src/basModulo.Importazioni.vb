' The parts of basModulo that the imports started by the other management programs use
' (clsImportEsternoGestionale, clsImportEsternoParcellazione, clsImportEsternoJalvevioEnterprise).

Partial Module basModulo
    ''' <summary>Lists opened by the calling programs (clsImportEsterno*).</summary>
    Public frmFattInviodev As frmEmesseDEV
    Public frmFattRicezione As frmRicevuteDev
    ''' <summary>Name of the CSV file last written by CreaFileCSV.</summary>
    Public NomeFileCSVMem As String = ""

    ''' <summary>
    ''' Run when a calling program starts the environment: when the saved location of the Access
    ''' database no longer holds Dati.mdb and the default location does, the settings are pointed
    ''' back at the default location.
    ''' </summary>
    Public Sub VerifcaPosizioneDTB()
        Try
            If GetSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS") <> "ACCESS" Then Exit Sub
            Dim Connessione As String = GetSetting("FatturaPAUI", "Costanti", "Connessione", "")
            If Len(Connessione) > 0 AndAlso (IO.File.Exists(Connessione) OrElse IO.File.Exists(Connessione & "\Dati.mdb")) Then Exit Sub
            Dim Predefinito As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ZallaFen\FatturaPA\Dati.mdb"
            If Not IO.File.Exists(Predefinito) Then Exit Sub
            SaveSetting("FatturaPAUI", "Costanti", "Connessione", Predefinito)
            SaveSetting("FatturaPAUI", "Costanti", "CartellaLocale", IO.Path.GetDirectoryName(Predefinito))
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "VerifcaPosizioneDTB", False)
        End Try
    End Sub

    ''' <summary>Connection to the database of the Gestionale program (settings FatturazioneUI, file DatiNet.mdb).</summary>
    Public Function CostruisciConnessioneZallaFenGestionale() As String
        CostruisciConnessioneZallaFenGestionale = CostruisciConnessioneZallaFenProgramma("FatturazioneUI", "DatiNet.mdb")
    End Function

    ''' <summary>Connection to the database of the Parcellazione program (settings ParcellazioneUI, file DatiParcNET.mdb).</summary>
    Public Function CostruisciConnessioneZallaFenParcellazione() As String
        CostruisciConnessioneZallaFenParcellazione = CostruisciConnessioneZallaFenProgramma("ParcellazioneUI", "DatiParcNET.mdb")
    End Function

    ''' <summary>
    ''' As CostruisciConnessioneZallaFenEnterprise, from the settings of the other program: for
    ''' Access, Connessione (or RETE, the database shared on the network, when set) holds the
    ''' database folder or file; otherwise the SQL Server and catalog names.
    ''' </summary>
    Private Function CostruisciConnessioneZallaFenProgramma(ByVal Programma As String, ByVal NomeDB As String) As String
        Dim TipoServer As String
        Dim PathDBAccess As String
        Dim NomeServerSQL As String
        Dim NomeDBSQL As String
        Dim Connessione As String
        TipoServer = GetSetting(Programma, "Costanti", "TipoServer", "ACCESS")
        If Trim(TipoServer) = "" Then TipoServer = "ACCESS"
        If TipoServer = "ACCESS" Then
            PathDBAccess = GetSetting(Programma, "Costanti", "RETE", "")
            If Len(PathDBAccess) = 0 Then PathDBAccess = GetSetting(Programma, "Costanti", "Connessione", "")
            If IO.File.Exists(PathDBAccess) = False Then PathDBAccess = PathDBAccess & "\" & NomeDB
            Connessione = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & PathDBAccess & ";Mode=ReadWrite|Share Deny None;Persist Security Info=False;Jet OLEDB:Database Password=YOUR_DB_PASSWORD;"
        Else
            NomeServerSQL = GetSetting(Programma, "Costanti", "NomeServerSQL", "")
            NomeDBSQL = GetSetting(Programma, "Costanti", "NomeDBSQL", "")
            Connessione = "Provider=sqloledb;Data Source=" & NomeServerSQL & ";Initial Catalog=" & NomeDBSQL & ";User Id=YOUR_DB_USER;Password=YOUR_DB_PASSWORD"
        End If
        CostruisciConnessioneZallaFenProgramma = Connessione
    End Function

    ''' <summary>
    ''' The company of the Parcellazione program, read from its AZIENDE by CodiceAna, saved in
    ''' AZIENDE and made the current company (CodAnaAzienda), as VerificaAziendaMAGestionale does
    ''' for the Gestionale; Aggiorna shows the notice of the missing company data.
    ''' </summary>
    Public Sub VerificaAziendaMAParcellazione(ByVal CodiceAzienda As Object, ByVal Aggiorna As Boolean)
        VerificaAziendaMAGestionale(CLng(CodiceAzienda), Aggiorna, CostruisciConnessioneZallaFenParcellazione())
    End Sub
End Module
