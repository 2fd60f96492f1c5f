Imports ADODB
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid.Views.Grid
Imports System.IO
Imports System.Threading

' The workspace of issued invoices (hosted by frmEmesseDEV): the list by state on its three pages,
' the handlers of its ribbon, grid and timer, and the jobs of its commands that no file held: create
' the XML, sign, send, receipts, forced states, export, preservation.
Partial Public Class frmInvioMassivoXMLDEV

    ''' <summary>Names of the states, by STATONUMERICO (0 = compiled … 5 = discarded).</summary>
    Private Shared ReadOnly NomiStato As String() = {"1 - Compilata", "2 - Xml", "3 - Firmata", "4 - Inviata", "5 - Ricevuta", "6 - Scartata"}

    ''' <summary>The receipt download that runs in the background, watched by TimerRicevute.</summary>
    Private ThreadRicevute As Thread
    ''' <summary>Receipts found by the last download, and whether it was asked by the user (message at the end).</summary>
    Private RicevuteScaricate As Integer
    Private RicevuteConMessaggio As Boolean

    ''' <summary>
    ''' Opens the workspace: the period (first day of the previous month to today), the test-exchange
    ''' label, the signing program, and the page for Stato (1 or less: to create; 2, 3: to send; 4: sent).
    ''' </summary>
    Public Sub AttivaGestione(ByVal Stato As Integer)
        Try
            Dim Dt As Date = DateAdd(DateInterval.Month, -1, Now())
            BarEditItemDa.EditValue = New Date(Dt.Year, Dt.Month, 1)
            BarEditItemA.EditValue = Now.Date
            lblTest.Visible = AmbienteTest
            chkTutte.Checked = True
            VerificaProgrammaFirma()
            Select Case Stato
                Case 2, 3
                    ElencaFattureFirmaInviare()
                Case 4
                    ElencaFattureInviate()
                Case Else
                    ElencaFatture()
            End Select
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "AttivaGestione", False)
        End Try
    End Sub

    ''' <summary>Page "Documenti da creare": invoices compiled or with their XML, not yet signed or sent.</summary>
    Public Sub ElencaFatture()
        Pagina(NavigationBarItemXml)
    End Sub

    ''' <summary>Page "Documenti da inviare": invoices with their XML (signed or not), not yet sent.</summary>
    Public Sub ElencaFattureFirmaInviare()
        Pagina(NavigationBarItemInvia)
    End Sub

    ''' <summary>Page "Documenti inviati": invoices sent, with their receipts, filtered by the checks of the Filtro page.</summary>
    Public Sub ElencaFattureInviate()
        Pagina(NavigationBarItemInviati)
    End Sub

    ''' <summary>Selects a page and gives the ribbon the commands of that page.</summary>
    Private Sub Pagina(ByVal Voce As DevExpress.XtraBars.Navigation.NavigationBarItem)
        If OfficeNavigationBarMenu.SelectedItem IsNot Voce Then OfficeNavigationBarMenu.SelectedItem = Voce
        Dim Tag As String = Voce.Tag
        ' cmdInvia makes the XML on the first page and sends it on the second.
        cmdInvia.Caption = If(Tag = "Documenti da inviare", "Invia file xml", "Crea file XML")
        cmdInvia.Enabled = Tag <> "Documenti inviati"
        cmdFirma.Enabled = Tag = "Documenti da inviare"
        cmdImportFirmati.Enabled = Tag = "Documenti da inviare"
        cmbVerifica.Enabled = Tag = "Documenti inviati"
        RibbonPageGroupInviati.Visible = Tag = "Documenti inviati"
        AggiornaLista()
    End Sub

    ''' <summary>
    ''' Fills the list of the selected page: the company's issued invoices (T_DATIGENERALI, TIPOAV V)
    ''' of the period, with recipient (T_CESSIONARIO), file and exchange state (FILECREATI) and other
    ''' receipts (ALTRERICEVUTE). An invoice with no date is always shown.
    ''' </summary>
    Public Sub AggiornaLista()
        Try
            Dim Tag As String = ""
            If OfficeNavigationBarMenu.SelectedItem IsNot Nothing Then Tag = OfficeNavigationBarMenu.SelectedItem.Tag
            Dim Da As Date = Date.MinValue
            Dim A As Date = Date.MaxValue
            If IsDate(BarEditItemDa.EditValue) Then Da = CDate(BarEditItemDa.EditValue).Date
            If IsDate(BarEditItemA.EditValue) Then A = CDate(BarEditItemA.EditValue).Date

            Dim T As New DataTable("LISTA")
            For Each C As String In {"Stato", "Cessionario", "TipoDocumento", "Numero", "ERRORE", "CodiceFiscale", "PartitaIVA", "TIPOINVIO", "NOMEFILEXML", "NOMEFILEFIRMATO", "COMANDOVERIFICA", "APRIRICEVUTE", "RIFERIMENTISDI", "ERRORESDI", "NOMEFILERICEVUTA", "NOMEFILESCARTO", "ALTRERICEVUTE", "IDENTIFICATIVOSDI"}
                T.Columns.Add(C, GetType(String))
            Next
            T.Columns.Add("NTESTATA", GetType(Long))
            T.Columns.Add("PROGRESSIVOINVIO", GetType(Long))
            T.Columns.Add("Data", GetType(Date))
            T.Columns.Add("TOTALEDOC", GetType(Decimal))
            T.Columns.Add("STATONUMERICO", GetType(Integer))
            T.Columns.Add("MANCATACONSEGNA", GetType(Boolean))

            Dim Cessionari As DataTable = Tabella("SELECT * FROM T_CESSIONARIO WHERE CODICEAZ=?")
            Dim File As DataTable = Tabella("SELECT * FROM FILECREATI WHERE CODICEAZ=?")
            Dim Altre As DataTable = Tabella("SELECT * FROM ALTRERICEVUTE WHERE CODICEAZ=?")
            Dim Testate As DataTable = Tabella("SELECT * FROM T_DATIGENERALI WHERE CODICEAZ=? AND (TIPOAV='V' OR TIPOAV IS NULL) ORDER BY NTESTATA")

            For Each R As DataRow In Testate.Rows
                Dim DataDoc As Object = DBNull.Value
                If Not IsDBNull(R("DATAREALE")) Then
                    DataDoc = CDate(R("DATAREALE")).Date
                ElseIf IsDate(Testo(R("DATA"))) Then
                    DataDoc = CDate(Testo(R("DATA"))).Date
                End If
                If Not IsDBNull(DataDoc) AndAlso (DataDoc < Da OrElse DataDoc > A) Then Continue For
                If NTestataJalvevio > 0 AndAlso (IsDBNull(R("NTESTATAABACO")) OrElse CLng(R("NTESTATAABACO")) <> NTestataJalvevio) Then Continue For

                Dim Riga As DataRow = T.NewRow()
                Riga("NTESTATA") = R("NTESTATA")
                Riga("PROGRESSIVOINVIO") = If(IsDBNull(R("PROGRESSIVOINVIO")), 0, R("PROGRESSIVOINVIO"))
                Riga("TipoDocumento") = Testo(R("TIPODOC"))
                Riga("Data") = DataDoc
                Riga("Numero") = Testo(R("NUMERO"))
                Riga("ERRORE") = If(Vero(R("ERRORI")), "Errori", "")
                If IsNumeric(Testo(R("IMPORTOTOTALEDOCUMENTO"))) Then Riga("TOTALEDOC") = CDec(Testo(R("IMPORTOTOTALEDOCUMENTO")))
                Riga("TIPOINVIO") = TipoInvioAz

                For Each C As DataRow In Righe(Cessionari, "NTESTATA", Numero(R("NTESTATA")))
                    Riga("Cessionario") = Trim(Testo(C("RAGIONESOCIALE")) & " " & Testo(C("COGNOME")) & " " & Testo(C("NOME")))
                    Riga("CodiceFiscale") = Testo(C("CODICEFISCALE"))
                    Riga("PartitaIVA") = Testo(C("PARTITAIVA"))
                Next

                Dim Stato As Integer = 0
                For Each F As DataRow In Righe(File, "PROGRESSIVOINVIO", CLng(Riga("PROGRESSIVOINVIO")))
                    Riga("NOMEFILEXML") = Testo(F("NOMEFILEXML"))
                    Riga("NOMEFILEFIRMATO") = Testo(F("NOMEFILEFIRMATO"))
                    Riga("NOMEFILERICEVUTA") = Testo(F("NOMEFILERICEVUTA"))
                    Riga("NOMEFILESCARTO") = Testo(F("NOMEFILESCARTO"))
                    Riga("ERRORESDI") = Testo(F("ERRORESDI"))
                    Riga("IDENTIFICATIVOSDI") = Testo(F("IDENTIFICATIVOSDI"))
                    Riga("MANCATACONSEGNA") = Vero(F("MC"))
                    If Len(Testo(Riga("IDENTIFICATIVOSDI"))) > 0 Then Riga("RIFERIMENTISDI") = "Id " & Riga("IDENTIFICATIVOSDI") & " del " & Testo(F("DATAORARICEZIONE"))
                    If Len(Testo(Riga("NOMEFILEXML"))) > 0 Then Stato = 1
                    If Len(Testo(Riga("NOMEFILEFIRMATO"))) > 0 Then Stato = 2
                    If Len(Testo(Riga("IDENTIFICATIVOSDI"))) > 0 Then Stato = 3
                    If Len(Testo(Riga("NOMEFILERICEVUTA"))) > 0 Then Stato = 4
                    If Len(Testo(Riga("NOMEFILESCARTO"))) > 0 Then Stato = 5
                    ' A state forced by the user wins over the one the files give.
                    For N As Integer = 1 To 4
                        If Vero(F("FORZASTATO" & N)) Then Stato = N - 1
                    Next
                Next
                Dim AltreNomi As New List(Of String)
                For Each AR As DataRow In Righe(Altre, "PROGRESSIVOINVIO", CLng(Riga("PROGRESSIVOINVIO")))
                    AltreNomi.Add(Testo(AR("NOMEFILERICEVUTA")))
                Next
                Riga("ALTRERICEVUTE") = String.Join("; ", AltreNomi)
                Riga("STATONUMERICO") = Stato
                Riga("Stato") = NomiStato(Stato)
                If Stato = 3 Then Riga("COMANDOVERIFICA") = "Verifica ricevute"
                If Len(Testo(Riga("NOMEFILERICEVUTA"))) > 0 OrElse Len(Testo(Riga("NOMEFILESCARTO"))) > 0 Then Riga("APRIRICEVUTE") = "Apri ricevuta"

                Select Case Tag
                    Case "Documenti da creare"
                        If Stato > 1 Then Continue For
                    Case "Documenti da inviare"
                        If Stato < 1 OrElse Stato > 2 Then Continue For
                    Case "Documenti inviati"
                        If Stato < 3 Then Continue For
                        If Not chkTutte.Checked Then
                            If Not ((chkInviate.Checked AndAlso Stato = 3) OrElse (chkRicevute.Checked AndAlso Stato = 4) OrElse (chkScartate.Checked AndAlso Stato = 5) OrElse (chkMC.Checked AndAlso CBool(Riga("MANCATACONSEGNA")))) Then Continue For
                        End If
                End Select
                T.Rows.Add(Riga)
            Next
            TabellaLista = T
            rptcElencoControl.DataSource = TabellaLista
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "AggiornaLista", False)
        End Try
    End Sub

    ''' <summary>The rows of a query on Base whose only parameter is the company code.</summary>
    Private Function Tabella(ByVal Sql As String) As DataTable
        Return TabellaParametri(Sql, CodAnaAzienda)
    End Function

    ''' <summary>The rows of T whose numeric column Colonna holds N.</summary>
    Private Shared Function Righe(ByVal T As DataTable, ByVal Colonna As String, ByVal N As Long) As List(Of DataRow)
        Return T.Rows.Cast(Of DataRow).Where(Function(R) Numero(R(Colonna)) = N).ToList()
    End Function

    Private Shared Function Numero(ByVal V As Object) As Long
        If V Is Nothing OrElse IsDBNull(V) OrElse Not IsNumeric(V) Then Return -1
        Return CLng(V)
    End Function

    Private Shared Function Testo(ByVal V As Object) As String
        If V Is Nothing OrElse IsDBNull(V) Then Return ""
        Return CStr(V)
    End Function

    Private Shared Function Vero(ByVal V As Object) As Boolean
        If V Is Nothing OrElse IsDBNull(V) Then Return False
        Try
            Return CBool(V)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>The row under the mouse, or the focused one; Nothing when there is none.</summary>
    Private Function RigaCorrente() As DataRowView
        Try
            If rptcElencoView.IsValidRowHandle(RigaMouse) Then Return rptcElencoView.GetRow(RigaMouse)
            Return rptcElencoView.GetFocusedRow()
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>The selected rows; with none selected, the focused one.</summary>
    Private Function RigheSelezionate() As List(Of DataRowView)
        Dim Righe As New List(Of DataRowView)
        For Each H As Integer In rptcElencoView.GetSelectedRows()
            Dim R As DataRowView = rptcElencoView.GetRow(H)
            If R IsNot Nothing Then Righe.Add(R)
        Next
        If Righe.Count = 0 Then
            Dim R As DataRowView = RigaCorrente()
            If R IsNot Nothing Then Righe.Add(R)
        End If
        Return Righe
    End Function

    '--- ribbon, navigation, grid ------------------------------------------------------------------

    Private Sub RibbonControlMenu_ItemClick(sender As Object, e As ItemClickEventArgs) Handles RibbonControlMenu.ItemClick
        ' Sub-menus only open; every other item is dispatched by its caption.
        If TypeOf e.Item Is BarSubItem Then Exit Sub
        Select Case e.Item.Caption
            Case "Crea file XML"
                CreaXmlSelezionati()
            Case "Invia file xml"
                InviaSelezionati()
            Case "Firma file xml"
                FirmaSelezionati()
            Case "Importa file firmati"
                ImportaFirmati()
            Case "Verifica nuove ricevute"
                VerificaRicevute()
            Case "Aggiorna"
                AggiornaLista()
            Case "1 - Compilata", "2 - Xml", "3 - Firmata", "4 - Inviata"
                ForzaStato(CInt(Mid(e.Item.Caption, 1, 1)))
            Case "Tutti"
                If chkTutte.Checked Then
                    chkInviate.Checked = False
                    chkRicevute.Checked = False
                    chkScartate.Checked = False
                    chkMC.Checked = False
                End If
                AggiornaLista()
            Case "Inviate", "Ricevute", "Scartate", "Mancata consegna"
                chkTutte.Checked = Not (chkInviate.Checked Or chkRicevute.Checked Or chkScartate.Checked Or chkMC.Checked)
                AggiornaLista()
            Case Else
                ComandiMenu(e.Item.Caption)
        End Select
    End Sub

    Private Sub RibbonControlMenu_Click(sender As Object, e As EventArgs) Handles RibbonControlMenu.Click
        ' The work is done by ItemClick.
    End Sub

    Private Sub OfficeNavigationBarMenu_ItemClick(sender As Object, e As DevExpress.XtraBars.Navigation.NavigationBarItemEventArgs) Handles OfficeNavigationBarMenu.ItemClick
        Select Case CStr(e.Item.Tag)
            Case "Documenti da inviare"
                ElencaFattureFirmaInviare()
            Case "Documenti inviati"
                ElencaFattureInviate()
            Case Else
                ElencaFatture()
        End Select
    End Sub

    Private Sub OfficeNavigationBarMenu_Click(sender As Object, e As EventArgs) Handles OfficeNavigationBarMenu.Click
        ' The page is changed by ItemClick.
    End Sub

    Private Sub rptcElencoControl_Click(sender As Object, e As EventArgs) Handles rptcElencoControl.Click
        RigaMouse = rptcElencoView.FocusedRowHandle
    End Sub

    Private Sub rptcElencoControl_DoubleClick(sender As Object, e As EventArgs) Handles rptcElencoControl.DoubleClick
        ComandiMenu("Modifica fattura")
    End Sub

    Private Sub rptcElencoControl_MouseDown(sender As Object, e As MouseEventArgs) Handles rptcElencoControl.MouseDown
        Dim Info = rptcElencoView.CalcHitInfo(e.Location)
        If Info.InRow Then RigaMouse = Info.RowHandle
        If e.Button = MouseButtons.Right Then MDESTRO.ShowPopup(rptcElencoControl.PointToScreen(e.Location))
    End Sub

    Private Sub rptcElencoView_PrintInitialize(sender As Object, e As DevExpress.XtraGrid.Views.Base.PrintInitializeEventArgs) Handles rptcElencoView.PrintInitialize
        Try
            ImpostaAnteprimaListe(e.PrintingSystem, True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>The state cell takes the colour of its state in the legend (Legenda page), or of the errors.</summary>
    Private Sub rptcElencoView_RowCellStyle(sender As Object, e As RowCellStyleEventArgs) Handles rptcElencoView.RowCellStyle
        If e.Column IsNot GridColumn1 Then Exit Sub
        Dim R As DataRowView = rptcElencoView.GetRow(e.RowHandle)
        If R Is Nothing Then Exit Sub
        Dim Legenda As BarItem() = {lblstato0, lblstato1, lblstato2, lblStato3, lblStato4, lblStato5}
        Dim Voce As BarItem = Legenda(CInt(R("STATONUMERICO")))
        If Len(Testo(R("ERRORESDI"))) > 0 OrElse Len(Testo(R("ERRORE"))) > 0 Then Voce = lblstatoErrore
        e.Appearance.BackColor = Voce.ItemAppearance.Normal.BackColor
    End Sub

    ''' <summary>An invoice not delivered to its recipient (MC) is shown in italics.</summary>
    Private Sub rptcElencoView_RowStyle(sender As Object, e As RowStyleEventArgs) Handles rptcElencoView.RowStyle
        Dim R As DataRowView = rptcElencoView.GetRow(e.RowHandle)
        If R Is Nothing Then Exit Sub
        If Vero(R("MANCATACONSEGNA")) Then e.Appearance.Font = New Font(rptcElencoControl.Font, FontStyle.Italic)
    End Sub

    ''' <summary>"Verifica ricevute" in a row: the receipts of that invoice alone.</summary>
    Private Sub lblCOMANDOVERIFICA_Click(sender As Object, e As EventArgs) Handles lblCOMANDOVERIFICA.Click
        Dim R As DataRowView = rptcElencoView.GetFocusedRow()
        If R Is Nothing OrElse Len(Testo(R("IDENTIFICATIVOSDI"))) = 0 Then Exit Sub
        Dim Invio As New clsInvioSDI
        Invio.ScaricaRicevuteSDI(CLng(R("PROGRESSIVOINVIO")), DataDocumento(R), True)
        AggiornaLista()
    End Sub

    ''' <summary>"Apri ricevuta" in a row: the receipt (or the discard notice) of that invoice.</summary>
    Private Sub lblAPRIRICEVUTE_Click(sender As Object, e As EventArgs) Handles lblAPRIRICEVUTE.Click
        Dim R As DataRowView = rptcElencoView.GetFocusedRow()
        If R Is Nothing Then Exit Sub
        Dim Nome As String = Testo(R("NOMEFILESCARTO"))
        If Len(Testo(R("NOMEFILERICEVUTA"))) > 0 Then Nome = Testo(R("NOMEFILERICEVUTA"))
        ApriRicevutaSDI(PathAllegati & "\RicevuteSDI\" & Format(CLng(R("PROGRESSIVOINVIO")), "0000000000") & "\" & Nome, CLng(R("PROGRESSIVOINVIO")))
    End Sub

    Private Shared Function DataDocumento(ByVal R As DataRowView) As Date
        If IsDBNull(R("Data")) Then Return Now.Date
        Return CDate(R("Data"))
    End Function

    '--- create, sign, send --------------------------------------------------------------------------

    ''' <summary>"Crea file XML": the XML of each selected invoice that passes the formal check.</summary>
    Private Sub CreaXmlSelezionati()
        Dim Righe As List(Of DataRowView) = RigheSelezionate()
        If Righe.Count = 0 Then
            MsgBox("Nessuna fattura selezionata", MsgBoxStyle.Information, "Controllo:")
            Exit Sub
        End If
        ' The log of the checks is named after the current time, as ComandiMenu names it.
        NfileLOG = System.Text.RegularExpressions.Regex.Replace(Now.ToString, "[/.:\\ ]", "") & ".txt"
        For Each R As DataRowView In Righe
            If ControlloFormale(CLng(R("NTESTATA")), True, False, True) = True Then
                CreaFileXML(CLng(R("NTESTATA")), CLng(R("PROGRESSIVOINVIO")), False, False, False)
            End If
        Next
        ApriLog(-1)
        AggiornaLista()
    End Sub

    ''' <summary>The path of a file of the FileXml folder, where 002 archives the invoices' files.</summary>
    Private Shared Function PercorsoXml(ByVal Nome As String) As String
        Return CartellaDtb & "\Filexml\" & Nome
    End Function

    ''' <summary>The signing program set in OPZIONI (the first path given), or "".</summary>
    Private Function ProgrammaFirma() As String
        ProgrammaFirma = ""
        Dim Rs As New ADODB.Recordset
        Rs.Open("SELECT * FROM OPZIONI", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
        If Not Rs.EOF Then
            For Each Campo As String In {"DIKE", "ARUBA", "FIRMACERTA", "FILEPROTECTOR", "ALTRO"}
                Try
                    If Len(Testo(Rs.Fields(Campo).Value)) > 0 Then
                        ProgrammaFirma = Testo(Rs.Fields(Campo).Value)
                        Exit For
                    End If
                Catch ex As Exception
                End Try
            Next
        End If
        Rs.Close()
    End Function

    ''' <summary>
    ''' "Firma file xml": the signing program of OPZIONI is given each selected XML and waited for;
    ''' the signed copy it leaves beside the file (name.xml.p7m) is recorded in FILECREATI.
    ''' </summary>
    Private Sub FirmaSelezionati()
        Try
            Dim Programma As String = ProgrammaFirma()
            If Len(Programma) = 0 OrElse Not File.Exists(Programma) Then
                MsgBox("Nessun programma di firma trovato, impostarlo in Opzioni di firma", MsgBoxStyle.Information, "Controllo:")
                Exit Sub
            End If
            Dim Firmati As Integer = 0
            For Each R As DataRowView In RigheSelezionate()
                If Len(Testo(R("NOMEFILEXML"))) = 0 Then Continue For
                Dim Xml As String = PercorsoXml(R("NOMEFILEXML"))
                If Not File.Exists(Xml) Then
                    MsgBox("File " & Xml & " non trovato", MsgBoxStyle.Information, "Controllo:")
                    Continue For
                End If
                Dim Psi As New Diagnostics.ProcessStartInfo(Programma, """" & Xml.Replace("\"c, Path.DirectorySeparatorChar) & """") With {.UseShellExecute = False}
                Using P As Diagnostics.Process = Diagnostics.Process.Start(Psi)
                    P.WaitForExit()
                End Using
                If File.Exists(Xml & ".p7m") Then
                    RegistraFirmato(CLng(R("PROGRESSIVOINVIO")), Path.GetFileName(Xml) & ".p7m")
                    Firmati += 1
                End If
            Next
            AggiornaLista()
            MsgBox("File firmati: " & Firmati, MsgBoxStyle.Information, "Controllo:")
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "FirmaSelezionati", False)
        End Try
    End Sub

    Private Sub RegistraFirmato(ByVal ProgressivoInvio As Long, ByVal NomeFirmato As String)
        Dim Rs As New ADODB.Recordset
        Rs.Open(Comando("SELECT * FROM FILECREATI WHERE CODICEAZ=? AND PROGRESSIVOINVIO=?", CodAnaAzienda, ProgressivoInvio), , CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        If Not Rs.EOF Then
            Rs.Fields("NOMEFILEFIRMATO").Value = NomeFirmato
            Rs.Update()
        End If
        Rs.Close()
    End Sub

    ''' <summary>"Importa file firmati": signed copies (.xml.p7m) signed elsewhere, matched to their XML by name.</summary>
    Private Sub ImportaFirmati()
        Dim Dlg As New OpenFileDialog With {.Multiselect = True, .Filter = "File firmati (*.p7m)|*.p7m"}
        If Dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
        Dim Importati As Integer = 0
        Dim File As DataTable = Tabella("SELECT * FROM FILECREATI WHERE CODICEAZ=?")
        For Each Nome As String In Dlg.FileNames
            Dim Xml As String = Path.GetFileNameWithoutExtension(Nome)
            For Each F As DataRow In File.Rows
                If String.Equals(Testo(F("NOMEFILEXML")), Xml, StringComparison.OrdinalIgnoreCase) Then
                    IO.File.Copy(Nome, PercorsoXml(Xml & ".p7m"), True)
                    RegistraFirmato(CLng(F("PROGRESSIVOINVIO")), Xml & ".p7m")
                    Importati += 1
                End If
            Next
        Next
        AggiornaLista()
        MsgBox("File firmati importati: " & Importati, MsgBoxStyle.Information, "Controllo:")
    End Sub

    ''' <summary>
    ''' "Invia file xml": each selected file (the signed copy when there is one) goes to the exchange
    ''' system through clsInvioSDI, which writes the outcome to FILECREATI. Not in the demo version.
    ''' </summary>
    Private Sub InviaSelezionati()
        Try
            If VersioneDemo(True) Then Exit Sub
            Dim Righe As List(Of DataRowView) = RigheSelezionate().Where(Function(R) Len(Testo(R("NOMEFILEXML"))) > 0).ToList()
            If Righe.Count = 0 Then
                MsgBox("Nessun file xml selezionato", MsgBoxStyle.Information, "Controllo:")
                Exit Sub
            End If
            If MsgBox("Confermi l'invio al sistema di interscambio di " & Righe.Count & " documenti?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Controllo:") = MsgBoxResult.No Then Exit Sub
            If Not GuidAutorizzatoPIVA Then GuidAutorizzatoPIVA = VerificaGiudPartitaIVAAutorizzato()
            If Not GuidAutorizzato Then GuidAutorizzato = VerificaGiudAutorizzato()
            Dim Invio As New clsInvioSDI
            Dim Inviati As Integer = 0
            For Each R As DataRowView In Righe
                Dim Nome As String = PercorsoXml(R("NOMEFILEXML"))
                If Len(Testo(R("NOMEFILEFIRMATO"))) > 0 AndAlso File.Exists(PercorsoXml(R("NOMEFILEFIRMATO"))) Then Nome = PercorsoXml(R("NOMEFILEFIRMATO"))
                If Not File.Exists(Nome) Then
                    MsgBox("File " & Nome & " non trovato", MsgBoxStyle.Information, "Controllo:")
                    Continue For
                End If
                Dim Esito As Boolean
                If AmbienteTest Then
                    Esito = Invio.InviaDocumentoASdiTest(Nome, CLng(R("PROGRESSIVOINVIO")), CLng(R("NTESTATA")))
                Else
                    Esito = Invio.InviaDocumentoASdi(Nome, CLng(R("PROGRESSIVOINVIO")), CLng(R("NTESTATA")))
                End If
                If Esito Then Inviati += 1
            Next
            AggiornaLista()
            MsgBox("Documenti inviati: " & Inviati & " di " & Righe.Count, MsgBoxStyle.Information, "Controllo:")
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "InviaSelezionati", False)
        End Try
    End Sub

    ''' <summary>"Forza stato": the state the user gives to the selected invoices, kept until a receipt comes.</summary>
    Private Sub ForzaStato(ByVal N As Integer)
        For Each R As DataRowView In RigheSelezionate()
            Dim Rs As New ADODB.Recordset
            Rs.Open(Comando("SELECT * FROM FILECREATI WHERE CODICEAZ=? AND PROGRESSIVOINVIO=?", CodAnaAzienda, CLng(R("PROGRESSIVOINVIO"))), , CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            If Not Rs.EOF Then
                For I As Integer = 1 To 4
                    Rs.Fields("FORZASTATO" & I).Value = (I = N)
                Next
                Rs.Update()
            End If
            Rs.Close()
        Next
        AggiornaLista()
    End Sub

    ''' <summary>A command on Base with its values as positional parameters.</summary>
    Private Function Comando(ByVal Sql As String, ParamArray Valori() As Object) As ADODB.Command
        Dim Cmd As New ADODB.Command
        Cmd.ActiveConnection = Base
        Cmd.CommandText = Sql
        For Each V As Object In Valori
            Cmd.Parameters.Append(Cmd.CreateParameter("", If(TypeOf V Is String, DataTypeEnum.adVarWChar, DataTypeEnum.adInteger), ParameterDirectionEnum.adParamInput, Math.Max(1, Len(CStr(V))), V))
        Next
        Return Cmd
    End Function

    '--- receipts ------------------------------------------------------------------------------------

    ''' <summary>
    ''' "Verifica nuove ricevute": the receipts of every sent invoice still waiting for one are asked
    ''' of the relay in the background (clsInvioSDI.ScaricaRicevuteSDI); TimerRicevute waits for the
    ''' end, refreshes the list and tells how many came. Asked again while running, it runs once more after.
    ''' </summary>
    Public Sub VerificaRicevute()
        If ThreadRicevute IsNot Nothing AndAlso ThreadRicevute.IsAlive Then
            RicontrollaRicevute = True
            Exit Sub
        End If
        Dim Attesa As New List(Of KeyValuePair(Of Long, Date))
        Dim Date_ As New Dictionary(Of Long, Date)
        For Each R As DataRow In Tabella("SELECT * FROM T_DATIGENERALI WHERE CODICEAZ=?").Rows
            If IsDBNull(R("PROGRESSIVOINVIO")) Then Continue For
            Dim D As Date = Now.Date
            If Not IsDBNull(R("DATAREALE")) Then D = CDate(R("DATAREALE"))
            Date_(CLng(R("PROGRESSIVOINVIO"))) = D
        Next
        For Each F As DataRow In Tabella("SELECT * FROM FILECREATI WHERE CODICEAZ=?").Rows
            If Len(Testo(F("IDENTIFICATIVOSDI"))) = 0 OrElse Len(Testo(F("NOMEFILERICEVUTA"))) > 0 OrElse Len(Testo(F("NOMEFILESCARTO"))) > 0 Then Continue For
            Dim PI As Long = CLng(F("PROGRESSIVOINVIO"))
            Attesa.Add(New KeyValuePair(Of Long, Date)(PI, If(Date_.ContainsKey(PI), Date_(PI), Now.Date)))
        Next
        RicevuteScaricate = 0
        RicevuteConMessaggio = Not DaImportatore
        ThreadRicevute = New Thread(Sub()
                                        Dim Invio As New clsInvioSDI
                                        For Each V In Attesa
                                            Invio.ScaricaRicevuteSDI(V.Key, V.Value, False)
                                            If Len(Invio.MessaggioRicevuta) > 0 AndAlso Invio.MessaggioRicevuta <> "Nessuna ricevuta trovata" Then RicevuteScaricate += 1
                                        Next
                                    End Sub)
        ThreadRicevute.IsBackground = True
        ThreadRicevute.Start()
        TimerRicevute.Enabled = True
    End Sub

    Private Sub TimerRicevute_Tick(sender As Object, e As EventArgs) Handles TimerRicevute.Tick
        If ThreadRicevute IsNot Nothing AndAlso ThreadRicevute.IsAlive Then Exit Sub
        TimerRicevute.Enabled = False
        AggiornaLista()
        If RicontrollaRicevute Then
            RicontrollaRicevute = False
            VerificaRicevute()
            Exit Sub
        End If
        If RicevuteConMessaggio Then
            MsgBox(If(RicevuteScaricate = 0, "Nessuna nuova ricevuta", "Documenti con nuove ricevute: " & RicevuteScaricate), MsgBoxStyle.Information, "Controllo:")
        End If
    End Sub

    ''' <summary>
    ''' True when the receipt being imported belongs to the selected invoice: its name holds the
    ''' invoice's send number (PINVIONOME) between underscores; otherwise the user decides.
    ''' </summary>
    Private Function ControlloImportRicevuta(ByVal NomefileRicevuta As String, ByVal Pinvionome As String) As Boolean
        If Len(Pinvionome) = 0 OrElse InStr(1, NomefileRicevuta, "_" & Pinvionome & "_", CompareMethod.Text) > 0 Then Return True
        Return MsgBox("La ricevuta " & NomefileRicevuta & " non sembra riferita al documento selezionato (" & Pinvionome & "), vuoi importarla comunque?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Controllo:") = MsgBoxResult.Yes
    End Function

    ''' <summary>True when the company has invoices in the list (the V4 hub opens its page of issued invoices then).</summary>
    Public Function ImportateFatturedaWB() As Boolean
        Return TabellaLista IsNot Nothing AndAlso TabellaLista.Rows.Count > 0
    End Function

    '--- other commands --------------------------------------------------------------------------------

    Private Sub Modifica(ByVal Riga As Integer)
        Dim R As DataRowView = Nothing
        Try
            R = rptcElencoView.GetRow(Riga)
        Catch ex As Exception
        End Try
        If R Is Nothing Then R = rptcElencoView.GetFocusedRow()
        If R Is Nothing Then Exit Sub
        Dim NewForm As New frmFatturadev
        NewForm.NTestata = CLng(R("NTESTATA"))
        NewForm.Show(Me)
    End Sub

    ''' <summary>Deletes the invoice NTestata from every table of the invoice, and its FILECREATI row.</summary>
    Private Sub EliminaFattura(ByVal Ntestata As Long)
        Dim CodAzSql As String = Replace(CodAnaAzienda, "'", "''")
        Dim PI As Long = -1
        For Each R As DataRow In Righe(Tabella("SELECT * FROM T_DATIGENERALI WHERE CODICEAZ=?"), "NTESTATA", Ntestata)
            If Not IsDBNull(R("PROGRESSIVOINVIO")) Then PI = CLng(R("PROGRESSIVOINVIO"))
        Next
        ' The deletes go through Execute, as in EliminaFatt, since a command cannot run them.
        For Each T As String In {"R_altriDatiGestionali", "R_ArticoliFornitore", "R_Cassa_previdenziale", "R_Contratti", "R_Convenzioni", "R_DatiBeniServizi", "R_DATIRIEPILOGO", "R_DDT", "R_Fatturecollegate", "R_LineaDDT", "R_Ordini", "R_Ricezioni", "R_Sconti", "R_ScontiMaggiorazione", "T_Cessionario", "T_DatiGenerali", "T_DatiPagamento", "T_TRASPORTO"}
            Base.Execute(ConvSQL("DELETE * FROM " & T & " WHERE CODICEAZ='" & CodAzSql & "' AND NTESTATA=" & Ntestata, True, False))
        Next
        If PI >= 0 Then Base.Execute(ConvSQL("DELETE * FROM FILECREATI WHERE CODICEAZ='" & CodAzSql & "' AND PROGRESSIVOINVIO=" & PI, True, False))
    End Sub

    Private Sub ImportDaCSV()
        Try
            Dim FrmImp As New frmImportaCSV
            FrmImp.ShowDialog(Me)
            AggiornaLista()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "ImportaCSV", False)
        End Try
    End Sub

    ''' <summary>
    ''' "Esporta file XML": the selected invoices' files (the signed copy when there is one) in a ZIP
    ''' for the accountant; answering No exports the documents in the CSV import format instead.
    ''' </summary>
    Private Sub EsportaFile()
        Dim Righe As List(Of DataRowView) = RigheSelezionate().Where(Function(R) Len(Testo(R("NOMEFILEXML"))) > 0).ToList()
        If Righe.Count = 0 Then
            MsgBox("Nessun documento selezionato", MsgBoxStyle.Information, "Controllo:")
            Exit Sub
        End If
        Dim Risposta As MsgBoxResult = MsgBox("Esportare i file xml in un archivio zip per il commercialista?" & vbCrLf & "(No: esporta i documenti in formato CSV)", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, "Esporta")
        If Risposta = MsgBoxResult.Cancel Then Exit Sub
        If Risposta = MsgBoxResult.No Then
            Dim Lista As New ListView
            Dim Primo As Long = 0
            For Each R As DataRowView In Righe
                Lista.Items.Add("§" & R("NTESTATA") & "§").SubItems.Add(PercorsoXml(R("NOMEFILEXML")))
                If Primo = 0 OrElse CLng(R("NTESTATA")) < Primo Then Primo = CLng(R("NTESTATA"))
            Next
            basCSV.EsportaInFormatoCSVDocumenti(Primo, Lista, False)
            Exit Sub
        End If
        Dim Salva As New SaveFileDialog With {.FileName = "Fatturexmlexport.zip", .Filter = "File zip | *.zip"}
        If Salva.ShowDialog() <> DialogResult.OK Then Exit Sub
        Dim Cartella As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ZallaFen\" & UtenteUI & "\" & Now.ToString("yyyyMMddHHmmssfff") & "exp"
        Directory.CreateDirectory(Cartella)
        For Each R As DataRowView In Righe
            Dim Nome As String = PercorsoXml(R("NOMEFILEXML"))
            If Len(Testo(R("NOMEFILEFIRMATO"))) > 0 AndAlso File.Exists(PercorsoXml(R("NOMEFILEFIRMATO"))) Then Nome = PercorsoXml(R("NOMEFILEFIRMATO"))
            If File.Exists(Nome) Then File.Copy(Nome, Cartella & "\" & Path.GetFileName(Nome), True)
        Next
        Dim Zip As New quaviRel.clsFIleFattureXml
        Zip.ApriFileXML(StrConnessione, CodAnaAzienda, CartellaDtb, PathAllegati, UtenteUI)
        Dim Creato As String = Zip.CreaFileZIP(Cartella)
        If File.Exists(Creato) Then
            File.Copy(Creato, Salva.FileName, True)
            SaveSetting("FatturaPAUI", "Costanti", "UltimaPath", Path.GetDirectoryName(Salva.FileName))
            MsgBox("Esportazione terminata", MsgBoxStyle.Information, "Controllo:")
        Else
            MsgBox("File " & Creato & " non trovato", MsgBoxStyle.Information, "Controllo:")
        End If
    End Sub

    ''' <summary>
    ''' "Invia in conservazione": the selected sent invoices go to the preservation service (001), which
    ''' packs them and uploads them by FTP; nothing marks them in FILECREATI.
    ''' </summary>
    Private Sub Conservazione()
        Try
            If VersioneDemo(False) Then Exit Sub
            Dim Dt As New DataTable
            For Each C In {"NOMEFILE", "TIPODOCUMENTO", "DATADOCUMENTO", "CODICEFISCALECESSIONARIO", "PARTITAIVACESSIONARIO", "DENOMINAZIONECESSIONARIO",
                           "CODICEFISCALEAZ", "PARTITAIVAAZ", "DENOMINAZIONEAZ", "CODICEFISCALECEDENTE", "PARTITAIVACEDENTE", "DENOMINAZIONECEDENTE", "NUMERODOCUMENTO", "NTESTATA"}
                Dt.Columns.Add(C, If(C = "DATADOCUMENTO", GetType(Date), GetType(String)))
            Next
            Dim Az As DataRow() = Tabella("SELECT * FROM AZIENDE WHERE CODICEAZ=?").Rows.Cast(Of DataRow).ToArray()
            Dim CFAz As String = "", PIAz As String = "", NomeAz As String = ""
            If Az.Length > 0 Then
                CFAz = Testo(Az(0)("CODICEFISCALE"))
                PIAz = Testo(Az(0)("PARTITAIVA"))
                NomeAz = Trim(Testo(Az(0)("RAGIONESOCIALE")) & " " & Testo(Az(0)("COGNOME")) & " " & Testo(Az(0)("NOME")))
            End If
            For Each R As DataRowView In RigheSelezionate()
                If CInt(R("STATONUMERICO")) < 3 Then Continue For
                Dim Nome As String = PercorsoXml(R("NOMEFILEXML"))
                If Len(Testo(R("NOMEFILEFIRMATO"))) > 0 Then Nome = PercorsoXml(R("NOMEFILEFIRMATO"))
                Dt.Rows.Add(Nome, R("TipoDocumento"), DataDocumento(R), R("CodiceFiscale"), R("PartitaIVA"), R("Cessionario"), CFAz, PIAz, NomeAz, CFAz, PIAz, NomeAz, R("Numero"), CStr(R("NTESTATA")))
            Next
            If Dt.Rows.Count = 0 Then
                MsgBox("Nessun documento inviato selezionato", MsgBoxStyle.Information, "Controllo:")
                Exit Sub
            End If
            clsConservazioneDF.basCostanti.StrConnessione = StrConnessione
            clsConservazioneDF.basCostanti.CodAnaAzienda = CodAnaAzienda
            clsConservazioneDF.basCostanti.CartellaDtb = CartellaDtb
            clsConservazioneDF.basCostanti.PathAllegati = PathAllegati
            clsConservazioneDF.basCostanti.UtenteUI = UtenteUI
            clsConservazioneDF.basCostanti.CartellaTMP = Path.GetTempPath()
            If clsConservazioneDF.basCostanti.ConservaDocumenti(Dt, "", False) Then
                MsgBox("Documenti inviati in conservazione", MsgBoxStyle.Information, "Controllo:")
            End If
            AggiornaLista()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "Conservazione", False)
        End Try
    End Sub
End Class
