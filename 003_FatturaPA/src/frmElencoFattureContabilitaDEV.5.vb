' Turns each menu or ribbon command name into an action on the invoice list in this user control:
' printing, importing XML, P7M or ZIP invoices, exporting files, attachments and CSV, assigning
' ledger accounts, and marking or opening registrations. Most commands act on the rows selected or
' focused in GridListaView. They write through the ADODB connection Base or the in-memory DataSet
' DS, then call ElencaFatture to reload the list. The registry value UltimaPath is read at the
' start and updated by folder and file dialogs, so the next dialog opens where the last one ended.
' An exception ends the command and is reported through GestioneErroreNet.
Imports System.IO
Imports System.Data.SqlClient
Imports clsEstraiFile
Imports System.Xml.Serialization
Imports ADODB
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.Utils.Drawing
Imports ChilkatStream
Imports FatturaPA.My.Resources
Imports DevExpress.XtraLayout.Filtering.Templates
Imports ChilkatDotNet48
Imports System.Net.Mail
Imports DevExpress.CodeParser
Imports DevExpress.XtraPrinting
Imports FatturaPA.clsRaccordoGestionali
Imports DevExpress.Utils.Extensions
Imports ZallaFenKeyDocFE
Imports DevExpress.RichEdit.Export
Imports DevExpress.XtraPrinting.Native

