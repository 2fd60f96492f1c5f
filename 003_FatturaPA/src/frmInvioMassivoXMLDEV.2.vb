' Routes menu and toolbar commands for the invoice list to their actions: creating, editing,
' deleting, importing, printing and exporting invoices, importing SDI receipts, linking XML files
' and opening support forms. The target row comes from the grid. Delete works on the selected
' rows, while most single-invoice commands use RigaMouse. Those rows feed ADODB queries on the
' shared Base connection, filtered by CodAnaAzienda and keyed by NTESTATA or PROGRESSIVOINVIO.
' Commands that change data call AggiornaLista afterwards so the grid shows the new state. Every
' command first builds NfileLOG as a fresh log name. Any exception ends up in GestioneErroreNet.
Imports quaviRel.clsFIleFattureXml
Imports DevExpress.XtraBars
Imports ADODB
Imports System.IO
Imports Newtonsoft.Json
Imports System.Data.SqlClient
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports FatturaPA.frmDatiProforma
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraSplashScreen
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading.Thread
Imports System.Data
Imports System.Linq
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.ServiceModel


Partial Public Class frmInvioMassivoXMLDEV
    Inherits DevExpress.XtraEditors.XtraUserControl

    ''' <summary>
    ''' NomeMenu is matched against both internal command names such as "cmdElimina" and visible
    ''' captions such as "Elimina fatture selezionate", so both kinds of caller reach the same
    ''' branch. A name that matches no Case does nothing apart from rebuilding NfileLOG.
    ''' </summary>
    Public Sub ComandiMenu(ByVal NomeMenu As String)
        Try
            Dim Ntestata As Long
            Dim DatafatturaEl As String = ""
            Dim NumeroFatturaEl As String = ""
            Dim ProvenieneDa As String = ""
            Dim lrComando As DataRowView
            Dim RsPrincipale As New ADODB.Recordset
            ' The selection is read once, before the Select. Only the delete branch uses it; the
            ' other single-invoice commands work on the row stored in RigaMouse instead.
            Dim aRighe() As Integer = rptcElencoView.GetSelectedRows()

            ' The current date-time text is turned into a file name by removing every '/', '.',
            ' ':', '\' and space and then adding ".txt". For example, a time part such as 14:05:09
            ' becomes 140509. The import branches pass this name on as their log file.
            NfileLOG = Now.ToString
            NfileLOG = Replace(NfileLOG, "/", "")
            NfileLOG = Replace(NfileLOG, ".", "")
            NfileLOG = Replace(NfileLOG, ":", "")
            NfileLOG = Replace(NfileLOG, "\", "")
            NfileLOG = Replace(NfileLOG, " ", "")
            NfileLOG = NfileLOG & ".txt"

            Select Case NomeMenu
                Case "Invia in conservazione"
                    Conservazione()
                Case "Allinea database"
                    ' Both confirmations default to No, so pressing Enter cancels the command
                    ' before the database is touched.
                    If MsgBox("Attenzione, il programma verrà chiuso, vuoi continuare?", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Controllo:") = MsgBoxResult.No Then Exit Sub
                    If MsgBox("Attenzione, verificare che nessuno stia utilizzando la procedura, vuoi continuare?", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Controllo:") = MsgBoxResult.No Then Exit Sub


                    ' Only the first row of RELEASE is changed: Major, Minor and Revision are set
                    ' to "1", "0" and "0". If the table is empty, nothing is written, and the
                    ' program still shuts down below.
                    RsPrincipale = New ADODB.Recordset
                    RsPrincipale.Open("SELECT * FROM RELEASE", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                    If Not RsPrincipale.EOF Then
                        RsPrincipale.Fields("Major").Value = "1"
                        RsPrincipale.Fields("Minor").Value = "0"
                        RsPrincipale.Fields("Revision").Value = "0"
                        RsPrincipale.Update()
                    End If
                    RsPrincipale.Close()
                    RsPrincipale = Nothing

                    ' Each teardown step has its own Try, so a failure while closing Base does not
                    ' stop the dispose. End then terminates the whole process, and nothing after
                    ' it in this branch runs.
                    Try
                        Base.Close()
                    Catch ex As Exception

                    End Try
                    Try
                        Base = Nothing
                    Catch ex As Exception

                    End Try
                    Try
                        Me.Dispose()
                        End

                    Catch ex As Exception

                    End Try


                Case "cmdInserisci", "Nuova fattura"

                    ' The invoice form is opened with NTestata set to 0 for the "Nuova fattura"
                    ' command. It is shown owned by this control, without waiting for it to close.
                    Dim NewForm As New frmFatturadev
                    NewForm.NTestata = 0
                    NewForm.Show(Me)
                Case "cmdModifica", "Modifica fattura"
                    Modifica(RigaMouse)
                Case "cmdElimina", "Elimina fatture selezionate"
                    ' Deleting with no selected rows stops here, before any database access.
                    If aRighe.Length = 0 Then
                        MsgBox("Nessuna fattura selezionata", MsgBoxStyle.Information, "Controllo:")
                        Exit Sub
                    End If
                    ' In the "Documenti inviati" view only the first selected row is handled, with
                    ' a confirmation that names the invoice. Other views delete the whole
                    ' selection after a single confirmation.
                    If OfficeNavigationBarMenu.SelectedItem.Tag = "Documenti inviati" Then
                        Try
                            ' A row that cannot be fetched is treated as no row, and the command
                            ' ends quietly.
                            lrComando = rptcElencoView.GetRow(aRighe(0))
                        Catch ex As Exception
                            lrComando = Nothing
                        End Try
                        If lrComando Is Nothing Then
                            Exit Sub
                        End If
                        ' The null checks use column positions 0, 3 and 4, while the values are
                        ' read by name. These checks therefore depend on the grid source keeping
                        ' NTESTATA, Data and Numero at those positions.
                        If Not IsDBNull(lrComando(0)) Then Ntestata = lrComando("NTESTATA")
                        If Not IsDBNull(lrComando(3)) Then DatafatturaEl = lrComando("Data")
                        If Not IsDBNull(lrComando(4)) Then NumeroFatturaEl = lrComando("Numero")
                        ' A document that DocumentoArchiviato reports as archived cannot be
                        ' deleted, and the branch ends without asking for confirmation.
                        If DocumentoArchiviato(lrComando("PROGRESSIVOINVIO")) = True Then
                            Exit Sub
                        End If
                        If MsgBox("Confermi l'eliminazione della fattura " & NumeroFatturaEl & " del " & DatafatturaEl & "", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, Me.Text) = MsgBoxResult.Yes Then
                            EliminaFattura(Ntestata)
                            AggiornaLista()
                        End If
                    Else
                        If MsgBox("Confermi l'eliminazione dei documenti selezionati?", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = MsgBoxResult.No Then Exit Sub

                        For I = 0 To aRighe.Count - 1
                            lrComando = rptcElencoView.GetRow(aRighe(I))
                            ' An archived row ends the loop. Rows deleted before it stay deleted,
                            ' rows after it are left as they are, and the list is still refreshed.
                            If DocumentoArchiviato(lrComando("PROGRESSIVOINVIO")) = True Then
                                Exit For
                            End If
                            ' When the program was started externally from GESTIONALE,
                            ' PARCELLAZIONE or ENTERPRISE, an invoice row with NTESTATAABACO above
                            ' zero is refused here. The user is told to delete it in the
                            ' management program instead. Other values of PROGRAMMADIORIGINE skip
                            ' this check.
                            If AvvioEsterno = True Then
                                Select Case PROGRAMMADIORIGINE
                                    Case "GESTIONALE", "PARCELLAZIONE", "ENTERPRISE"
                                        RsPrincipale = New ADODB.Recordset
                                        RsPrincipale.Open("SELECT * FROM T_DatiGenerali WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND NTESTATA=" & lrComando("NTESTATA") & " AND NTESTATAABACO>0", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                                        If Not RsPrincipale.EOF Then
                                            ' Only the first four characters of TIPODOCUMENTO are
                                            ' compared. A type such as "TD16" followed by more
                                            ' text passes the check and is deleted here; any other
                                            ' type triggers the refusal.
                                            If Mid(lrComando("TIPODOCUMENTO"), 1, 4) <> "TD16" Then
                                                MsgBox("Eliminare il documento dal programma gestionale", MsgBoxStyle.Information, "Controllo:")
                                                Try
                                                    RsPrincipale.Close()
                                                    RsPrincipale = Nothing
                                                Catch ex As Exception

                                                End Try
                                                ' The refusal also ends the loop, so later selected
                                                ' rows are not deleted even if they would pass the
                                                ' check.
                                                Exit For
                                            End If
                                        End If
                                        RsPrincipale.Close()
                                        RsPrincipale = Nothing
                                End Select
                            End If
                            EliminaFattura(lrComando("NTESTATA"))
                        Next
                        ' The list is refreshed once after the loop rather than after each
                        ' deletion.
                        AggiornaLista()
                    End If
                Case "Informazioni su..."
                    Dim NewForm As New frmAbout
                    NewForm.Show(Me)
                Case "Importa da file csv (Excel)"
                    ImportDaCSV()
                Case "Importa file xml", "Importa singola fattura", "Importa fatture"
                    ' After the import the shared connection is closed and reopened. Open with
                    ' empty arguments reuses the connection's existing ConnectionString, so later
                    ' queries see the imported rows. The XML view is then selected before the list
                    ' is refreshed.
                    ImportDaXmlForm(ParentForm, "", True)
                    Base.Close()
                    Base.Open("", "", "", -1)
                    OfficeNavigationBarMenu.SelectedItem = NavigationBarItemXml
                    AggiornaLista()
                Case "Importa cartella con più fatture"
                    ' VersioneDemo(False) returning True blocks the folder import.
                    If VersioneDemo(False) = True Then Exit Sub
                    Dim fd As New FolderBrowserDialog
                    Dim App As String = ""
                    ' The last folder used is kept with GetSetting/SaveSetting under FatturaPAUI,
                    ' Costanti, UltimaPath. A stored path that the dialog rejects is ignored, and
                    ' browsing starts at the default location.
                    Dim Percorso As String = GetSetting("FatturaPAUI", "Costanti", "UltimaPath", "")
                    If Len(Percorso) > 0 Then
                        Try
                            fd.SelectedPath = Percorso
                        Catch ex As Exception

                        End Try
                    End If
                    If fd.ShowDialog <> DialogResult.OK Then Exit Sub
                    App = fd.SelectedPath

                    ' The folder is saved as soon as it is chosen, so the next browse starts there
                    ' even if the import below fails.
                    SaveSetting("FatturaPAUI", "Costanti", "UltimaPath", App)

                    Dim objxml1 As New quaviRel.clsFIleFattureXml
                    ' ApriFileXML must run first to pass the connection, company and folders to
                    ' the importer. Clearing the collection of imported issued headers means that
                    ' only invoices from this run are collected.
                    objxml1.ApriFileXML(StrConnessione, CodAnaAzienda, CartellaDtb, PathAllegati, UtenteUI)
                    objxml1.CancellaCollTestateImportEmesse()
                    objxml1.ImportazioneFatture(Me, False, PROGRAMMADIORIGINE, App, True, NfileLOG)

                    ' Each header imported in this run goes through ControlloFormale, and an XML
                    ' file is created only for those that pass. The collection is a VB Collection,
                    ' so it is indexed from 1 to Count. ApriLog(-1) shows the log once, after all
                    ' headers have been processed.
                    If objxml1.ContaFatture > 0 Then
                        Dim ColFatt As New Collection
                        ColFatt = objxml1.RestituisciCollTestateImportEmesse()
                        If ColFatt.Count > 0 Then
                            Dim NumCount As Integer = ColFatt.Count
                            For I = 1 To NumCount
                                If ControlloFormale(ColFatt(I), True, False, True) = True Then
                                    CreaFileXML(ColFatt(I), 0, False, False, False)
                                End If
                            Next
                            ApriLog(-1)
                        End If
                    End If
                    objxml1 = Nothing
                    AggiornaLista()
                Case "Opzioni", "Opzioni di firma"
                    Dim Newform As New frmOpzioni
                    Newform.ShowDialog()
                Case "Stampa"
                    Dim NomefileXml As String = ""
                    Dim PathStile As String = ""

                    ' The print stylesheet is optional. When the company has no FOGLIOSTILE,
                    ' PathStile stays empty and StampaXml receives an empty path.
                    Dim Rs As New ADODB.Recordset
                    Rs.Open("SELECT * FROM Aziende WHERE CodiceAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                    If Not Rs.EOF Then
                        If Not IsDBNull(Rs.Fields("FOGLIOSTILE").Value) Then
                            PathStile = Rs.Fields("FOGLIOSTILE").Value
                        End If
                    End If
                    Rs.Close()
                    Rs = Nothing

                    lrComando = rptcElencoView.GetRow(RigaMouse)
                    If lrComando Is Nothing Then Exit Sub

                    Rs = New ADODB.Recordset
                    ' The XML file name is found in FILECREATI by the PROGRESSIVOINVIO of the row
                    ' under the mouse, within the current company.
                    Rs.Open("SELECT * FROM FILECREATI WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & CLng(lrComando("PROGRESSIVOINVIO")) & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                    If Not Rs.EOF Then
                        If Len(Rs.Fields("nomefilexml").Value) > 0 Then
                            ' The XML is expected in the FileXml folder under CartellaDtb, named
                            ' as stored in FILECREATI.
                            NomefileXml = CartellaDtb & "\Filexml\" & Rs.Fields("nomefilexml").Value
                        End If
                    End If

                    Rs.Close()
                    Rs = Nothing

                    ' There are three outcomes: print when the file exists, report a missing file
                    ' when a name is stored but the file is gone, and ask the user to generate the
                    ' XML when no name is stored.
                    If Len(NomefileXml) > 0 Then
                        If File.Exists(NomefileXml) Then
                            StampaXml(NomefileXml, PathStile, NomefileXml)
                        Else
                            MsgBox("File " & NomefileXml & " non trovato", MsgBoxStyle.Information, "Controllo:")
                        End If
                    Else
                        MsgBox("Generare il file xml prima di stampare", MsgBoxStyle.Information, "Controllo:")
                    End If
                Case "Copia da"
                    Dim Newform As New frmCopiaDa
                    Newform.Show(Me)
                Case "Manutenzione numeratori"
                    Dim TIpoNumeroAz As String
                    ' When TipoNumerazioneAz returns "2", numbering is set to manual, so the
                    ' numerator maintenance form is not opened.
                    TIpoNumeroAz = TipoNumerazioneAz()
                    If TIpoNumeroAz = "2" Then
                        MsgBox("Nell'anagrafica azienda la numerazione è impostata come manuale, cambiare questa opzione per accedere ai numeratori", MsgBoxStyle.Information, "Controllo:")
                        Exit Sub
                    End If
                    Dim Newform As New frmNumeratori
                    Newform.ShowDialog(Me)
                Case "Stampa lista"
                    rptcElencoView.ShowRibbonPrintPreview()
                Case "Importa ricevuta"
                    Dim NomefileRicevuta As String = ""
                    Dim IdentificaDJfattura As Long
                    Dim statonumerico As String
                    Dim AltraRicevuta As Boolean = False
                    Dim FileRicevutaMC As Boolean = False
                    Dim ScartoSDI As Boolean = False
                    Dim RicevutaInserita As Boolean = False
                    Dim Pinvionome As String = ""


                    lrComando = rptcElencoView.GetRow(RigaMouse)
                    If lrComando Is Nothing Then Exit Sub
                    IdentificaDJfattura = lrComando("NTESTATA")
                    statonumerico = lrComando("STATONUMERICO")

                    Dim Rs As New ADODB.Recordset
                    ' The FILECREATI row is opened with an optimistic lock because the receipt
                    ' fields are written back to it further down.
                    Rs.Open("SELECT * FROM FILECREATI WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & CLng(lrComando("PROGRESSIVOINVIO")) & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                    If Not Rs.EOF Then


                        If Not IsDBNull(Rs.Fields("PINVIONOME").Value) Then Pinvionome = Rs.Fields("PINVIONOME").Value

                        ' An existing receipt or an existing discard file each triggers a replace
                        ' question. Answering No leaves everything unchanged.
                        If Not IsDBNull(Rs.Fields("NOMEFILERICEVUTA").Value) Then
                            If Len(Rs.Fields("NOMEFILERICEVUTA").Value) > 0 Then
                                If MsgBox("Attenzione, è già presente una ricevuta, vuoi sostituirla?", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Controllo:") = MsgBoxResult.No Then
                                    Rs.Close()
                                    Rs = Nothing
                                    Exit Sub
                                End If

                            End If
                        End If
                        If Not IsDBNull(Rs.Fields("NOMEFILESCARTO").Value) Then
                            If Len(Rs.Fields("NOMEFILESCARTO").Value) > 0 Then
                                If MsgBox("Attenzione, è già presente una ricevuta, vuoi sostituirla?", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Controllo:") = MsgBoxResult.No Then
                                    Rs.Close()
                                    Rs = Nothing
                                    Exit Sub
                                End If
                            End If
                        End If
                        Dim NewOpenFile As New OpenFileDialog
                        NewOpenFile.DefaultExt = "xml"
                        NewOpenFile.Filter = "File ricevuta xml (*.xml)|*.xml"
                        If NewOpenFile.ShowDialog() = DialogResult.OK Then
                            Dim RicevXml As Boolean = False
                            Dim RicevScarto As Boolean = False
                            Dim SizePath As Short
                            Dim newPath As String

                            ' The receipt kind is taken from markers in the file name. "_NS_"
                            ' marks a discard, "_RC_" a delivery receipt, and "_MC_" a receipt
                            ' that is also flagged as MC. For example, a name containing "_RC_"
                            ' sets RicevXml.
                            NomefileRicevuta = Path.GetFileName(NewOpenFile.FileName)

                            SizePath = InStr(1, NomefileRicevuta, "_NS_")
                            If SizePath > 0 Then RicevScarto = True

                            SizePath = InStr(1, NomefileRicevuta, "_RC_")
                            If SizePath > 0 Then RicevXml = True

                            SizePath = InStr(1, NomefileRicevuta, "_MC_")
                            If SizePath > 0 Then
                                RicevXml = True
                                FileRicevutaMC = True
                            End If

                            'controllo se il file è una variante di una ricevuta già nel database

                            AltraRicevuta = ControllaAltreRicevute(NomefileRicevuta)
                            ' A name without any marker is checked against receipts already
                            ' recorded. If ControllaAltreRicevute finds it, VerificaAltroScarto
                            ' reads the file itself. When that says it is a discard, the file is
                            ' handled as a discard instead of being stored as another receipt.
                            If RicevXml = False Then
                                If RicevScarto = False Then
                                    If AltraRicevuta = True Then
                                        RicevScarto = VerificaAltroScarto(NewOpenFile.FileName)
                                        If RicevScarto = True Then
                                            AltraRicevuta = False
                                        End If
                                    End If
                                End If
                            End If
                            ' A file that is none of the three kinds is rejected before anything
                            ' is copied or written.
                            If RicevScarto = False And RicevXml = False And AltraRicevuta = False Then
                                MsgBox("Formato della ricevuta non riconoscuito", MsgBoxStyle.Information, "Controllo:")
                                Rs.Close()
                                Rs = Nothing
                                Exit Sub
                            End If
                            RicevutaInserita = True
                            ' ControlloImportRicevuta receives the receipt name and the stored
                            ' PINVIONOME. If it returns False, nothing is copied or written.
                            If ControlloImportRicevuta(NomefileRicevuta, Pinvionome) = False Then
                                Rs.Close()
                                Rs = Nothing
                                Exit Sub
                            End If
                            ' Receipts are stored in a subfolder named after PROGRESSIVOINVIO
                            ' padded to ten digits. For example, 42 becomes "0000000042" under
                            ' RicevuteSDI.
                            newPath = PathAllegati & "\RicevuteSDI\" & Format(CLng(Rs.Fields("PROGRESSIVOINVIO").Value), "0000000000")
                            If Directory.Exists(newPath) = False Then Directory.CreateDirectory(newPath)
                            If File.Exists(newPath & "\" & NomefileRicevuta) = True Then
                                ' Declining the overwrite skips the copy but still goes on to
                                ' update the database record, which then points to the file
                                ' already in the folder.
                                If MsgBox("Il file " & newPath & "\" & NomefileRicevuta & " esiste già, vuoi sovrascriverlo?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Controllo:") = MsgBoxResult.No Then GoTo ControlloSucc
                                File.Delete(newPath & "\" & NomefileRicevuta)
                            End If
                            File.Copy(NewOpenFile.FileName, newPath & "\" & NomefileRicevuta)

ControlloSucc:
                            ' IdentificativoSdI and DataOraRicezione are filled in only when the
                            ' identifier is null or empty, so an identifier that is already stored
                            ' is kept. NOMEFILERICEVUTA is cleared and then set only for non-MC
                            ' receipts, so an MC receipt leaves it empty. All four FORZASTATO
                            ' flags are reset.
                            If RicevXml = True Then
                                If IsDBNull(Rs.Fields("IdentificativoSdI").Value) Then
                                    Rs.Fields("IdentificativoSdI").Value = "Importato"
                                    Rs.Fields("DataOraRicezione").Value = Now
                                ElseIf Len(Rs.Fields("IdentificativoSdI").Value) = 0 Then
                                    Rs.Fields("IdentificativoSdI").Value = "Importato"
                                    Rs.Fields("DataOraRicezione").Value = Now
                                End If
                                Rs.Fields("NOMEFILERICEVUTA").Value = ""
                                If FileRicevutaMC = False Then
                                    Rs.Fields("NOMEFILERICEVUTA").Value = NomefileRicevuta
                                End If
                                Rs.Fields("FORZASTATO1").Value = False
                                Rs.Fields("FORZASTATO2").Value = False
                                Rs.Fields("FORZASTATO3").Value = False
                                Rs.Fields("FORZASTATO4").Value = False
                                Rs.Update()

                            ElseIf RicevScarto = True Then
                                If IsDBNull(Rs.Fields("IdentificativoSdI").Value) Then
                                    Rs.Fields("IdentificativoSdI").Value = "Importato"
                                    Rs.Fields("DataOraRicezione").Value = Now
                                ElseIf Len(Rs.Fields("IdentificativoSdI").Value) = 0 Then
                                    Rs.Fields("IdentificativoSdI").Value = "Importato"
                                    Rs.Fields("DataOraRicezione").Value = Now
                                End If
                                Rs.Fields("NOMEFILESCARTO").Value = NomefileRicevuta
                                Rs.Fields("FORZASTATO1").Value = False
                                Rs.Fields("FORZASTATO2").Value = False
                                Rs.Fields("FORZASTATO3").Value = False
                                Rs.Fields("FORZASTATO4").Value = False
                                Rs.Update()
                            End If
                        End If
                    End If
                    ' This point is also reached when the dialog is cancelled or no FILECREATI row
                    ' exists. In those cases NomefileRicevuta is still empty, so the steps below
                    ' do nothing.
                    Rs.Close()
                    Rs = Nothing
                    ' MC receipts are always recorded in ALTRERICEVUTE as well as flagged on
                    ' FILECREATI.
                    If FileRicevutaMC = True Then AltraRicevuta = True
                    If AltraRicevuta = True And Len(NomefileRicevuta) > 0 Then
                        RicevutaInserita = True
                        Rs = New ADODB.Recordset
                        ' A row is added only when this company has no row yet with the same
                        ' receipt file name, so importing the same file twice does not create
                        ' duplicates.
                        Rs.Open("SELECT * FROM ALTRERICEVUTE WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND NOMEFILERICEVUTA='" & Replace(NomefileRicevuta, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                        If Rs.EOF Then
                            Rs.AddNew()
                            Rs.Fields("PROGRESSIVOINVIO").Value = CLng(lrComando("PROGRESSIVOINVIO"))
                            Rs.Fields("NOMEFILERICEVUTA").Value = NomefileRicevuta
                            Rs.Fields("CODICEAZ").Value = CodAnaAzienda
                            Rs.Update()
                        End If
                        Rs.Close()
                        Rs = Nothing
                        If FileRicevutaMC = True Then
                            Rs = New ADODB.Recordset
                            Rs.Open("SELECT * FROM FILECREATI WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & CLng(lrComando("PROGRESSIVOINVIO")) & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                            If Not Rs.EOF Then
                                ' The MC flag is set on the FILECREATI row identified by the
                                ' PROGRESSIVOINVIO of the same grid row.
                                Rs.Fields("MC").Value = True
                                Rs.Update()
                            End If
                            Rs.Close()
                            Rs = Nothing
                        End If
                    End If
                    ' The list is refreshed only when a receipt was actually accepted.
                    If RicevutaInserita = True Then
                        AggiornaLista()
                    End If
                Case "Collega file xml"
                    lrComando = rptcElencoView.GetRow(RigaMouse)
                    If lrComando Is Nothing Then Exit Sub

                    Dim objxml1 As New quaviRel.clsFIleFattureXml
                    objxml1.ApriFileXML(StrConnessione, CodAnaAzienda, CartellaDtb, PathAllegati, UtenteUI)
                    ' Only a successful link reconnects Base, so the linked data becomes visible,
                    ' and then switches the view to NavigationBarItemInvia.
                    If objxml1.CollegaFileXML(lrComando("Ntestata")) = True Then
                        Base.Close()
                        Base.Open("", "", "", -1)
                        OfficeNavigationBarMenu.SelectedItem = NavigationBarItemInvia
                        AggiornaLista()
                    End If
                Case "Anagrafica azienda"
                    Dim NewForm As New frmAziendaCedente
                    NewForm.Show(Me)
                    ' The company code is set after the form is shown, so the form displays the
                    ' current company.
                    NewForm.txtCodiceAz.Text = CodAnaAzienda
                Case "Esporta file XML"
                    EsportaFile()
                Case "Importa file telematici"

                    ' The demo check blocks telematic imports in the same way as the folder
                    ' import.
                    If VersioneDemo(False) = True Then Exit Sub

                    Dim Percorso As String = GetSetting("FatturaPAUI", "Costanti", "UltimaPath", "")
                    Dim fd As New OpenFileDialog
                    If Len(Percorso) > 0 Then
                        fd.InitialDirectory = Percorso
                    End If
                    fd.Filter = "File zip|*.zip|File xml|*.xml|File p7m|*.p7m"
                    If fd.ShowDialog <> DialogResult.OK Then Exit Sub

                    Dim objxml1 As New quaviRel.clsFIleFattureXml
                    objxml1.ApriFileXML(StrConnessione, CodAnaAzienda, CartellaDtb, PathAllegati, UtenteUI)
                    objxml1.CancellaCollTestateImportEmesse()

                    ' A zip file is extracted into a folder and imported in batch, using the same
                    ' log file as the folder import. Any other chosen file, xml or p7m, is
                    ' imported on its own through ImportaFileXml, with the current time.
                    If LCase(Path.GetExtension(fd.FileName)) = ".zip" Then
                        Dim CartellaGenerata As String = objxml1.EstraiFileZIP(Me, fd.FileName)
                        objxml1.ImportazioneFatture(Me, True, PROGRAMMADIORIGINE, CartellaGenerata, True, NfileLOG)
                    Else
                        '************************************** importazione file xml ***********************************
                        objxml1.ImportaFileXml(fd.FileName, fd.FileName, False, Now(), PROGRAMMADIORIGINE)
                    End If

                    ' The list is refreshed only when the importer counted at least one invoice.
                    If objxml1.ContaFatture > 0 Then
                        AggiornaLista()
                    End If
                    objxml1 = Nothing

                    ' After any telematic import, receipts waiting in the fixed import folder are
                    ' also imported, but only if that folder exists.
                    If Directory.Exists("C:\WelvaNor\Import\Ricevute") Then
                        ImportazioneRicevute("C:\WelvaNor\Import\Ricevute")
                    End If
                Case "Alert email"
                    Dim NewForm As New frmAlert
                    NewForm.ShowDialog()
                Case "Controllo Fatture non generate"
                    Dim newform As New frmElencoFatturesenzaxml

                    ' The form is shown before its list is loaded. The loader is chosen by
                    ' PROGRAMMADIORIGINE, and any other origin gets no loader call.
                    newform.Show()

                    Select Case PROGRAMMADIORIGINE
                        Case "GESTIONALE"
                            newform.CaricaListaGestionale()
                        Case "PARCELLAZIONE"
                            newform.CaricaListaParcellazione()
                        Case "ENTERPRISE"
                            newform.CaricaListaEnterprise()
                    End Select
                Case "Controllo aggiornamenti"
                    ' The update check is refused when TsPlus is True and runs only in the desktop
                    ' setup.
                    If TsPlus = True Then
                        MsgBox("Funzione abilitata solo per la versione desktop", MsgBoxStyle.Information, "Controllo:")
                        Exit Sub
                    End If


                    ControlloAggiornamentoSito(False)

            End Select
        Catch ex As Exception
            ' Any exception from any branch is reported through GestioneErroreNet with the label
            ' "uiCommandManagerStandard_CommandClick", and the command ends there.
            GestioneErroreNet(0, ex.Message, "uiCommandManagerStandard_CommandClick", False)
        End Try
    End Sub


End Class
