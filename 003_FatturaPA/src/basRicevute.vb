' The part of basModulo that the received-invoice lists (frmElencoFattureContabilitaDEV and the
' older frmElencoFattureContabilita) call and that no file of the project held: the download of the
' received invoices from the relay service, the saved layouts of the lists and panels, the page
' settings of a list print and the PDF print through Chrome.

Partial Module basModulo
    ''' <summary>
    ''' Period of the last download or import of received invoices. The 1980 marker means "not yet
    ''' finished"; the list's timer waits for a later year, then widens its dates to this period.
    ''' </summary>
    Public DataInizioListaAcq As Date
    Public DataFineListaAcq As Date
    ''' <summary>True while received invoices are being downloaded.</summary>
    Public FaseScaricamentoFatt As Boolean

    Private Const PasswordServizio As String = "PASSWORD_SERVIZIO"

    ''' <summary>
    ''' Downloads the received invoices waiting on the relay service for the company's VAT number:
    ''' each one not yet stored (same IdSdI, or same file name) is imported as a purchase
    ''' (T_DatiGenerali TIPOAV 'A', FILECREATIACQ, the file in CartellaDtb\FilexmlACQ) with its
    ''' metadata file when AZIENDE.ScaricaAzMT asks for it; every invoice stored or already there
    ''' is marked downloaded on the relay. Ends with DataInizioListaAcq/DataFineListaAcq on the
    ''' period received (today when nothing came). Silente: errors are logged without a message.
    ''' </summary>
    Public Function VerificaFattureSDI(Optional ByVal Silente As Boolean = False) As Boolean
        FaseScaricamentoFatt = True
        Dim DataI As Date = Today
        Dim DataF As Date = Today
        Dim Prima As Boolean = True
        ' quaviRel's own silent flag, put back at the end.
        Dim SilenteImport As Boolean = quaviRel.basCostanti.SilenteAPI
        Try
            Dim PIva As String = ""
            Dim Rs As New ADODB.Recordset
            Rs.Open(ComandoRicevute("SELECT PARTITAIVA FROM AZIENDE WHERE CODICEAZ=?", CodAnaAzienda), , 1, 1)
            If Not Rs.EOF Then
                If Not IsDBNull(Rs.Fields("PARTITAIVA").Value) Then PIva = Rs.Fields("PARTITAIVA").Value
            End If
            Rs.Close()

            ImpostaUrlWebService()
            Dim Ws0 As New FatturaPA.ScaricaRicevutaMAJ.ScaricaRicevutaMA
            Dim Ws1 As New FatturaPA.ScaricaRIcevutaMAJ2.ScaricaRicevutaMA
            Dim Ws2 As New FatturaPA.TESTScaricaRicevutaMAJ.ScaricaRicevutaMA
            Dim Risposta As String = ""
            Select Case NumeroWB
                Case 0 : Risposta = Ws0.VerificaFattureACQV3(GuidWB, PasswordServizio, PIva)
                Case 1 : Risposta = Ws1.VerificaFattureACQV3(GuidWB, PasswordServizio, PIva)
                Case 2 : Risposta = Ws2.VerificaFattureACQV3(GuidWB, PasswordServizio, PIva)
            End Select
            Dim Elenco As List(Of clsInvioSDI.jFattura) = Nothing
            If Len(Risposta) > 0 Then Elenco = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of clsInvioSDI.jFattura))(Risposta)

            If Elenco IsNot Nothing AndAlso Elenco.Count > 0 Then
                Dim CartellaArrivo As String = IO.Path.Combine(IO.Path.GetTempPath(), "FatturaPARicevute")
                IO.Directory.CreateDirectory(CartellaArrivo)
                Dim Importa As New clsFIleFattureXml
                Importa.ApriFileXML(StrConnessione, CodAnaAzienda, CartellaDtb, PathAllegati, UtenteUI)
                ' No question may be asked from the download thread (an invoice already stored is
                ' skipped before the import).
                Importa.ImpostaSilenteApi(True)
                For Each F As clsInvioSDI.jFattura In Elenco
                    If Len(F.NomeFile) = 0 OrElse F.FileB Is Nothing Then Continue For
                    Dim NomeFile As String = IO.Path.GetFileName(F.NomeFile)
                    Dim Presente As New ADODB.Recordset
                    Presente.Open(ComandoRicevute("SELECT NTESTATA FROM FILECREATIACQ WHERE CODICEAZ=? AND ((IDSDI=? AND IDSDI<>'') OR NOMEFILE=?)", CodAnaAzienda, If(F.IdSDI, ""), NomeFile), , 1, 1)
                    Dim GiaPresente As Boolean = Not Presente.EOF
                    Presente.Close()

                    Dim Stored As Boolean = GiaPresente
                    If Not GiaPresente Then
                        Dim FileArrivo As String = IO.Path.Combine(CartellaArrivo, NomeFile)
                        IO.File.WriteAllBytes(FileArrivo, F.FileB)
                        Dim NomeFileMT As String = ""
                        If ScaricaMetaDati Then
                            Dim RispostaMT As String = ""
                            Select Case NumeroWB
                                Case 0 : RispostaMT = Ws0.ScaricaMT(GuidWB, PasswordServizio, PIva, F.ID)
                                Case 1 : RispostaMT = Ws1.ScaricaMT(GuidWB, PasswordServizio, PIva, F.ID)
                                Case 2 : RispostaMT = Ws2.ScaricaMT(GuidWB, PasswordServizio, PIva, F.ID)
                            End Select
                            Dim MT As clsInvioSDI.jMT = If(Len(RispostaMT) > 0, Newtonsoft.Json.JsonConvert.DeserializeObject(Of clsInvioSDI.jMT)(RispostaMT), Nothing)
                            If MT IsNot Nothing AndAlso Len(MT.NomeFile) > 0 AndAlso MT.FileB IsNot Nothing Then
                                IO.Directory.CreateDirectory(CartellaDtb & "\FilexmlACQ")
                                NomeFileMT = IO.Path.GetFileName(MT.NomeFile)
                                IO.File.WriteAllBytes(CartellaDtb & "\FilexmlACQ\" & NomeFileMT, MT.FileB)
                            End If
                        End If
                        Dim DataRic As Date = If(F.DataRegistrazione.Year > 1980, F.DataRegistrazione.Date, Today)
                        ' False: the invoice is not addressed to this company; it stays on the relay.
                        Stored = Importa.ImportaFileXmlACQ(FileArrivo, DataRic, PROGRAMMADIORIGINE, NomeFileMT, If(F.IdSDI, ""))
                        Try
                            IO.File.Delete(FileArrivo)
                        Catch
                        End Try
                        If Stored Then
                            If Prima OrElse DataRic < DataI Then DataI = DataRic
                            If Prima OrElse DataRic > DataF Then DataF = DataRic
                            Prima = False
                        End If
                    End If
                    If Stored Then
                        Select Case NumeroWB
                            Case 0 : Ws0.SpostaFileACQ(GuidWB, PasswordServizio, PIva, F.ID)
                            Case 1 : Ws1.SpostaFileACQ(GuidWB, PasswordServizio, PIva, F.ID)
                            Case 2 : Ws2.SpostaFileACQ(GuidWB, PasswordServizio, PIva, F.ID)
                        End Select
                    End If
                Next
            End If
            VerificaFattureSDI = True
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "VerificaFattureSDI", Silente)
        End Try
        quaviRel.basCostanti.SilenteAPI = SilenteImport
        DataInizioListaAcq = DataI
        DataFineListaAcq = DataF
        FaseScaricamentoFatt = False
    End Function

    ''' <summary>The download as a thread's start (frmElencoFattureContabilita*.EseguiLetturaFattureSDI).</summary>
    Public Sub VerificaFattureSDI()
        VerificaFattureSDI(False)
    End Sub

    ''' <summary>A command on Base with its values as text parameters, in order.</summary>
    Friend Function ComandoRicevute(ByVal Sql As String, ByVal ParamArray Valori() As Object) As ADODB.Command
        Dim Cmd As New ADODB.Command
        Cmd.ActiveConnection = Base
        Cmd.CommandText = Sql
        For i As Integer = 0 To Valori.Length - 1
            Cmd.Parameters.Append(Cmd.CreateParameter("P" & i, ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, Valori(i) & ""))
        Next
        Return Cmd
    End Function

    ''' <summary>Page settings of a list print: A4, landscape when Orizzontale.</summary>
    Public Sub ImpostaAnteprimaListe(ByVal Stampa As DevExpress.XtraPrinting.PrintingSystem, ByVal Orizzontale As Boolean, Optional ByVal Margine As Long = 0)
        If Stampa Is Nothing Then Exit Sub
        Stampa.PaperKind = Drawing.Printing.PaperKind.A4
        Stampa.Landscape = Orizzontale
    End Sub

    '--- saved layouts: one XML file per list or panel set, a <Voce> per column or panel -------------

    Private Sub ScriviProfilo(ByVal NomeFile As String, ByVal Voci As IEnumerable(Of XElement))
        Dim Doc As New XDocument(New XElement("Profilo", Voci))
        Doc.Save(NomeFile)
    End Sub

    Private Function LeggiProfilo(ByVal NomeFile As String) As Dictionary(Of String, XElement)
        Dim Voci As New Dictionary(Of String, XElement)
        If Not IO.File.Exists(NomeFile) Then Return Voci
        For Each V As XElement In XDocument.Load(NomeFile).Root.Elements("Voce")
            Voci(CStr(V.Attribute("Nome"))) = V
        Next
        Return Voci
    End Function

    ''' <summary>Saves the columns of a list (order, visibility, width).</summary>
    Public Sub SalvaProfiloListeDEV(ByVal Vista As DevExpress.XtraGrid.Views.Grid.GridView, ByVal NomeFile As String)
        ScriviProfilo(NomeFile, From C In Vista.Columns Select New XElement("Voce", New XAttribute("Nome", C.FieldName), New XAttribute("Visibile", C.Visible), New XAttribute("Indice", C.VisibleIndex), New XAttribute("Larghezza", C.Width)))
    End Sub

    ''' <summary>Gives a list the columns saved by SalvaProfiloListeDEV; a missing file changes nothing.</summary>
    Public Sub RichiamaProfileListeDEV(ByVal Vista As DevExpress.XtraGrid.Views.Grid.GridView, ByVal NomeFile As String)
        Dim Voci = LeggiProfilo(NomeFile)
        If Voci.Count = 0 Then Exit Sub
        For Each C In Vista.Columns
            If Voci.ContainsKey(C.FieldName) Then
                C.Visible = CBool(Voci(C.FieldName).Attribute("Visibile"))
                C.Width = CInt(Voci(C.FieldName).Attribute("Larghezza"))
            End If
        Next
        For Each C In Vista.Columns.Where(Function(X) X.Visible AndAlso Voci.ContainsKey(X.FieldName)).OrderBy(Function(X) CInt(Voci(X.FieldName).Attribute("Indice"))).ToList()
            C.VisibleIndex = CInt(Voci(C.FieldName).Attribute("Indice"))
        Next
    End Sub

    ''' <summary>Saves the dock panels (visibility and size).</summary>
    Public Sub SalvaProfiloPannelliDEV(ByVal Pannelli As DevExpress.XtraBars.Docking.DockManager, ByVal NomeFile As String)
        ScriviProfilo(NomeFile, From P In Pannelli.RootPanels.Cast(Of Control)() Select VocePannello(P))
    End Sub

    Public Sub RichiamaProfiloPannelliDev(ByVal Pannelli As DevExpress.XtraBars.Docking.DockManager, ByVal NomeFile As String)
        RichiamaPannelli(Pannelli.RootPanels.Cast(Of Control)(), NomeFile)
    End Sub

    ''' <summary>Saves the columns of a list of the older screen (order, visibility, width).</summary>
    Public Sub SalvaProfiloListe(ByVal Lista As Janus.Windows.GridEX.GridEX, ByVal NomeFile As String)
        ScriviProfilo(NomeFile, From C In Lista.Columns.Cast(Of DataGridViewColumn)() Select New XElement("Voce", New XAttribute("Nome", C.Name), New XAttribute("Visibile", C.Visible), New XAttribute("Indice", C.DisplayIndex), New XAttribute("Larghezza", C.Width)))
    End Sub

    Public Sub RichiamaProfiloListe(ByVal Lista As Janus.Windows.GridEX.GridEX, ByVal NomeFile As String)
        Dim Voci = LeggiProfilo(NomeFile)
        For Each C In Lista.Columns.Cast(Of DataGridViewColumn)().Where(Function(X) Voci.ContainsKey(X.Name)).OrderBy(Function(X) CInt(Voci(X.Name).Attribute("Indice"))).ToList()
            C.Visible = CBool(Voci(C.Name).Attribute("Visibile"))
            C.Width = CInt(Voci(C.Name).Attribute("Larghezza"))
            C.DisplayIndex = Math.Min(CInt(Voci(C.Name).Attribute("Indice")), Lista.Columns.Count - 1)
        Next
    End Sub

    ''' <summary>Saves the panels of the older screen (visibility and size).</summary>
    Public Sub SalvaProfiloPannelli(ByVal Pannelli As Janus.Windows.UI.Dock.UIPanelManager, ByVal NomeFile As String)
        ScriviProfilo(NomeFile, From P In Pannelli.Panels.Cast(Of Control)() Select VocePannello(P))
    End Sub

    Public Sub RichiamaProfiloPannelli(ByVal Pannelli As Janus.Windows.UI.Dock.UIPanelManager, ByVal NomeFile As String)
        RichiamaPannelli(Pannelli.Panels.Cast(Of Control)(), NomeFile)
    End Sub

    Private Function VocePannello(ByVal P As Control) As XElement
        Return New XElement("Voce", New XAttribute("Nome", P.Name), New XAttribute("Visibile", P.Visible), New XAttribute("Larghezza", P.Width), New XAttribute("Altezza", P.Height))
    End Function

    Private Sub RichiamaPannelli(ByVal Pannelli As IEnumerable(Of Control), ByVal NomeFile As String)
        Dim Voci = LeggiProfilo(NomeFile)
        For Each P In Pannelli.Where(Function(X) Voci.ContainsKey(X.Name))
            P.Visible = CBool(Voci(P.Name).Attribute("Visibile"))
            P.Size = New Size(CInt(Voci(P.Name).Attribute("Larghezza")), CInt(Voci(P.Name).Attribute("Altezza")))
        Next
    End Sub

    '--- PDF through Chrome -------------------------------------------------------------------------

    Private Function PercorsoChrome() As String
        For Each P As String In {"C:\Program Files\Google\Chrome\Application\chrome.exe", "C:\Program Files (x86)\Google\Chrome\Application\chrome.exe"}
            If IO.File.Exists(P) Then Return P
        Next
        Return ""
    End Function

    ''' <summary>True when Chrome is installed (PDFs are then printed by it, else by frmExportPDF).</summary>
    Public Function VerificaChrome() As Boolean
        Return Len(PercorsoChrome()) > 0
    End Function

    ''' <summary>Warns that an open Chrome must be closed before printing to PDF.</summary>
    Public Sub VerificaChromeAperto()
        Try
            If Process.GetProcessesByName("chrome").Length > 0 Then
                MsgBox("Attenzione, chiudere il programma Chrome prima di proseguire", MsgBoxStyle.Information, "Controllo:")
            End If
        Catch
        End Try
    End Sub

    ''' <summary>Prints the HTML of an invoice to a PDF file with Chrome headless.</summary>
    Public Sub StampainPDFChrome(ByVal NomeFilePdf As String, ByVal NomeFileStampa As String)
        Try
            If Not IO.File.Exists(NomeFileStampa) Then
                GestioneErroreNet(0, "Il file HTML non è stato trovato.", "StampainPDFChrome")
                Exit Sub
            End If
            Dim P As New Process()
            P.StartInfo.FileName = PercorsoChrome()
            P.StartInfo.Arguments = "--headless --disable-gpu --print-to-pdf=""" & NomeFilePdf & """ """ & NomeFileStampa & """"
            P.StartInfo.UseShellExecute = False
            P.StartInfo.CreateNoWindow = True
            P.Start()
            P.WaitForExit()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "StampainPDFChrome")
        End Try
    End Sub

    ''' <summary>
    ''' Creates the TD16 integration document (domestic reverse charge) of a received invoice: a new
    ''' issued document whose party is the supplier (T_Cessionario, as the invoice form wants for TD16),
    ''' with a line per N6 summary of the invoice at 22% and the invoice as linked document, then opens
    ''' it in the invoice form to be completed and sent.
    ''' </summary>
    Public Sub CreaTD16DaformAcq(ByVal NTestata As Object, ByVal DataRicezione As Object, ByVal IdSdi As Object, ByVal Numero As Object, ByVal Data As Object, ByVal Tipo As String, ByVal FormPadre As Object)
        Try
            Dim Imponibili As New List(Of Decimal)
            Dim Rs As New ADODB.Recordset
            Rs.Open(ComandoRicevute("SELECT IMPONIBILEIMPORTO FROM R_DATIRIEPILOGO WHERE CODICEAZ=? AND NTESTATA=? AND NATURA LIKE 'N6%'", CodAnaAzienda, NTestata), , 1, 1)
            Do While Not Rs.EOF
                If IsNumeric(Rs.Fields("IMPONIBILEIMPORTO").Value) Then Imponibili.Add(CDec(Rs.Fields("IMPONIBILEIMPORTO").Value))
                Rs.MoveNext()
            Loop
            Rs.Close()
            If Imponibili.Count = 0 Then
                MsgBox("Il documento non ha riepiloghi con natura N6 (inversione contabile)", MsgBoxStyle.Information, "Controllo:")
                Exit Sub
            End If
            Dim DataFattura As String = If(IsDate(Data), Format(CDate(Data), "dd/MM/yyyy"), Data & "")
            If MsgBox("Vuoi emettere il documento TD16 di integrazione della fattura nr. " & Numero & " del " & DataFattura & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Controllo:") <> MsgBoxResult.Yes Then Exit Sub

            Dim Nuova As Long = NumeraTestata()
            ' The supplier of the received invoice becomes the party of the new document.
            Dim Origine As New ADODB.Recordset
            Origine.Open(ComandoRicevute("SELECT * FROM T_CESSIONARIO WHERE CODICEAZ=? AND NTESTATA=?", CodAnaAzienda, NTestata), , 1, 1)
            Dim Destinazione As New ADODB.Recordset
            Destinazione.Open(ComandoRicevute("SELECT * FROM T_CESSIONARIO WHERE CODICEAZ=? AND NTESTATA=?", CodAnaAzienda, Nuova), , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            Destinazione.AddNew()
            If Not Origine.EOF Then
                For i As Integer = 0 To Origine.Fields.Count - 1
                    Dim Nome As String = UCase(Origine.Fields(i).Name)
                    If Nome = "ID" OrElse Nome = "NTESTATA" OrElse Nome = "PROGRESSIVOINVIO" OrElse IsDBNull(Origine.Fields(i).Value) Then Continue For
                    Try
                        Destinazione.Fields(Origine.Fields(i).Name).Value = Origine.Fields(i).Value
                    Catch
                    End Try
                Next
            End If
            Destinazione.Fields("CODICEAZ").Value = CodAnaAzienda
            Destinazione.Fields("NTESTATA").Value = Nuova
            Destinazione.Update()
            Destinazione.Close()
            Origine.Close()

            Dim Testa As New ADODB.Recordset
            Testa.Open(ComandoRicevute("SELECT * FROM T_DATIGENERALI WHERE CODICEAZ=? AND NTESTATA=?", CodAnaAzienda, Nuova), , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            Testa.AddNew()
            Testa.Fields("CODICEAZ").Value = CodAnaAzienda
            Testa.Fields("NTESTATA").Value = Nuova
            Testa.Fields("TIPOAV").Value = "V"
            Testa.Fields("TIPODOC").Value = "TD16"
            Testa.Fields("DIVISA").Value = "EUR"
            Testa.Fields("DATA").Value = Today
            Testa.Fields("DATAREALE").Value = Today
            Testa.Update()
            Testa.Close()

            Dim Righe As New ADODB.Recordset
            Righe.Open(ComandoRicevute("SELECT * FROM R_DATIBENISERVIZI WHERE CODICEAZ=? AND NTESTATA=?", CodAnaAzienda, Nuova), , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            For i As Integer = 0 To Imponibili.Count - 1
                Righe.AddNew()
                Righe.Fields("CODICEAZ").Value = CodAnaAzienda
                Righe.Fields("NTESTATA").Value = Nuova
                Righe.Fields("NRIGO").Value = i + 1
                Righe.Fields("NUMEROLINEA").Value = CStr(i + 1)
                Righe.Fields("DESCRIZIONE").Value = "Integrazione fattura nr. " & Numero & " del " & DataFattura & If(Len(IdSdi & "") > 0, " (SdI " & IdSdi & ")", "")
                Righe.Fields("QTA").Value = Format(1D, "0.00")
                Righe.Fields("PREZZOUNITARIO").Value = Format(Imponibili(i), "0.00")
                Righe.Fields("PREZZOTOTALE").Value = Format(Imponibili(i), "0.00")
                Righe.Fields("ALIQUOTAIVA").Value = Format(22D, "0.00")
                Righe.Update()
            Next
            Righe.Close()

            Dim Collegata As New ADODB.Recordset
            Collegata.Open(ComandoRicevute("SELECT * FROM R_FATTURECOLLEGATE WHERE CODICEAZ=? AND NTESTATA=?", CodAnaAzienda, Nuova), , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            Collegata.AddNew()
            Collegata.Fields("CODICEAZ").Value = CodAnaAzienda
            Collegata.Fields("NTESTATA").Value = Nuova
            Collegata.Fields("NRIGO").Value = 1
            Collegata.Fields("NUMEROORDINE").Value = Numero & ""
            Collegata.Fields("DATAORDINE").Value = DataFattura
            Collegata.Update()
            Collegata.Close()

            Dim Frm As New frmFatturadev
            Frm.NTestata = Nuova
            Frm.NumeratoriAggiornati = False
            Frm.ApriFormInvioTD16 = True
            If FormPadre Is Nothing Then Frm.Show() Else Frm.Show(FormPadre)
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "CreaTD16DaformAcq", False)
        End Try
    End Sub
End Module