Partial Public Class frmElencoFattureContabilitaDEV
    Inherits DevExpress.XtraEditors.XtraUserControl

    ''' <summary>
    ''' NomeComando must equal one of the Case labels exactly, spelling and punctuation included.
    ''' Several labels share one branch, such as "Aggiorna" and "Cerca". A name that matches no
    ''' label does nothing except the Enabled and cursor reset at the end.
    ''' </summary>
    Public Sub ComandiMenu(NomeComando As String)
        Dim PercorssoFileXML As String
        Try
            ' UltimaPath is the folder kept from the last import or export. Each use below either
            ' checks Len > 0 first or wraps the assignment in Try, so an empty or unusable value
            ' leaves dialogs at their own starting folder.
            PercorssoFileXML = GetSetting("FatturaPAUI", "Costanti", "UltimaPath", "")
            Dim Rec As New Recordset
            ' The log name is the current time as text with '/', '.', ':', '\' and spaces removed,
            ' plus ".txt". What remains is the digits and any other characters of the culture's
            ' date format, so the name changes once per second.
            NfileLOG = Now.ToString
            NfileLOG = Replace(NfileLOG, "/", "")
            NfileLOG = Replace(NfileLOG, ".", "")
            NfileLOG = Replace(NfileLOG, ":", "")
            NfileLOG = Replace(NfileLOG, "\", "")
            NfileLOG = Replace(NfileLOG, " ", "")
            NfileLOG = NfileLOG + ".txt"
            ' Under TsPlus the remembered folder is replaced by the fixed client share path for
            ' the rest of this command, overriding the registry value.
            If TsPlus Then
                PercorssoFileXML = "\\tsclient\webfile\"
            End If
            Select Case NomeComando
                Case "Stampa anteprima"
                    ' Prints whatever document wbAnteprima currently holds, through the browser's
                    ' own print dialog.
                    wbAnteprima.ShowPrintDialog()
                Case "Attiva/disattiva anteprima di stampa"
                    ' Only toggles the preview panel; no data is reloaded.
                    DockPanel2.Visible = Not DockPanel2.Visible
                Case "Registra fatture"
                    ' Automatic registration runs only when ControloTipiDocOmogenei returns True;
                    ' otherwise a message explains that mixed document types cannot be registered.
                    If ControloTipiDocOmogenei() Then
                        ' PROGRAMMADIORIGINE picks the registration routine. An empty value leaves
                        ' the sub at once, skipping the Enabled and cursor reset at the end; a
                        ' value matching no Case does nothing.
                        Select Case PROGRAMMADIORIGINE
                            Case ""
                                Exit Sub
                            Case "GESTIONALE"
                                RegistraInZallaFenGestionale()
                            Case "ENTERPRISE"
                                RegistraInJalvevioEnterprise()
                            Case "PARCELLAZIONE"
                                RegistraInZallaFenParcellazione()
                        End Select
                    Else
                        MsgBox("Non è possibile registrare automaticamente tipologie di documento diverse", MsgBoxStyle.Information, "Controllo")
                    End If
                ' Both labels open frmVerificaSdi first; the SDI read runs only if that dialog
                ' closes with OK.
                Case "Verifica fatture ricevute", "Reimporta fatture ricevute"
                    Dim Frm As New frmVerificaSdi
                    If Frm.ShowDialog = DialogResult.OK Then
                        EseguiLetturaFattureSDI()
                    End If
                Case "Stampa elenco", "Stampa lista"
                    ' PrintDetails True makes the ribbon print preview include each master row's
                    ' detail rows.
                    GridListaView.OptionsPrint.PrintDetails = True
                    GridListaView.ShowRibbonPrintPreview()
                Case "Informazioni su..."
                    Dim frm As New frmAbout
                    frmAbout.ShowDialog(Me)
                    ' The About dialog is always shown; the second form opens only when a specific
                    ' source file exists on the local disk.
                    If System.IO.File.Exists("C:\Lavori\ZallaFen\Fattura Elettronica\FatturaElettronica\Form\frmElencoFattureContabilitaDEV.vb") Then

                        Dim frmTesto As New frmRicevuteDev
                        frmTesto.FrmElencoFattureContabilita.AttivaGestione()
                        frmTesto.Show()
                    End If
                Case "Segna come già letto"
                    ' Letto receives the text "Si" or "No" rather than a Boolean.
                    Letto("Si")
                Case "Segna come da leggere"
                    Letto("No")
                Case "Elimina"
                    EliminaFatt()
                Case "Aggiorna", "Cerca"
                    ' Refresh and search run the same reload.
                    ElencaFatture()
                Case "Esporta in formato CSV"
                    ' Details are switched off first, so the CSV holds only master rows unless the
                    ' user answers Yes below; the default button is No.
                    GridListaView.OptionsPrint.PrintDetails = False
                    Dim rispostadet = MsgBox("Vuoi esportare anche i dettagli?", MsgBoxStyle.YesNo + MsgBoxStyle.Information + MsgBoxStyle.DefaultButton2)

                    If rispostadet = MsgBoxResult.Yes Then
                        ' With details requested, the export type becomes WYSIWYG and every master
                        ' row is expanded before PrintDetails is enabled, so the export follows
                        ' the grid as drawn.
                        DevExpress.Export.ExportSettings.DefaultExportType = DevExpress.Export.ExportType.WYSIWYG
                        EspandiLista()
                        GridListaView.OptionsPrint.PrintDetails = True
                    End If
                    EsportaCSVDevExpress(Me.GridListaControl.DefaultView)
                    ' DefaultExportType is a global DevExpress setting, so it is set back to
                    ' DataAware after each CSV export, whichever answer was given.
                    DevExpress.Export.ExportSettings.DefaultExportType = DevExpress.Export.ExportType.DataAware
                Case "Stampa", "Anteprima di stampa"
                    StampaFacq()
                Case "Espandi"
                    EspandiLista()
                Case "Comprimi"
                    ComprimiLista()
                Case "Aggiorna conti"
                    Try
                        ' Any error while moving focus to the ribbon is ignored, so the account
                        ' update still proceeds.
                        RibbonControlMenu.Focus()
                    Catch ex As Exception

                    End Try

                    ' Row handles of the current grid selection; with none selected the command
                    ' stops before the account dialog opens.
                    Dim selectedRows() As Integer = Me.GridListaView.GetSelectedRows()
                    If selectedRows.Length = 0 Then
                        MsgBox("Nessun dato selezionato", MsgBoxStyle.Information, "Controllo:")
                        Exit Sub
                    End If
                    Dim rowView As DataRowView
                    Dim row As DataRow
                    Dim i As Integer
                    Dim J As Integer
                    Dim txt As String
                    Dim SovrascriviConto As Boolean
                    txt = ""
                    SovrascriviConto = False
                    ' frmSostituisciConti is given the source program and returns the chosen
                    ' account in Conto and the overwrite choice in Sovrascrivi. Nothing changes
                    ' unless it closes with OK.
                    Dim Frm As New frmSostituisciConti
                    Frm.Programma = PROGRAMMADIORIGINE
                    If Frm.ShowDialog = DialogResult.OK Then
                        txt = Frm.Conto
                        SovrascriviConto = Frm.Sovrascrivi
                        ' RiapriDTB runs once, before the loop and ahead of every
                        ' SalvaContoTestata and SalvaConto call.
                        RiapriDTB()
                        For i = 0 To selectedRows.Length - 1
                            rowView = CType(GridListaView.GetRow(selectedRows(i)), DataRowView)
                            ' Rows of DS.Tables(0) that carry CONTOTESTATA are matched to the
                            ' selected invoice through NTESTATA, whose value is concatenated into
                            ' the Select filter.
                            Dim DR() = DS.Tables(0).Select("NTESTATA=" & rowView("NTESTATA"))
                            For J = 0 To DR.Length - 1
                                row = DR(J)
                                ' Header rule: the account is written when the cell is Nothing,
                                ' DBNull, empty or only spaces, or when the user chose to
                                ' overwrite. With Conto "6001" and Sovrascrivi False, a header
                                ' holding "  " becomes "6001", while one holding "5800" keeps it.
                                ' Each change goes to the DataRow first and is then persisted by
                                ' SalvaContoTestata.
                                If IsNothing(row.Item("CONTOTESTATA")) OrElse IsDBNull(row.Item("CONTOTESTATA")) Then
                                    row.BeginEdit()
                                    row.Item("CONTOTESTATA") = txt
                                    row.EndEdit()
                                    SalvaContoTestata(row, txt)
                                Else
                                    ' Trim makes a cell of spaces count as empty, so it is filled
                                    ' even without the overwrite choice.
                                    If Len(Trim(row.Item("CONTOTESTATA"))) = 0 Then
                                        row.BeginEdit()
                                        row.Item("CONTOTESTATA") = txt
                                        row.EndEdit()
                                        SalvaContoTestata(row, txt)
                                    Else
                                        ' A filled account is replaced only when the dialog's
                                        ' overwrite box was set.
                                        If SovrascriviConto = True Then
                                            row.BeginEdit()
                                            row.Item("CONTOTESTATA") = txt
                                            row.EndEdit()
                                            SalvaContoTestata(row, txt)
                                        End If
                                    End If
                                End If
                            Next

                            ' The same three-way rule applies to each line in DS.Tables(1).
                            ' SalvaConto receives the invoice's NTESTATA, the account, the line
                            ' number NRLINEA and the row.
                            DR = DS.Tables(1).Select("NTESTATA=" & rowView("NTESTATA"))
                            For J = 0 To DR.Length - 1
                                row = DR(J)
                                If IsNothing(row.Item("CONTO")) OrElse IsDBNull(row.Item("CONTO")) Then
                                    row.BeginEdit()
                                    row.Item("CONTO") = txt
                                    ' Only in this null case is CONTODESCRIZIONE also set, and it
                                    ' receives the account code itself rather than a description.
                                    row.Item("CONTODESCRIZIONE") = txt
                                    row.EndEdit()
                                    SalvaConto(rowView("NTESTATA"), txt, row.Item("NRLINEA"), row)
                                Else
                                    ' Blank or space-only line accounts are filled; the
                                    ' description column is left as it was.
                                    If Len(Trim(row.Item("CONTO"))) = 0 Then
                                        row.BeginEdit()
                                        row.Item("CONTO") = txt
                                        row.EndEdit()
                                        SalvaConto(rowView("NTESTATA"), txt, row.Item("NRLINEA"), row)
                                    Else
                                        If SovrascriviConto = True Then
                                            row.BeginEdit()
                                            row.Item("CONTO") = txt
                                            row.EndEdit()
                                            SalvaConto(rowView("NTESTATA"), txt, row.Item("NRLINEA"), row)
                                        End If
                                    End If
                                End If
                            Next
                            ' Runs once per selected invoice, after all its header and line rows
                            ' are updated.
                            VerificaContoTestataDiversi(rowView("NTESTATA"))
                        Next
                        Try
                            ' The dialog is disposed only after a confirmed update; errors from
                            ' Dispose are ignored.
                            Frm.Dispose()
                        Catch ex As Exception

                        End Try

                    End If

                Case "Fatture elettroniche", "Importa cartella con più fatture"
                    Try

                        ' Both list dates are set to the same 1980 value before the folder import
                        ' starts.
                        DataInizioListaAcq = "01/01/1980"
                        DataFineListaAcq = "01/01/1980"
                        ' VersioneDemo(False) returning True blocks the import with no further
                        ' action in this branch.
                        If Not VersioneDemo(False) Then

                            Dim OpenFile1 As New FolderBrowserDialog
                            Dim PercorssoFileXML1 As String
                            PercorssoFileXML1 = ""
                            If Len(PercorssoFileXML) > 0 Then
                                Try
                                    ' Any exception from assigning the stored folder is ignored,
                                    ' so the dialog still opens.
                                    OpenFile1.SelectedPath = PercorssoFileXML
                                Catch ex As Exception

                                End Try

                            End If
                            ' Cancelling the folder dialog ends the command before anything is
                            ' imported or stored.
                            If OpenFile1.ShowDialog() <> DialogResult.OK Then
                                Exit Sub
                            End If
                            PercorssoFileXML1 = OpenFile1.SelectedPath
                            ' The chosen folder becomes UltimaPath immediately, even if the import
                            ' later fails.
                            SaveSetting("FatturaPAUI", "Costanti", "UltimaPath", PercorssoFileXML1)
                            Dim ClsImportaFatture As New clsFIleFattureXml

                            ' ApriFileXML receives the connection string, company code, database
                            ' folder, attachment path and user before any other call on the
                            ' importer, in every import branch.
                            ClsImportaFatture.ApriFileXML(StrConnessione, CodAnaAzienda, CartellaDtb, PathAllegati, UtenteUI)
                            ' CancellaCollTestateImportEmesse is called before the import and
                            ' RestituisciCollTestateImportEmesse after it; this order is kept in
                            ' every import branch.
                            ClsImportaFatture.CancellaCollTestateImportEmesse()
                            ' The whole selected folder is imported with this control as owner;
                            ' NfileLOG, built at the top, is passed as the log name.
                            ClsImportaFatture.ImportazioneFatture(Me, False, PROGRAMMADIORIGINE, OpenFile1.SelectedPath, True, NfileLOG)
                            ' Formal checks and XML generation run only when at least one invoice
                            ' was imported.
                            If ClsImportaFatture.ContaFatture > 0 Then
                                Dim CollNtestata As New Collection
                                Dim kk As Integer
                                CollNtestata = ClsImportaFatture.RestituisciCollTestateImportEmesse
                                If CollNtestata.Count > 0 Then

                                    ' A VB Collection is indexed from 1, so kk runs from 1 to
                                    ' Count. Each header that passes ControlloFormale gets
                                    ' CreaFileXML; a header that fails is skipped without stopping
                                    ' the others. ApriLog runs once after the loop.
                                    For kk = 1 To CollNtestata.Count
                                        If ControlloFormale(CollNtestata.Item(kk), True, False, True) Then
                                            CreaFileXML(CollNtestata.Item(kk), 0, False, False, False)
                                        End If
                                    Next
                                    ApriLog()
                                End If
                            End If
                            ' The importer is released and the list is reloaded whether or not
                            ' anything was imported.
                            ClsImportaFatture = Nothing
                            ElencaFatture()
                        End If
                    Catch ex As Exception
                        ' Errors in this branch are reported under the label ImportDaXml and never
                        ' reach the outer handler.
                        GestioneErroreNet(0, ex.Message, "ImportDaXml")
                    End Try
                Case "Importa fatture"
                    DataInizioListaAcq = "01/01/1980"
                    DataFineListaAcq = "01/01/1980"
                    If Not VersioneDemo(False) Then
                        Dim OpenFile As New OpenFileDialog
                        If Len(PercorssoFileXML) > 0 Then
                            OpenFile.InitialDirectory = PercorssoFileXML
                        End If
                        ' Under TsPlus the ZIP filter is listed first, otherwise XML; the first
                        ' filter is the one active when the dialog opens.
                        If TsPlus Then
                            OpenFile.Filter = "File zip|*.zip|File xml|*.xml|File p7m|*.p7m"
                        Else
                            OpenFile.Filter = "File xml|*.xml|File p7m|*.p7m|File zip|*.zip"
                        End If
                        ' Cancelling the file dialog leaves the command with nothing imported.
                        If OpenFile.ShowDialog() = DialogResult.OK Then

                            Dim ClsImportaFatture As New clsFIleFattureXml

                            ClsImportaFatture.ApriFileXML(StrConnessione, CodAnaAzienda, CartellaDtb, PathAllegati, UtenteUI)
                            Dim DataRic As Date
                            ' A date of receipt is asked only for a single XML or P7M file; a ZIP
                            ' is imported without one.
                            If LCase(System.IO.Path.GetExtension(OpenFile.FileName)) <> ".zip" Then
                                DataRic = ClsImportaFatture.ChiediDataRicezione
                                ' A returned date with year 1980 ends the command with nothing
                                ' imported.
                                If DataRic.Year = 1980 Then
                                    Exit Sub
                                End If
                            End If
                            ClsImportaFatture.CancellaCollTestateImportEmesse()
                            If LCase(System.IO.Path.GetExtension(OpenFile.FileName)) = ".zip" Then

                                Dim PathTMP As String
                                ' EstraiFileZIP returns the folder holding the extracted files,
                                ' which is then imported as a whole; here the parent control is
                                ' passed as owner rather than Me.
                                PathTMP = ClsImportaFatture.EstraiFileZIP(Me, OpenFile.FileName)
                                ClsImportaFatture.ImportazioneFatture(Me.Parent, False, PROGRAMMADIORIGINE, PathTMP, True, NfileLOG)
                            Else
                                ' A single file is imported with the chosen date of receipt and
                                ' the source program.
                                ClsImportaFatture.ImportaFileXml(OpenFile.FileName, "", False, DataRic, PROGRAMMADIORIGINE)
                            End If


                            ' On success the imported headers are checked and regenerated, then
                            ' the list is narrowed to the imported period and reloaded.
                            If ClsImportaFatture.ContaFatture > 0 Then
                                Dim CollNtestata As New Collection
                                Dim kk As Integer
                                CollNtestata = ClsImportaFatture.RestituisciCollTestateImportEmesse
                                If CollNtestata.Count > 0 Then

                                    For kk = 1 To CollNtestata.Count
                                        If ControlloFormale(CollNtestata.Item(kk), True, False, True) Then
                                            CreaFileXML(CollNtestata.Item(kk), 0, False, False, False)
                                        End If
                                    Next
                                    ApriLog()
                                End If

                                ' The message reports ContaFatture and the period DataI to DataF.
                                ' That period then becomes the list's date range before
                                ' SistemaFiltri and the reload.
                                MsgBox("Import terminato. Sono stati importati nr. " & ClsImportaFatture.ContaFatture & " documenti." & Environment.NewLine & "Periodo: " & ClsImportaFatture.DataI & " - " & ClsImportaFatture.DataF, MsgBoxStyle.Information, "Controllo:")
                                DataInizioListaAcq = ClsImportaFatture.DataI
                                DataFineListaAcq = ClsImportaFatture.DataF
                                SistemaFiltri()

                                ' Base is closed and reopened before ElencaFatture, so the reload
                                ' queries a freshly opened connection.
                                Base.Close()
                                Base.Open()
                                ElencaFatture()
                            Else
                                ' With zero imports there is no reload, and the list dates keep
                                ' the 1980 value set at the start of this branch.
                                MsgBox("Import terminato. Sono stati importati nr. " & ClsImportaFatture.ContaFatture & " documenti.", MsgBoxStyle.Information, "Controllo:")
                            End If
                            ClsImportaFatture = Nothing
                        End If
                    End If

                ' Differs from "Importa fatture" in two points: the date of receipt is asked even
                ' for a ZIP, though only the single-file path uses it, and CreaFileXML receives
                ' True as its last argument.
                Case "Importa fatture emesse per contabilità"
                    DataInizioListaAcq = "01/01/1980"
                    DataFineListaAcq = "01/01/1980"
                    If Not VersioneDemo(False) Then
                        Dim OpenFile As New OpenFileDialog
                        If Len(PercorssoFileXML) > 0 Then
                            OpenFile.InitialDirectory = PercorssoFileXML
                        End If
                        If TsPlus Then
                            OpenFile.Filter = "File zip|*.zip|File xml|*.xml|File p7m|*.p7m"
                        Else
                            OpenFile.Filter = "File xml|*.xml|File p7m|*.p7m|File zip|*.zip"
                        End If
                        If OpenFile.ShowDialog() = DialogResult.OK Then

                            Dim ClsImportaFatture As New clsFIleFattureXml

                            ClsImportaFatture.ApriFileXML(StrConnessione, CodAnaAzienda, CartellaDtb, PathAllegati, UtenteUI)
                            Dim DataRic As Date
                            ' Asked before the file type is known; a year of 1980 stops here even
                            ' when a ZIP was picked.
                            DataRic = ClsImportaFatture.ChiediDataRicezione
                            If DataRic.Year = 1980 Then
                                Exit Sub
                            End If
                            ClsImportaFatture.CancellaCollTestateImportEmesse()
                            If LCase(System.IO.Path.GetExtension(OpenFile.FileName)) = ".zip" Then

                                Dim PathTMP As String
                                PathTMP = ClsImportaFatture.EstraiFileZIP(Me, OpenFile.FileName)
                                ClsImportaFatture.ImportazioneFatture(Me.Parent, False, PROGRAMMADIORIGINE, PathTMP, True, NfileLOG)
                            Else
                                ClsImportaFatture.ImportaFileXml(OpenFile.FileName, "", False, DataRic, PROGRAMMADIORIGINE)
                            End If


                            If ClsImportaFatture.ContaFatture > 0 Then
                                Dim CollNtestata As New Collection
                                Dim kk As Integer
                                CollNtestata = ClsImportaFatture.RestituisciCollTestateImportEmesse
                                If CollNtestata.Count > 0 Then

                                    For kk = 1 To CollNtestata.Count
                                        If ControlloFormale(CollNtestata.Item(kk), True, False, True) Then
                                            ' The last argument True is what distinguishes this
                                            ' branch's XML generation from the plain import.
                                            CreaFileXML(CollNtestata.Item(kk), 0, False, False, True)
                                        End If
                                    Next
                                    ApriLog()
                                End If

                                MsgBox("Import terminato. Sono stati importati nr. " & ClsImportaFatture.ContaFatture & " documenti." & Environment.NewLine & "Periodo: " & ClsImportaFatture.DataI & " - " & ClsImportaFatture.DataF, MsgBoxStyle.Information, "Controllo:")
                                DataInizioListaAcq = ClsImportaFatture.DataI
                                DataFineListaAcq = ClsImportaFatture.DataF
                                SistemaFiltri()

                                ' As in the plain import, the connection is cycled before the
                                ' reload.
                                Base.Close()
                                Base.Open()
                                ElencaFatture()
                            Else
                                MsgBox("Import terminato. Sono stati importati nr. " & ClsImportaFatture.ContaFatture & " documenti.", MsgBoxStyle.Information, "Controllo:")
                            End If
                            ClsImportaFatture = Nothing
                        End If
                    End If
                Case "Importa fatture da sistema SDI", "Scarica nuove fatture ricevute"
                    EseguiLetturaFattureSDI()
                Case "Invia notifica di esito committente"
                    If Not VersioneDemo(False) Then
                        Dim frm As New frmNotificaEsitoCommittente
                        ' Works on the focused row only; without one the command ends silently.
                        Dim rowViewx As DataRowView = CType(GridListaView.GetFocusedRow(), DataRowView)
                        If rowViewx Is Nothing Then
                            Exit Sub
                        End If
                        Dim NtestataIdNotif As Long
                        NtestataIdNotif = rowViewx("NTESTATA")
                        ' Outcome notices apply only to received invoices.
                        If rowViewx("TIPORE") <> "Ricevute" Then
                            MsgBox("Funzione valida solo sulle fatture acquisti", MsgBoxStyle.Information, "Controllo:")
                            Exit Sub
                        End If

                        ' Reads the SDI identifier of this invoice for the current company. Single
                        ' quotes in CodAnaAzienda are doubled so the value stays one SQL string
                        ' literal. If no record or no identifier exists, the box stays empty and
                        ' the dialog still opens.
                        Rec.Open("SELECT * FROM FILECREATIACQ WHERE NTESTATA=" & NtestataIdNotif & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                        If Not Rec.EOF Then
                            If Not IsDBNull(Rec.Fields("IDENTIFICATIVOSDI").Value) Then
                                frm.txtIDentificativoSdi.Text = Rec.Fields("IDENTIFICATIVOSDI").Value
                            End If
                        End If
                        Rec.Close()
                        Rec = Nothing
                        ' Date, number and NTESTATA are copied from the grid row into the dialog,
                        ' the date in short format.
                        frm.txtData.Text = FormatDateTime(rowViewx("DATA"), DateFormat.ShortDate)
                        frm.txtnumero.Text = rowViewx("NUMERO")
                        frm.txtNtestata.Text = NtestataIdNotif
                        frm.ShowDialog(Me)
                    End If


                Case "Visualizza notifica di esito committente" 'visualizza file esito committente
                    If Not VersioneDemo(False) Then
                        Dim rowViewvis As DataRowView = CType(GridListaView.GetFocusedRow(), DataRowView)
                        If rowViewvis Is Nothing Then
                            Exit Sub
                        End If
                        Dim NtestataIdVis As Long
                        Dim PercorsoEC As String
                        NtestataIdVis = rowViewvis("NTESTATA")
                        ' Only records with a non-empty EC column qualify, so an invoice without a
                        ' sent notice falls through to the "Nessuna notifica" message.
                        Rec.Open("SELECT * FROM FILECREATIACQ WHERE NTESTATA=" & NtestataIdVis & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND LEN(EC)>0", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)

                        If Not Rec.EOF Then
                            ' The notice path is CartellaDtb\Filexml_EC_\, then PROGRESSIVOINVIO
                            ' padded to ten digits, then the EC file name; progressive 42 gives
                            ' the folder 0000000042.
                            PercorsoEC = CartellaDtb & "\Filexml_EC_\" & Format(CLng(Rec.Fields("PROGRESSIVOINVIO").Value), "0000000000") & "\" & Rec.Fields("ec").Value
                            Dim pathPUB As String
                            pathPUB = Application.StartupPath
                            If System.IO.File.Exists(PercorsoEC) = True Then

                                ' The XSL is taken from the program folder and copied beside the
                                ' notice only if not already there. If the program folder lacks
                                ' it, nothing is displayed and no message appears.
                                If System.IO.File.Exists(pathPUB & "\EC_v1.0.xsl") = True Then
                                    If Not System.IO.File.Exists(Path.GetDirectoryName(PercorsoEC) & "\EC_v1.0.xsl") Then
                                        System.IO.File.Copy(pathPUB & "\EC_v1.0.xsl", Path.GetDirectoryName(PercorsoEC) & "\EC_v1.0.xsl")
                                    End If
                                    StampaXml(PercorsoEC, "", "")
                                End If
                            Else
                                MsgBox("File " & PercorsoEC & " non trovato", MsgBoxStyle.Information, "Controllo:")
                            End If
                        Else
                            MsgBox("Nessuna notifica di esito inviata", MsgBoxStyle.Information, "Controllo:")
                        End If
                        Rec.Close()
                        Rec = Nothing
                    End If
                Case "Ripristina visualizzazione", "Ripristino Pannelli"
                    ' Answering No keeps the program open and deletes nothing; No is the default
                    ' button.
                    If MsgBox("Attenzione, il programma verrà chiuso, vuoi uscire dal programma?", MsgBoxStyle.YesNo + MsgBoxStyle.Information + MsgBoxStyle.DefaultButton2) = vbNo Then
                        Exit Sub
                    End If

                    ' These two files in CartellaDtb are deleted only when present, before the
                    ' host form closes.
                    If System.IO.File.Exists(CartellaDtb + "\StampaFattureElettroniche") Then
                        Kill(CartellaDtb + "\StampaFattureElettroniche")
                    End If
                    If System.IO.File.Exists(CartellaDtb + "\StampaFattureElettronicheListadev") Then
                        Kill(CartellaDtb + "\StampaFattureElettronicheListadev")
                    End If
                    Try
                        ' The parent form must be a frmRicevuteDev. If the cast or Close throws,
                        ' End stops the whole application instead.
                        Dim uControl As frmRicevuteDev = Me.ParentForm
                        'deve essere chiusa nella parent form
                        uControl.Close()

                    Catch ex As Exception
                        End
                    End Try
                Case "Aggiungi campi alla lista"
                    ' Opens the grid's column chooser so hidden fields can be added to the list.
                    GridListaView.ShowCustomization()
                Case "Stampa diretta su stampante predefinita"
                    Dim selectedRowsp() As Integer = Me.GridListaView.GetSelectedRows()
                    Dim rowView As DataRowView
                    Dim bin As Object = Nothing
                    Dim browser As New System.Windows.Forms.WebBrowser
                    Dim i As Integer
                    ' An empty selection only shows a message. Otherwise, outside TsPlus, the user
                    ' must confirm first, with No as default.
                    If selectedRowsp.Count = 0 Then
                        MsgBox("Nessun dato selezionato", MsgBoxStyle.Information, "Controllo:")
                    Else
                        If Not TsPlus Then
                            If MsgBox("Confermi la stampa diretta dei documenti selezionati sulla stampante predefinita?", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Controllo stampa:") = vbNo Then
                                Exit Sub
                            End If
                        End If
                        ' The control stays disabled with a wait cursor for the whole loop; both
                        ' are restored after it.
                        Me.Enabled = False
                        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                        For i = 0 To selectedRowsp.Length - 1
                            rowView = CType(Me.GridListaView.GetRow(selectedRowsp(i)), DataRowView)
                            ' StampaRiga loads the row into wbAnteprima. The loop then pumps
                            ' messages with DoEvents until the browser reports Complete, so Print
                            ' never runs on a half-loaded page. Rows print one by one in selection
                            ' order.
                            StampaRiga(selectedRowsp(i))

                            Do Until wbAnteprima.ReadyState = WebBrowserReadyState.Complete
                                Application.DoEvents()
                            Loop

                            wbAnteprima.Print()
                        Next
                    End If
                    Me.Enabled = True
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                Case "Stampa in pdf"
                    Dim selectedRowsp() As Integer = Me.GridListaView.GetSelectedRows()
                    Dim rowView As DataRowView
                    Dim bin As Object = Nothing
                    Dim browser As New System.Windows.Forms.WebBrowser
                    Dim i As Integer
                    If selectedRowsp.Count = 0 Then
                        MsgBox("Nessun dato selezionato", MsgBoxStyle.Information, "Controllo:")
                    Else
                        Dim nomefilepdf As String = ""
                        ' AspettaPDF is an optional registry setting. When it holds a number,
                        ' Aspetta is called with it after each StampainPDFChrome call.
                        Dim AspettaPDF As String = GetSetting("FatturaPAUI", "Costanti", "AspettaPDF", "")
                        If Not TsPlus Then
                            ' When VerificaChrome returns False, PDFs are made by a hidden
                            ' frmExportPDF. Otherwise VerificaChromeAperto runs first and
                            ' StampainPDFChrome writes each file.
                            If Not VerificaChrome() Then

                                Dim OpenFile As New FolderBrowserDialog
                                ' Cancelling the folder choice ends the command before the control
                                ' is disabled.
                                If OpenFile.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                                    Exit Sub
                                End If
                                Me.Enabled = False
                                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                                Dim frm As New frmExportPDF
                                frm.Hide()

                                For i = 0 To selectedRowsp.Length - 1
                                    rowView = CType(Me.GridListaView.GetRow(selectedRowsp(i)), DataRowView)
                                    ' PDF name: the XML file name in upper case with ".XML"
                                    ' replaced by ".pdf"; "fattura_1.xml" becomes "FATTURA_1.pdf".
                                    ' A name with another extension, such as ".p7m", stays
                                    ' unchanged in upper case.
                                    nomefilepdf = Replace(UCase(System.IO.Path.GetFileName(rowView("NOMEFILEXML"))), ".XML", ".pdf")
                                    ' ConvertiFileStampa gets the invoice file, its transmission
                                    ' format and the print model chosen in BarEditItemModulo; its
                                    ' result is what gets exported.
                                    frm.EsportaInPDF(ConvertiFileStampa(rowView("NOMEFILEXML"), rowView("FORMATOTRASMISSIONE"), BarEditItemModulo.EditValue), OpenFile.SelectedPath + "\" + nomefilepdf)
                                Next
                                MsgBox("Creazione terminata", MsgBoxStyle.Information, "Controllo:")
                                Me.Enabled = True
                                Me.Cursor = System.Windows.Forms.Cursors.Default
                                ' This path restores the control and ends the command here,
                                ' skipping the StampainPDFChrome path below.
                                Exit Sub
                            End If
                            ' VerificaChromeAperto is called before the folder dialog, once for
                            ' the whole batch.
                            VerificaChromeAperto()
                            Dim OpenFile1 As New FolderBrowserDialog
                            If OpenFile1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                                Exit Sub
                            End If
                            Me.Enabled = False
                            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                            For i = 0 To selectedRowsp.Length - 1
                                rowView = CType(Me.GridListaView.GetRow(selectedRowsp(i)), DataRowView)
                                nomefilepdf = Replace(UCase(System.IO.Path.GetFileName(rowView("NOMEFILEXML"))), ".XML", ".pdf")
                                StampainPDFChrome(OpenFile1.SelectedPath + "\" + nomefilepdf, ConvertiFileStampa(rowView("NOMEFILEXML"), rowView("FORMATOTRASMISSIONE"), BarEditItemModulo.EditValue))
                                If Len(AspettaPDF) > 0 Then
                                    If IsNumeric(AspettaPDF) Then
                                        Aspetta(AspettaPDF)
                                    End If
                                End If
                            Next

                        Else
                            ' Under TsPlus no folder is asked: every PDF goes to the client share
                            ' \\tsclient\webfile\ with the same naming rule.
                            If Not VerificaChrome() Then
                                Me.Enabled = False
                                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                                Dim frm As New frmExportPDF
                                frm.Hide()

                                For i = 0 To selectedRowsp.Length - 1
                                    rowView = CType(Me.GridListaView.GetRow(selectedRowsp(i)), DataRowView)
                                    nomefilepdf = Replace(UCase(System.IO.Path.GetFileName(rowView("NOMEFILEXML"))), ".XML", ".pdf")
                                    frm.EsportaInPDF(ConvertiFileStampa(rowView("NOMEFILEXML"), rowView("FORMATOTRASMISSIONE"), BarEditItemModulo.EditValue), "\\tsclient\webfile\" + nomefilepdf)
                                Next
                                MsgBox("Creazione terminata", MsgBoxStyle.Information, "Controllo:")
                                Me.Enabled = True
                                Me.Cursor = System.Windows.Forms.Cursors.Default
                                Exit Sub
                            End If

                            Me.Enabled = False
                            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                            For i = 0 To selectedRowsp.Length - 1
                                rowView = CType(Me.GridListaView.GetRow(selectedRowsp(i)), DataRowView)
                                nomefilepdf = Replace(UCase(System.IO.Path.GetFileName(rowView("NOMEFILEXML"))), ".XML", ".pdf")
                                StampainPDFChrome("\\tsclient\webfile\" + nomefilepdf, ConvertiFileStampa(rowView("NOMEFILEXML"), rowView("FORMATOTRASMISSIONE"), BarEditItemModulo.EditValue))
                                If Len(AspettaPDF) > 0 Then
                                    If IsNumeric(AspettaPDF) Then
                                        Aspetta(AspettaPDF)
                                    End If
                                End If
                            Next
                        End If
                        ' Reached on both StampainPDFChrome paths, after every selected row has
                        ' been written.
                        MsgBox("Creazione terminata", MsgBoxStyle.Information, "Controllo:")
                    End If
                    Me.Enabled = True
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                Case "Registra fatture in contabilità"
                    If ControloTipiDocOmogenei() Then
                        ' Unlike "Registra fatture", this label always calls
                        ' RegistraInJalvevioEnterprise, whatever PROGRAMMADIORIGINE holds.
                        RegistraInJalvevioEnterprise()
                    Else
                        MsgBox("Non è possibile registrare automaticamente tipologie di documento diverse", MsgBoxStyle.Information, "Controllo")
                    End If

                Case "Dettaglio registrazione"
                    Dim row As DataRowView = CType(GridListaView.GetFocusedRow(), DataRowView)
                    If row Is Nothing Then
                        Exit Sub
                    End If
                    ' A non-empty ANNOABACO marks a registration. The year and NTESTATAABACO are
                    ' passed with DBAziendaJalvevio to open it.
                    If Len(row("ANNOABACO")) > 0 Then
                        Dim RaccordoG As New clsRaccordoGestionali.RaccordoGestionali
                        RaccordoG.InizializzaDll(StrConnessione, StrConnessioneTMP, CodAnaAzienda)
                        RaccordoG.ApriRegistrazioneInZallaFenEnterprise(DBAziendaJalvevio, row("ANNOABACO"), row("NTESTATAABACO"))
                        RaccordoG = Nothing
                    Else
                        MsgBox("Nessuna registrazione presente", MsgBoxStyle.Information, "Controllo:")
                    End If
                Case "Recupera conto fornitore", "Recupera conto fornitore/cliente"
                    Dim rowrec As DataRowView
                    Dim selectedRowsrec() As Integer = Me.GridListaView.GetSelectedRows()
                    If selectedRowsrec.Length = 0 Then
                        MsgBox("Nessuno dato selezionato", MsgBoxStyle.Information, "Controllo:")
                        Exit Sub
                    End If
                    ' The confirmation warns that accounts and deductibility are overwritten; No
                    ' is the default.
                    If MsgBox("Confermi la sovrascrittura dei conti e delle detraibilità?", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Controllo:") = vbNo Then
                        Exit Sub
                    End If
                    Me.Enabled = False
                    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                    Dim CodSisSur As String = ""
                    Dim Descrizione As String = ""
                    ' detraibile starts at 100 before the loop.
                    Dim detraibile As Decimal = 100
                    Dim CodiceFiscaleRow As String = ""
                    Dim CodiceFiscaleCessionario As String = ""
                    Dim i As Integer
                    For i = 0 To selectedRowsrec.Length - 1
                        rowrec = CType(Me.GridListaView.GetRow(selectedRowsrec(i)), DataRowView)
                        ' Tax codes are reset per invoice and stay empty strings when the grid
                        ' holds DBNull, so the lookups always receive a string.
                        CodiceFiscaleCessionario = ""
                        CodiceFiscaleRow = ""
                        If Not IsDBNull(rowrec("CODICEFISCALECEDENTE")) Then
                            CodiceFiscaleRow = rowrec("CODICEFISCALECEDENTE")
                        End If
                        If Not IsDBNull(rowrec("CODICEFISCALECESSIONARIO")) Then
                            CodiceFiscaleCessionario = rowrec("CODICEFISCALECESSIONARIO")
                        End If
                        ' CodSisSur is cleared for each invoice before its header is read.
                        CodSisSur = ""
                        Rec = New ADODB.Recordset
                        ' The header is opened with optimistic locking so its fields can be
                        ' updated in place.
                        Rec.Open("SELECT * FROM T_DatiGenerali WHERE NTESTATA=" & CLng(rowrec("NTESTATA")) & " AND CodiceAz='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                        If Not Rec.EOF Then
                            ' TIPOAV chooses the lookup. "A" fetches the cost account and VAT
                            ' deductibility from the seller's VAT number and tax code. "V" fetches
                            ' the revenue account from the buyer's and fixes deductibility at 100.
                            ' Both write conto and DETRAIBILE to the header.
                            Select Case Rec.Fields("TIPOAV").Value
                                Case "A"
                                    Dim RaccordoG As New clsRaccordoGestionali.RaccordoGestionali
                                    RaccordoG.InizializzaDll(StrConnessione, StrConnessioneTMP, CodAnaAzienda)
                                    CodSisSur = RaccordoG.ContodiCostoFornitoreEnterprise(rowrec("PARTITAIVACEDENTE"), CodiceFiscaleRow)
                                    detraibile = RaccordoG.DetraibilitaIVAFornitoreEnterprise(rowrec("PARTITAIVACEDENTE"), CodiceFiscaleRow)
                                    Descrizione = RaccordoG.DescrizioneContoEnterprise(CodSisSur)
                                    RaccordoG = Nothing
                                    Rec.Fields("conto").Value = CodSisSur
                                    Rec.Fields("DETRAIBILE").Value = detraibile
                                    Rec.Update()
                                Case "V"
                                    'recupera il conto del cliente
                                    Dim RaccordoG As New clsRaccordoGestionali.RaccordoGestionali
                                    RaccordoG.InizializzaDll(StrConnessione, StrConnessioneTMP, CodAnaAzienda)
                                    CodSisSur = RaccordoG.ContoRicavoClienteEnterprise(rowrec("PARTITAIVACESSIONARIO"), CodiceFiscaleCessionario)
                                    detraibile = 100
                                    Descrizione = RaccordoG.DescrizioneContoEnterprise(CodSisSur)
                                    RaccordoG = Nothing
                                    Rec.Fields("conto").Value = CodSisSur
                                    Rec.Fields("DETRAIBILE").Value = detraibile
                                    Rec.Update()
                            End Select
                        End If
                        Rec.Close()
                        Rec = Nothing

                        Rec = New ADODB.Recordset
                        ' Every line of the invoice in R_DATIBENISERVIZI receives the same account
                        ' and the description from DescrizioneContoEnterprise.
                        Rec.Open("SELECT * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & CLng(rowrec("NTESTATA")) & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                        Do Until Rec.EOF
                            Rec.Fields("CONTO").Value = CodSisSur
                            Rec.Fields("CONTODESCRIZIONE").Value = Descrizione
                            Rec.Update()
                            Rec.MoveNext()
                        Loop
                        Rec.Close()
                        Rec = Nothing

                        Rec = New ADODB.Recordset
                        ' Every summary row in R_DATIRIEPILOGO receives the header's deductibility
                        ' percentage.
                        Rec.Open("SELECT * FROM R_DATIRIEPILOGO WHERE NTESTATA=" & CLng(rowrec("NTESTATA")) & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                        Do Until Rec.EOF
                            Rec.Fields("DETRAIBILE").Value = detraibile
                            Rec.Update()
                            Rec.MoveNext()
                        Loop
                        Rec.Close()
                        Rec = Nothing
                    Next
                    Me.Enabled = True
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    ' The list is reloaded once, after all selected invoices are written.
                    ElencaFatture()
                Case "Dettagli contabili fornitore"
                    Dim rowrec As DataRowView = CType(GridListaView.GetFocusedRow(), DataRowView)
                    Dim PIVA As String = ""
                    Dim CF As String = ""
                    If rowrec Is Nothing Then
                        Exit Sub
                    End If
                    If Not IsDBNull(rowrec("CODICEFISCALECEDENTE")) Then
                        CF = rowrec("CODICEFISCALECEDENTE")
                    End If
                    If Not IsDBNull(rowrec("PARTITAIVACEDENTE")) Then
                        PIVA = rowrec("PARTITAIVACEDENTE")
                    End If
                    ' Rows marked "Emesse" are rejected. PIVA and CF stay empty when the grid
                    ' holds DBNull.
                    If rowrec("TIPORE") = "Emesse" Then
                        MsgBox("E' stata selezionata una fattura emessa", MsgBoxStyle.Information, "Controllo:")
                        Exit Sub
                    End If
                    Dim RaccordoG As New clsRaccordoGestionali.RaccordoGestionali
                    RaccordoG.InizializzaDll(StrConnessione, StrConnessioneTMP, CodAnaAzienda)
                    RaccordoG.DettagliContabiliFornitoreEnterprise(PIVA, CF)
                    RaccordoG = Nothing

                Case "Registra in ZallaFen Gestionale"
                    RegistraInZallaFenGestionale()
                Case "Apri in ZallaFen Gestionale"
                    Dim row As DataRowView = CType(GridListaView.GetFocusedRow(), DataRowView)
                    If row Is Nothing Then
                        Exit Sub
                    End If
                    ' NTESTATAABACO must be positive. 0, set by "Segna come da registrare", and
                    ' -1, set by "Segna come già registrata", both show "Nessuna registrazione
                    ' presente".
                    If CLng(row("NTESTATAABACO")) > 0 Then
                        Dim RaccordoG As New clsRaccordoGestionali.RaccordoGestionali
                        RaccordoG.InizializzaDll(StrConnessione, StrConnessioneTMP, CodAnaAzienda)
                        RaccordoG.ApriRegistrazioneInZallaFenGestionale(row("NTESTATAABACO"))
                        RaccordoG = Nothing
                    Else
                        MsgBox("Nessuna registrazione presente", MsgBoxStyle.Information, "Controllo:")
                    End If
                Case "Registra in ZallaFen Parcellazione"
                    RegistraInZallaFenParcellazione()
                Case "Apri in ZallaFen Parcellazione"
                    Dim row As DataRowView = CType(GridListaView.GetFocusedRow(), DataRowView)
                    If row Is Nothing Then
                        Exit Sub
                    End If
                    ' Same positive-number rule as the entry above.
                    If CLng(row("NTESTATAABACO")) > 0 Then
                        Dim RaccordoG As New clsRaccordoGestionali.RaccordoGestionali
                        RaccordoG.InizializzaDll(StrConnessione, StrConnessioneTMP, CodAnaAzienda)
                        RaccordoG.ApriRegistrazioneInZallaFenParcellazione(row("NTESTATAABACO"))
                        RaccordoG = Nothing
                    Else
                        MsgBox("Nessuna registrazione presente", MsgBoxStyle.Information, "Controllo:")
                    End If

                Case "Esporta allegati"
                    Dim row As DataRowView = CType(GridListaView.GetFocusedRow(), DataRowView)
                    If row Is Nothing Then
                        Exit Sub
                    End If

                    ' Under TsPlus the folder dialog is not shown and files go to CartellaDownload
                    ' instead.
                    Dim folderDialog As New FolderBrowserDialog
                    Try
                        folderDialog.SelectedPath = PercorssoFileXML
                    Catch ex As Exception

                    End Try
                    If Not TsPlus Then
                        If folderDialog.ShowDialog() <> DialogResult.OK Then
                            Exit Sub
                        End If
                    End If
                    Dim udtFatturaZ As FatturaElettronicaType
                    Dim Stream1 As StreamReader
                    Dim Serializer1 As XmlSerializer
                    Dim NomeFile As String
                    Dim PathCompleto As String
                    ' If the XML named in the row no longer exists, nothing is read and a message
                    ' says it was removed.
                    If System.IO.File.Exists(row("NOMEFILEXML")) = True Then
                        Stream1 = New StreamReader(row("NOMEFILEXML").ToString)
                        Try
                            Serializer1 = New XmlSerializer(GetType(FatturaElettronicaType))
                            ' The file is deserialized into FatturaElettronicaType. The reader is
                            ' closed in Finally even when deserialization throws.
                            udtFatturaZ = Serializer1.Deserialize(Stream1)
                        Finally
                            Stream1.Close()
                        End Try
                        Dim FatturaElettronicaBodyT As FatturaElettronicaBodyType
                        ' Only the body at index 0 is examined for attachments.
                        FatturaElettronicaBodyT = udtFatturaZ.FatturaElettronicaBody(0)
                        Dim AllegatiArray As AllegatiType()
                        Dim Allegato As AllegatiType
                        AllegatiArray = FatturaElettronicaBodyT.Allegati
                        ' A missing Allegati array and an empty one both lead to "Il documento non
                        ' contiene allegati".
                        If AllegatiArray IsNot Nothing Then
                            If AllegatiArray.Count > 0 Then
                                For i As Integer = 0 To AllegatiArray.Count - 1
                                    Allegato = AllegatiArray(i)
                                    NomeFile = Allegato.NomeAttachment
                                    ' Names pass ControlloCaratteri, then lose '/', ':', '\' and
                                    ' spaces. The Replace calls alone turn "Doc 1/2.pdf" into
                                    ' "Doc12.pdf".
                                    NomeFile = ControlloCaratteri(NomeFile)
                                    NomeFile = Replace(NomeFile, "/", "")
                                    NomeFile = Replace(NomeFile, ":", "")
                                    NomeFile = Replace(NomeFile, "\", "")
                                    NomeFile = Replace(NomeFile, " ", "")

                                    If Not TsPlus Then
                                        PathCompleto = folderDialog.SelectedPath + "\" + NomeFile
                                        ' An existing file is replaced only after Yes. No, or a
                                        ' failed delete, skips this attachment and moves on to the
                                        ' next.
                                        If System.IO.File.Exists(PathCompleto) = True Then
                                            If MsgBox("Il file " & PathCompleto & " esiste già, vuoi sovrascriverlo?", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = vbYes Then
                                                Try
                                                    Kill(PathCompleto)
                                                Catch ex As Exception
                                                    GestioneErroreNet(0, ex.Message, Me.Text & " Esporta allegati")
                                                    Continue For
                                                End Try
                                            Else
                                                Continue For
                                            End If
                                        End If
                                        Try
                                            ' The attachment bytes are written as they are; a
                                            ' write error is reported and the loop continues.
                                            File.WriteAllBytes(PathCompleto, Allegato.Attachment)
                                        Catch ex As Exception
                                            GestioneErroreNet(0, ex.Message, Me.Text & " Esporta allegati")
                                        End Try
                                    Else
                                        ' Under TsPlus an existing file is deleted without asking,
                                        ' and each written file is opened at once with ApriFile.
                                        PathCompleto = CartellaDownload + "\" + NomeFile
                                        If System.IO.File.Exists(PathCompleto) = True Then

                                            Try
                                                Kill(PathCompleto)
                                            Catch ex As Exception
                                                GestioneErroreNet(0, ex.Message, Me.Text & " Esporta allegati")
                                                Continue For
                                            End Try

                                        End If
                                        Try
                                            File.WriteAllBytes(PathCompleto, Allegato.Attachment)
                                        Catch ex As Exception
                                            GestioneErroreNet(0, ex.Message, Me.Text & " Esporta allegati")
                                        End Try
                                        If System.IO.File.Exists(PathCompleto) = True Then
                                            ApriFile(PathCompleto)
                                        Else
                                            MsgBox("FIle allegato inesistente", MsgBoxStyle.Information, "Controllo:")
                                        End If
                                    End If
                                Next
                                ' The dialog's folder is stored as UltimaPath after the loop, also
                                ' under TsPlus where the dialog was not shown.
                                SaveSetting("FatturaPAUI", "Costanti", "UltimaPath", folderDialog.SelectedPath)
                                MsgBox("Esportazione terminata", MsgBoxStyle.Information, "Controllo:")
                            Else
                                MsgBox("Il documento non contiene allegati", MsgBoxStyle.Information, "Controllo:")
                            End If
                        Else
                            MsgBox("Il documento non contiene allegati", MsgBoxStyle.Information, "Controllo:")
                        End If
                    Else
                        MsgBox("Il file " & row("NOMEFILEXML") & " è stato rimosso", MsgBoxStyle.Information, "Controllo:")
                    End If
                Case "Segna come già registrata"
                    Dim rowrecord As DataRowView
                    Dim selectedRowsRec() As Integer = Me.GridListaView.GetSelectedRows()
                    ' No is the default. There is no selection check: with nothing selected the
                    ' loop does nothing and the list is only reloaded.
                    If MsgBox("Confermi la forzatura della registrazione per le fatture selezionate?", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Controllo:") = vbNo Then
                        Exit Sub
                    End If
                    For j As Integer = 0 To selectedRowsRec.Length - 1
                        rowrecord = CType(Me.GridListaView.GetRow(selectedRowsRec(j)), DataRowView)
                        Rec = New ADODB.Recordset
                        Rec.Open("SELECT * FROM T_DATIGENERALI WHERE NTESTATA=" & CLng(rowrecord("NTESTATA")) & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                        If Not Rec.EOF Then
                            ' Null or 0 becomes -1, which the "Apri in..." commands treat as no
                            ' registration; an existing positive number is left alone.
                            If IsDBNull(Rec.Fields("NTESTATAABACO").Value) Then
                                Rec.Fields("NTESTATAABACO").Value = -1
                                Rec.Update()
                            Else
                                If Rec.Fields("NTESTATAABACO").Value = 0 Then
                                    Rec.Fields("NTESTATAABACO").Value = -1
                                    Rec.Update()
                                End If
                            End If
                        End If
                        Rec.Close()
                        Rec = Nothing
                    Next
                    ElencaFatture()

                Case "Segna come da registrare"
                    Dim rowrecord As DataRowView
                    Dim selectedRowsRec() As Integer = Me.GridListaView.GetSelectedRows()
                    If MsgBox("Confermi la forzatura della registrazione per le fatture selezionate?", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Controllo:") = vbNo Then
                        Exit Sub
                    End If
                    For j As Integer = 0 To selectedRowsRec.Length - 1
                        rowrecord = CType(Me.GridListaView.GetRow(selectedRowsRec(j)), DataRowView)
                        Rec = New ADODB.Recordset
                        Rec.Open("SELECT * FROM T_DATIGENERALI WHERE NTESTATA=" & CLng(rowrecord("NTESTATA")) & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                        If Not Rec.EOF Then
                            ' Resets without condition: NTESTATAABACO becomes 0 and ANNOABACO
                            ' empty, which "Dettaglio registrazione" reads as no registration.
                            Rec.Fields("NTESTATAABACO").Value = 0
                            Rec.Fields("ANNOABACO").Value = ""
                            Rec.Update()
                        End If
                        Rec.Close()
                        Rec = Nothing
                    Next
                    ElencaFatture()
                Case "Esporta singoli file xml"
                    ' Per-file export is refused under TsPlus, which points to the ZIP export
                    ' instead.
                    If TsPlus Then
                        MsgBox("Non disponibile nella versione cloud, utilizzare la funzione Esporta file per commercialisti")
                        Exit Sub
                    End If
                    EportaFileXmlAcquisti()
                Case "Esporta file", "Esporta file xml per commercialisti"
                    Dim CartellaSourceRec As String
                    CartellaSourceRec = CartellaDtb + "\FilexmlACQ"
                    Dim FileToSave As New SaveFileDialog
                    Dim rowView As DataRowView
                    Dim selectedRows() As Integer = Me.GridListaView.GetSelectedRows()
                    Dim i As Integer
                    Dim PathFileSource As String
                    PathFileSource = ""
                    Dim PathFileDest As String
                    PathFileDest = ""
                    Dim CartellaTmpExport As String
                    ' The staging folder lives under the user's local application data, one per
                    ' UtenteUI.
                    CartellaTmpExport = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "\ZallaFen\" + UtenteUI
                    Dim Cartellaexpcommercialisti As String
                    ' Its name joins millisecond, second, minute, year, month and day without
                    ' padding, plus "exp".
                    Cartellaexpcommercialisti = CartellaTmpExport & "\" & Now.Millisecond & Now.Second & Now.Minute & Now.Year & Now.Month & Now.Day & "exp"
                    If selectedRows.Length = 0 Then
                        MsgBox("Nessun documento selezionato", MsgBoxStyle.Information, "Controllo:")
                        Exit Sub
                    End If
                    ' Outside TsPlus the user picks the target ZIP, named Fatturexmlexport.zip by
                    ' default. Under TsPlus no dialog appears and the ZIP is opened at the end
                    ' instead.
                    If Not TsPlus Then
                        FileToSave.FileName = "Fatturexmlexport.zip"
                        Try
                            FileToSave.InitialDirectory = PercorssoFileXML
                        Catch ex As Exception

                        End Try

                        FileToSave.Filter = "File zip | *.zip"
                        If FileToSave.ShowDialog <> DialogResult.OK Then
                            Exit Sub
                        End If
                    End If

                    ' Any exception in the copy or ZIP step is reported and ends the command,
                    ' so "Esportazione terminata" below is shown only without errors.
                    Try
                        If Not Directory.Exists(Cartellaexpcommercialisti) Then
                            Directory.CreateDirectory(Cartellaexpcommercialisti)
                        End If
                        For i = 0 To selectedRows.Length - 1
                            rowView = CType(GridListaView.GetRow(selectedRows(i)), DataRowView)
                            ' Rows whose XML file is missing are skipped without a message. A
                            ' signed copy named like the XML plus ".p7m" is preferred: for
                            ' "F1.xml" the code first tries "F1.xml.p7m".
                            If File.Exists(rowView("NOMEFILEXML")) = True Then
                                PathFileSource = rowView("NOMEFILEXML") & ".p7m"
                                If File.Exists(PathFileSource) = False Then
                                    PathFileSource = rowView("NOMEFILEXML")
                                End If

                                PathFileDest = Cartellaexpcommercialisti + "\" + Path.GetFileName(PathFileSource)
                                ' An older copy in the staging folder is deleted first, because
                                ' File.Copy with two arguments does not overwrite.
                                If File.Exists(PathFileDest) = True Then
                                    File.Delete(PathFileDest)
                                End If
                                File.Copy(PathFileSource, PathFileDest)
                                ' With ScaricaMetaDati set, the file named in NOMEFILEMT is also
                                ' copied from CartellaDtb\FilexmlACQ.
                                If ScaricaMetaDati Then
                                    Rec = New ADODB.Recordset
                                    Rec.Open("SELECT * FROM FILECREATIACQ WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND NTESTATA=" & CLng(rowView("NTESTATA")) & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                                    If Not Rec.EOF Then
                                        If Not IsDBNull(Rec.Fields("NOMEFILEMT").Value) Then
                                            If Len(Rec.Fields("NOMEFILEMT").Value) > 0 Then
                                                PathFileSource = CartellaSourceRec + "\" & Rec.Fields("NOMEFILEMT").Value
                                                PathFileDest = Cartellaexpcommercialisti + "\" & Rec.Fields("NOMEFILEMT").Value
                                                If File.Exists(PathFileDest) = True Then
                                                    ' A duplicate metadata file needs Yes to be
                                                    ' overwritten. No, or a failed delete, closes the
                                                    ' recordset and goes to the next invoice.
                                                    If MsgBox("Il file " & PathFileDest & " esiste già, vuoi sovrascriverlo?", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = vbYes Then
                                                        Try
                                                            Kill(PathFileDest)
                                                        Catch ex As Exception
                                                            GestioneErroreNet(0, ex.Message, Me.Text & " Esporta file")
                                                            Rec.Close()
                                                            Continue For
                                                        End Try
                                                    Else
                                                        Rec.Close()
                                                        Continue For
                                                    End If
                                                End If
                                                Try
                                                    File.Copy(PathFileSource, PathFileDest)
                                                Catch ex As Exception
                                                    GestioneErroreNet(0, ex.Message, Me.Text & " Esporta file")
                                                End Try
                                            End If
                                        End If
                                    End If
                                    Rec.Close()
                                    Rec = Nothing
                                End If
                            End If
                        Next
                        Dim ClsImportaFatture As New clsFIleFattureXml

                        ClsImportaFatture.ApriFileXML(StrConnessione, CodAnaAzienda, CartellaDtb, PathAllegati, UtenteUI)
                        ' CreaFileZIP packs the staging folder and returns the ZIP path. The copy
                        ' to the user's file overwrites any existing one.
                        PathFileDest = ClsImportaFatture.CreaFileZIP(Cartellaexpcommercialisti)
                        If System.IO.File.Exists(PathFileDest) = True Then
                            If Not TsPlus Then
                                System.IO.File.Copy(PathFileDest, FileToSave.FileName, True)
                            Else
                                ApriFile(PathFileDest)
                            End If
                        Else
                            MsgBox("File " & PathFileDest & " non trovato", MsgBoxStyle.Information, "Controllo:")
                        End If

                        ClsImportaFatture = Nothing
                    Catch ex As Exception
                        GestioneErroreNet(0, ex.Message, Me.Text & " Esporta file")
                        Exit Sub
                    End Try
                    Try
                        If Not TsPlus Then
                            ' The folder of the saved ZIP becomes UltimaPath; an error here is
                            ' ignored because the export has already finished.
                            SaveSetting("FatturaPAUI", "Costanti", "UltimaPath", Path.GetDirectoryName(FileToSave.FileName))
                        End If
                    Catch ex As Exception

                    End Try

                    MsgBox("Esportazione terminata", MsgBoxStyle.Information, "Controllo:")
                Case "Esporta documenti in formato csv", "Esporta documenti in formato CSV"
                    ' The control stays disabled while the CSV is built and is enabled again right
                    ' after.
                    Me.Enabled = False
                    Dim rowView As DataRowView
                    Dim selectedRows() As Integer = Me.GridListaView.GetSelectedRows()

                    Dim ListaView1 As New ListView

                    Dim NTestataAcq As Long
                    NTestataAcq = 0
                    Dim AggiungiDataRicezione As Boolean = False
                    Dim i As Integer
                    For i = 0 To selectedRows.Length - 1
                        rowView = CType(Me.GridListaView.GetRow(selectedRows(i)), DataRowView)

                        ' Each selected invoice becomes a ListView item whose text is NTESTATA
                        ' wrapped in § marks, with the XML file name as sub-item. The ListView
                        ' only carries the list to EsportaInFormatoCSVDocumenti.
                        Dim item1x As ListViewItem = ListaView1.Items.Add("§" & rowView("NTESTATA") & "§")
                        ' NTestataAcq ends as the smallest selected NTESTATA: with 120, 95 and 130
                        ' selected it is 95.
                        If NTestataAcq = 0 Then
                            NTestataAcq = rowView("NTESTATA")
                        Else
                            If CLng(rowView("NTESTATA")) < NTestataAcq Then
                                NTestataAcq = rowView("NTESTATA")
                            End If
                        End If
                        item1x.SubItems.Add(rowView("NOMEFILEXML"))


                    Next
                    ' With nothing selected NTestataAcq stays 0, so no question is asked and
                    ' nothing is exported.
                    If NTestataAcq > 0 Then
                        If MsgBox("Vuoi esportare anche la data di ricezione?", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = vbYes Then
                            AggiungiDataRicezione = True
                        End If
                        ' The smallest NTESTATA, the item list and the receipt-date choice are
                        ' passed together in one call.
                        basCSV.EsportaInFormatoCSVDocumenti(NTestataAcq, ListaView1, AggiungiDataRicezione)

                    End If

                    Me.Enabled = True
                Case "EmettiTD16", "Emetti TD16 integrazione fattura reverse charge interno"
                    Dim Row As DataRowView = CType(GridListaView.GetFocusedRow(), DataRowView)
                    If Row Is Nothing Then
                        Exit Sub
                    End If
                    Dim this As Object = Nothing
                    ' The parent form is passed only when PROGRAMMADIORIGINE is empty; otherwise
                    ' CreaTD16DaformAcq receives Nothing.
                    If Len(PROGRAMMADIORIGINE) = 0 Then
                        this = Me.ParentForm
                    End If
                    ' Mid keeps the first four characters of TIPO, so "TD01 Fattura" is passed as
                    ' "TD01".
                    CreaTD16DaformAcq(Row.Item("NTESTATA"), Row.Item("DATARICEZIONE"), Row.Item("IDSDI"), Row.Item("NUMERO"), Row.Item("Data"), Mid(Row.Item("TIPO"), 1, 4), this)


            End Select

        Catch ex As System.Exception
            ' An error not handled inside a command is reported under this label, and the lines
            ' below still run.
            GestioneErroreNet(0, ex.Message, "UiCommandManager1_CommandClick")
        End Try
        ' Reached after every command that does not leave through Exit Sub or End, so branches
        ' that disabled the control are enabled again here.
        Me.Enabled = True
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

End Class
