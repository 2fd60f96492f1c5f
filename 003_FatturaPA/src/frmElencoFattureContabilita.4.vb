' Dispatches the menu commands of the invoice list control: ComandiMenu receives a command
' caption, and a Select Case sends it to import, registration, account-update, printing, PDF and
' file-export routines that act on the rptcLista grid. Most commands work on the checked rows or
' on the current row. Before reading invoice fields such as NTESTATA and NOMEFILEXML, they climb
' GridEXRow.Parent to the root header row. Database changes go through ADODB recordsets opened on
' the shared Base connection, filtered by NTESTATA and the company code, and are followed by
' ElencaFatture, the same routine the Aggiorna command runs. The TsPlus flag points file commands
' at fixed paths and skips several dialogs. Errors not handled inside a branch fall to one outer
' handler, after which the control is re-enabled.
Imports System.IO
Imports ADODB
Imports System.Xml
Imports DevExpress.XtraEditors
Imports System.DirectoryServices
Imports System.Drawing.Printing
Imports DevExpress.XtraRichEdit
Imports System.Linq
Imports DevExpress.XtraRichEdit.Layout
Imports System.Security.Cryptography
Imports DevExpress.Utils
Imports Formulas
Imports System.Windows.Forms
Imports DevExpress.Data.Filtering.Helpers
Imports DevExpress.XtraRichEdit.API.Native
Imports Janus.Windows.GridEX

Partial Public Class frmElencoFattureContabilita
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Takes the caption of a menu command and runs the matching branch. A caption matching no Case
    ''' runs only the shared setup and the final re-enable. A branch that ends with Exit Sub inside
    ''' the Try skips the re-enable at the bottom, so any branch that disables the control and then
    ''' leaves early restores Enabled and Cursor itself.
    ''' </summary>
    Public Sub ComandiMenu(NomeComando As String)
        Try

            ' Last folder stored with SaveSetting under FatturaPAUI/Costanti/UltimaPath by the
            ' folder-import, attachment-export and file-export branches. It is empty when nothing
            ' has been saved yet, and then the dialogs keep their default start folder.
            Dim UltimoPath As String = GetSetting("FatturaPAUI", "Costanti", "UltimaPath", "")
            Dim RsUP As Recordset = New Recordset
            ' NfileLOG is built for every command, but only the import branches pass it on to
            ' ImportazioneFatture. The text of the current time loses every slash, dot, colon,
            ' backslash and space, so a time part 12:34:56 contributes 123456, and .txt is
            ' appended to form a log file name.
            NfileLOG = Now.ToString
            NfileLOG = Replace(NfileLOG, "/", "")
            NfileLOG = Replace(NfileLOG, ".", "")
            NfileLOG = Replace(NfileLOG, ":", "")
            NfileLOG = Replace(NfileLOG, "\", "")
            NfileLOG = Replace(NfileLOG, " ", "")
            NfileLOG = NfileLOG & ".txt"
            ' With TsPlus set, the stored folder is replaced by the fixed share path, so every
            ' dialog seeded from UltimoPath starts there instead.
            If TsPlus = True Then
                UltimoPath = "\\tsclient\webfile\"
            End If
            Select Case NomeComando
                ' Registration requires all documents to be of one type, as judged by
                ' ControloTipiDocOmogenei. The target routine is then picked by
                ' PROGRAMMADIORIGINE. An empty value ends the command without a message, and a
                ' value matching none of the three cases does nothing.
                Case "Registra fatture"
                    If ControloTipiDocOmogenei() = True Then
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
                ' The SDI read runs only when the verification dialog returns OK. The command
                ' Importa fatture da sistema SDI further down calls the same routine without this
                ' dialog.
                Case "Verifica fatture ricevute"
                    Dim frmVer As New frmVerificaSdi
                    If frmVer.ShowDialog() = DialogResult.OK Then
                        EseguiLetturaFattureSDI()
                    End If
                ' Prints the grid as displayed, in landscape, with the current short date in the
                ' footer. frmPrintPreview receives the configured document, the parent form and
                ' the control's title.
                Case "Stampa lista"
                    PrintDocument.DocumentName = Me.Text
                    PrintDocument.PageHeaderCenter = "Elenco fatture ricevute"
                    PrintDocument.PageFooterCenter = FormatDateTime(Now, DateFormat.ShortDate)
                    PrintDocument.DefaultPageSettings.Landscape = True
                    PrintDocument.GridEX = rptcLista
                    Dim Frm As New frmPrintPreview
                    Frm.Show()
                    Frm.AttivaStampa(PrintDocument, Me.ParentForm, Me.Text)
                Case "Informazioni su..."
                    Dim F As New frmAbout
                    frmAbout.ShowDialog(Me)
                Case "Segna come già letto"
                    Letto("Si")
                Case "Segna come da leggere"
                    Letto("No")
                Case "Elimina"
                    EliminaFatt()
                Case "Aggiorna"
                    ElencaFatture()
                Case "Esporta in formato CSV"
                    EsportaCSVJanus(rptcLista)
                Case "Stampa"
                    StampaFacq()
                Case "Espandi"
                    rptcLista.ExpandRecords()
                Case "Comprimi"
                    rptcLista.CollapseRecords()
                ' Assigns one account, chosen in frmSostituisciConti, to the header account of
                ' each checked invoice and to the accounts of its lines. A cell that is null, or
                ' blank after Trim, is always filled; a filled cell is replaced only when the
                ' dialog's Sovrascrivi option is set. Example with Sovrascrivi off: a header
                ' holding 60.01 keeps it, a line with an empty account gets the new one, and a
                ' line holding 62.00 keeps its value.
                Case "Aggiorna conti"
                    ' Focus moves to the search box before the checked rows are read; any
                    ' exception from that step is ignored.
                    Try
                        Me.txtCercaCessionari.Focus()
                    Catch ex As Exception

                    End Try

                    Dim GRig() As GridEXRow = rptcLista.GetCheckedRows
                    Dim GR As GridEXRow
                    Dim GRRad As GridEXRow
                    Dim BRig() As GridEXRow
                    Dim BRRad() As GridEXRow
                    ' No checked row means nothing is changed and no dialog opens.
                    If GRig.Length = 0 Then
                        MsgBox("Nessun dato selezionato", MsgBoxStyle.Information, "Controllo:")
                        Exit Sub
                    End If
                    Dim ContoAggiornamento As String = ""
                    Dim Sovrascrivi As Boolean = False
                    Dim FrmAgg As New frmSostituisciConti
                    FrmAgg.Programma = PROGRAMMADIORIGINE
                    If FrmAgg.ShowDialog = Windows.Forms.DialogResult.OK Then
                        ContoAggiornamento = FrmAgg.Conto
                        Sovrascrivi = FrmAgg.Sovrascrivi
                        ' RiapriDTB runs once, after the dialog is confirmed and before the first
                        ' save, so a cancelled dialog touches neither the grid nor the database.
                        RiapriDTB()
                        For G = 0 To GRig.Length - 1
                            GR = GRig(G)
                            ' Each change is made inside BeginEdit/EndEdit so the grid shows the
                            ' new value, then SalvaContoTestata writes the same value for that
                            ' header. The three branches below differ only in the condition that
                            ' lets them run.
                            If IsNothing(GR.Cells("CONTOTESTATA").Value) = True Then
                                GR.BeginEdit()
                                GR.Cells("CONTOTESTATA").Value = ContoAggiornamento
                                GR.EndEdit()
                                SalvaContoTestata(GR, ContoAggiornamento)
                            Else
                                If Len(Trim(GR.Cells("CONTOTESTATA").Value)) = 0 Then
                                    GR.BeginEdit()
                                    GR.Cells("CONTOTESTATA").Value = ContoAggiornamento
                                    GR.EndEdit()
                                    SalvaContoTestata(GR, ContoAggiornamento)
                                Else
                                    If Sovrascrivi = True Then
                                        GR.BeginEdit()
                                        GR.Cells("CONTOTESTATA").Value = ContoAggiornamento
                                        GR.EndEdit()
                                        SalvaContoTestata(GR, ContoAggiornamento)
                                    End If
                                End If
                            End If
                            BRig = GR.GetChildRows
                            ' Account updates take the line rows from the first child row of the
                            ' header. A header without child rows has no lines to update.
                            If BRig IsNot Nothing AndAlso BRig.Length > 0 Then BRRad = BRig(0).GetChildRows Else BRRad = New GridEXRow() {}
                            For R = 0 To BRRad.Length - 1
                                GRRad = BRRad(R)
                                ' Line rows get the same three-way test on CONTO. Every change
                                ' also clears CONTODESCRIZIONE and passes the line's NRLINEA,
                                ' together with the header row, to SalvaConto.
                                If IsNothing(GRRad.Cells("CONTO").Value) = True Then
                                    GRRad.BeginEdit()
                                    GRRad.Cells("CONTO").Value = ContoAggiornamento
                                    GRRad.Cells("CONTODESCRIZIONE").Value = ""
                                    GRRad.EndEdit()
                                    SalvaConto(GR, ContoAggiornamento, GRRad.Cells("NRLINEA").Value, GRRad)
                                Else
                                    If Len(Trim(GRRad.Cells("CONTO").Value)) = 0 Then
                                        GRRad.BeginEdit()
                                        GRRad.Cells("CONTO").Value = ContoAggiornamento
                                        GRRad.Cells("CONTODESCRIZIONE").Value = ""
                                        GRRad.EndEdit()
                                        SalvaConto(GR, ContoAggiornamento, GRRad.Cells("NRLINEA").Value, GRRad)
                                    Else
                                        If Sovrascrivi = True Then
                                            GRRad.BeginEdit()
                                            GRRad.Cells("CONTO").Value = ContoAggiornamento
                                            GRRad.Cells("CONTODESCRIZIONE").Value = ""
                                            GRRad.EndEdit()
                                            SalvaConto(GR, ContoAggiornamento, GRRad.Cells("NRLINEA").Value, GRRad)
                                        End If
                                    End If
                                End If
                            Next
                            ' Runs after all lines of this header have been processed, even when
                            ' none changed, so it sees the final header and line accounts.
                            VerificaContoTestataDiversi(GR)
                        Next
                        ' The dialog is disposed only on the OK path, and disposal errors are
                        ' ignored.
                        Try
                            FrmAgg.Dispose()
                        Catch ex As Exception
                        End Try
                    End If
                ' Imports every invoice file in a chosen folder. After the range reset below,
                ' nothing more happens while VersioneDemo(False) returns True.
                Case "Fatture elettroniche"
                    Try
                        Dim F As System.Windows.Forms.FolderBrowserDialog
                        ' Both ends of the list date range are reset to 01/01/1980 before any
                        ' dialog opens, so they keep that value even when the user cancels.
                        DataInizioListaAcq = "01/01/1980"
                        DataFineListaAcq = "01/01/1980"
                        If VersioneDemo(False) = False Then
                            F = New FolderBrowserDialog
                            Dim Path As String = ""
                            ' A stored folder is offered as the start folder; if assigning it
                            ' fails, the error is ignored and the dialog opens at its default.
                            If Len(UltimoPath) > 0 Then
                                Try
                                    F.SelectedPath = UltimoPath
                                Catch ex As Exception

                                End Try
                            End If
                            If F.ShowDialog = Windows.Forms.DialogResult.OK Then
                                Path = F.SelectedPath
                                ' The chosen folder is saved before importing, so it is remembered
                                ' even if the import then fails.
                                SaveSetting("FatturaPAUI", "Costanti", "UltimaPath", Path)
                                Dim classeFIleFatture As New quaviRel.clsFIleFattureXml
                                classeFIleFatture.ApriFileXML(StrConnessione, CodAnaAzienda, CartellaDtb, PathAllegati, UtenteUI)
                                ' The collection of imported headers is cleared before
                                ' ImportazioneFatture, so RestituisciCollTestateImportEmesse
                                ' returns only the headers from this run.
                                classeFIleFatture.CancellaCollTestateImportEmesse()
                                classeFIleFatture.ImportazioneFatture(Me, False, PROGRAMMADIORIGINE, Path, True, NfileLOG)
                                If classeFIleFatture.ContaFatture > 0 Then
                                    Dim CollTestate As New Collection
                                    CollTestate = classeFIleFatture.RestituisciCollTestateImportEmesse
                                    If CollTestate.Count > 0 Then
                                        ' VB Collection indexes start at 1. A header that fails
                                        ' ControlloFormale is skipped here without a message, and
                                        ' ApriLog runs once after every header has been tried.
                                        For CT = 1 To CollTestate.Count
                                            If basControlli.ControlloFormale(CollTestate(CT), True, False, True) = True Then
                                                basModulo.CreaFileXML(CollTestate(CT), 0, False, False, False)
                                            End If
                                        Next
                                        ApriLog()
                                    End If
                                End If
                                classeFIleFatture = Nothing
                                ' Unlike the file import below, this path shows no count message
                                ' and leaves the 1980 range in place before ElencaFatture runs.
                                ElencaFatture()
                            Else
                                Exit Sub
                            End If
                        End If
                    Catch ex As Exception
                        ' Errors in this branch are reported under the label ImportDaXml, not
                        ' under the outer handler's label.
                        GestioneErroreNet(0, ex.Message, "ImportDaXml")
                    End Try
                ' Imports one chosen file. A zip archive is extracted and its folder imported like
                ' a folder; an xml or p7m file is imported directly, using a reception date asked
                ' from the user.
                Case "Importa fatture"
                    DataInizioListaAcq = "01/01/1980"
                    DataFineListaAcq = "01/01/1980"
                    If VersioneDemo(False) = False Then
                        Dim IMP As New OpenFileDialog
                        If Len(UltimoPath) > 0 Then
                            IMP.InitialDirectory = UltimoPath
                        End If
                        ' OpenFileDialog starts on the first filter, so under TsPlus zip files are
                        ' listed first and otherwise xml files are.
                        If TsPlus = True Then
                            IMP.Filter = "File zip|*.zip|File xml|*.xml|File p7m|*.p7m"
                        Else
                            IMP.Filter = "File xml|*.xml|File p7m|*.p7m|File zip|*.zip"
                        End If
                        If IMP.ShowDialog = DialogResult.OK Then
                            Dim classeFIleFatture As New quaviRel.clsFIleFattureXml
                            classeFIleFatture.ApriFileXML(StrConnessione, CodAnaAzienda, CartellaDtb, PathAllegati, UtenteUI)
                            Dim Min As Date
                            ' The reception date is asked only for non-zip files, and a returned
                            ' date in the year 1980 ends the command before anything is imported.
                            ' For a zip file, Min keeps its default value and is never used.
                            If LCase(Path.GetExtension(IMP.FileName)) <> ".zip" Then
                                Min = classeFIleFatture.ChiediDataRicezione
                                If Min.Year = 1980 Then
                                    Exit Sub
                                End If
                            End If
                            classeFIleFatture.CancellaCollTestateImportEmesse()
                            If LCase(Path.GetExtension(IMP.FileName)) = ".zip" Then
                                ' EstraiFileZIP returns the extraction folder, which is then
                                ' imported with MENU.Parent as the first argument, where the
                                ' folder import above passes Me.
                                Dim cartellaestrazione As String = classeFIleFatture.EstraiFileZIP(Me, IMP.FileName)
                                classeFIleFatture.ImportazioneFatture(MENU.Parent, False, PROGRAMMADIORIGINE, cartellaestrazione, True, NfileLOG)
                            Else
                                classeFIleFatture.ImportaFileXml(IMP.FileName, "", False, Min, PROGRAMMADIORIGINE)
                            End If
                            ' On success, the message shows the count and the period DataI to
                            ' DataF. The list range is then set to that period, SistemaFiltri
                            ' runs, and the Base connection is closed and reopened before
                            ' ElencaFatture.
                            If classeFIleFatture.ContaFatture > 0 Then
                                Dim CollTestate As New Collection
                                CollTestate = classeFIleFatture.RestituisciCollTestateImportEmesse
                                If CollTestate.Count > 0 Then
                                    For CT = 1 To CollTestate.Count
                                        If basControlli.ControlloFormale(CollTestate(CT), True, False, True) = True Then
                                            basModulo.CreaFileXML(CollTestate(CT), 0, False, False, False)
                                        End If
                                    Next
                                    ApriLog()
                                End If
                                MsgBox("Import terminato. Sono stati importati nr. " & classeFIleFatture.ContaFatture & " documenti." & Environment.NewLine & "Periodo: " & classeFIleFatture.DataI & " - " & classeFIleFatture.DataF, MsgBoxStyle.Information, "Controllo:")
                                DataInizioListaAcq = classeFIleFatture.DataI
                                DataFineListaAcq = classeFIleFatture.DataF
                                SistemaFiltri()
                                Base.Close()
                                Base.Open()
                                ElencaFatture()
                            Else
                                ' When nothing was imported, only the count is shown, and the list
                                ' and its 1980 range are left untouched.
                                MsgBox("Import terminato. Sono stati importati nr. " & classeFIleFatture.ContaFatture & " documenti.", MsgBoxStyle.Information, "Controllo:")
                            End If
                            classeFIleFatture = Nothing
                        End If
                    End If
                ' Same flow as Importa fatture, with two differences. The reception date is asked
                ' for every file, zip included, so a 1980 answer always cancels. CreaFileXML
                ' receives True as its last argument instead of False.
                Case "Importa fatture emesse per contabilità"
                    DataInizioListaAcq = "01/01/1980"
                    DataFineListaAcq = "01/01/1980"
                    If VersioneDemo(False) = False Then
                        Dim IMP As New OpenFileDialog
                        If Len(UltimoPath) > 0 Then
                            IMP.InitialDirectory = UltimoPath
                        End If
                        If TsPlus = True Then
                            IMP.Filter = "File zip|*.zip|File xml|*.xml|File p7m|*.p7m"
                        Else
                            IMP.Filter = "File xml|*.xml|File p7m|*.p7m|File zip|*.zip"
                        End If

                        If IMP.ShowDialog = DialogResult.OK Then
                            Dim classeFIleFatture As New quaviRel.clsFIleFattureXml
                            classeFIleFatture.ApriFileXML(StrConnessione, CodAnaAzienda, CartellaDtb, PathAllegati, UtenteUI)
                            Dim Min As Date = classeFIleFatture.ChiediDataRicezione
                            If Min.Year = 1980 Then
                                Exit Sub
                            End If
                            classeFIleFatture.CancellaCollTestateImportEmesse()
                            If LCase(Path.GetExtension(IMP.FileName)) = ".zip" Then
                                Dim cartellaestrazione As String = classeFIleFatture.EstraiFileZIP(Me, IMP.FileName)
                                classeFIleFatture.ImportazioneFatture(MENU.Parent, False, PROGRAMMADIORIGINE, cartellaestrazione, True, NfileLOG)
                            Else
                                classeFIleFatture.ImportaFileXml(IMP.FileName, "", False, Min, PROGRAMMADIORIGINE)
                            End If
                            If classeFIleFatture.ContaFatture > 0 Then
                                Dim CollTestate As New Collection
                                CollTestate = classeFIleFatture.RestituisciCollTestateImportEmesse
                                If CollTestate.Count > 0 Then
                                    For CT = 1 To CollTestate.Count
                                        If basControlli.ControlloFormale(CollTestate(CT), True, False, True) = True Then
                                            basModulo.CreaFileXML(CollTestate(CT), 0, False, False, True)
                                        End If
                                    Next
                                    ApriLog()
                                End If
                                MsgBox("Import terminato. Sono stati importati nr. " & classeFIleFatture.ContaFatture & " documenti." & Environment.NewLine & "Periodo: " & classeFIleFatture.DataI & " - " & classeFIleFatture.DataF, MsgBoxStyle.Information, "Controllo:")
                                DataInizioListaAcq = classeFIleFatture.DataI
                                DataFineListaAcq = classeFIleFatture.DataF
                                SistemaFiltri()
                                Base.Close()
                                Base.Open()
                                ElencaFatture()
                            Else
                                MsgBox("Import terminato. Sono stati importati nr. " & classeFIleFatture.ContaFatture & " documenti.", MsgBoxStyle.Information, "Controllo:")
                            End If
                            classeFIleFatture = Nothing
                        End If
                    End If
                Case "Importa fatture da sistema SDI"
                    EseguiLetturaFattureSDI()
                ' Opens frmNotificaEsitoCommittente filled in for the current invoice. It is
                ' available only outside the demo version and only for purchase invoices.
                Case "Invia notifica di esito committente"
                    If VersioneDemo(False) = False Then
                        Dim frm As New frmNotificaEsitoCommittente
                        Dim GRG As Janus.Windows.GridEX.GridEXRow = rptcLista.GetRow
                        ' GetRow returns the current row; with none, or with a group or other
                        ' non-record row, the command ends silently.
                        If GRG Is Nothing Then
                            Exit Sub
                        End If
                        If GRG.RowType <> RowType.Record Then
                            Exit Sub
                        End If
                        ' NTESTATA is read from the selected row before the climb, while TIPO,
                        ' DATA and NUMERO are read from the root header the loop reaches.
                        Dim NTESTATA As Long = GRG.Cells("NTESTATA").Value
                        Do While GRG.Parent IsNot Nothing
                            GRG = GRG.Parent()
                        Loop
                        If GRG.Cells("TIPO").Value <> "Acquisto" Then
                            MsgBox("Funzione valida solo sulle fatture acquisti", MsgBoxStyle.Information, "Controllo:")
                            Exit Sub
                        End If
                        ' Keyset, read-only recordset (ADODB cursor type 1, lock type 1). Single
                        ' quotes in the company code are doubled to keep the SQL literal valid,
                        ' and NTESTATA goes in as a number. A missing row or a null
                        ' IDENTIFICATIVOSDI leaves the form's SDI field empty.
                        RsUP.Open("SELECT * FROM FILECREATIACQ WHERE NTESTATA=" & NTESTATA & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, 1, 1)
                        If RsUP.EOF = False Then
                            If IsDBNull(RsUP.Fields("IDENTIFICATIVOSDI").Value) = False Then
                                frm.txtIDentificativoSdi.Text = RsUP.Fields("IDENTIFICATIVOSDI").Value
                            End If
                        End If
                        RsUP.Close()
                        RsUP = Nothing
                        frm.txtData.Text = FormatDateTime(GRG.Cells("DATA").Value, DateFormat.ShortDate)
                        frm.txtnumero.Text = GRG.Cells("NUMERO").Value
                        frm.txtNtestata.Text = NTESTATA
                        frm.ShowDialog(Me)
                    End If
                ' Shows the sent outcome notification for the current invoice; here NTESTATA is
                ' read from the root row, after the climb.
                Case "Visualizza notifica di esito committente"
                    If VersioneDemo(False) = False Then
                        Dim GR As Janus.Windows.GridEX.GridEXRow = rptcLista.GetRow
                        If GR Is Nothing Then
                            Exit Sub
                        End If
                        If GR.RowType <> RowType.Record Then
                            Exit Sub
                        End If
                        Do While GR.Parent IsNot Nothing
                            GR = GR.Parent()
                        Loop
                        Dim NTESTATA As Long = GR.Cells("NTESTATA").Value
                        ' Only records with a non-empty EC file name match; with no match, the
                        ' no-notification message is shown.
                        RsUP.Open("SELECT * FROM FILECREATIACQ WHERE NTESTATA=" & NTESTATA & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND LEN(EC)>0", Base, 1, 1)
                        If RsUP.EOF = False Then
                            ' The notification sits under CartellaDtb\Filexml_EC_\, in a folder
                            ' named by PROGRESSIVOINVIO padded to ten digits (for example 42
                            ' becomes 0000000042), followed by the EC file name.
                            Dim PathNotifica As String = CartellaDtb & "\" & "Filexml_EC_\" & Format(CLng(RsUP.Fields("PROGRESSIVOINVIO").Value), "0000000000") & "\" & RsUP.Fields("ec").Value
                            Dim PathServizio As String = Application.StartupPath
                            If IO.File.Exists(PathNotifica) = True Then
                                ' EC_v1.0.xsl is copied from the application folder into the
                                ' notification's folder, only when it is absent there, before
                                ' StampaXml runs. If the application folder lacks the stylesheet,
                                ' nothing is shown and no message appears.
                                If IO.File.Exists(PathServizio & "\EC_v1.0.xsl") = True Then
                                    If IO.File.Exists(Path.GetDirectoryName(PathNotifica) & "\EC_v1.0.xsl") = False Then
                                        IO.File.Copy(PathServizio & "\EC_v1.0.xsl", Path.GetDirectoryName(PathNotifica) & "\EC_v1.0.xsl")
                                    End If
                                    StampaXml(PathNotifica)
                                End If
                            Else
                                MsgBox("File " & PathNotifica & " non trovato", MsgBoxStyle.Information, "Controllo:")
                            End If
                        Else
                            MsgBox("Nessuna notifica di esito inviata", MsgBoxStyle.Information, "Controllo:")
                        End If
                        ' Both the found and the not-found paths close the recordset here.
                        RsUP.Close()
                        RsUP = Nothing
                    End If
                ' After a Yes answer (No is the default button), the two layout files in
                ' CartellaDtb are deleted if present, and End then stops the whole program, so no
                ' code after it runs.
                Case "Ripristina visualizzazione", "Ripristino Pannelli"
                    If MsgBox("Attenzione, il programma verrà chiuso, vuoi uscire dal programma?", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = MsgBoxResult.No Then
                        Exit Sub
                    End If
                    If IO.File.Exists(CartellaDtb & "\StampaFattureElettroniche") Then
                        Kill(CartellaDtb & "\StampaFattureElettroniche")
                    End If
                    If IO.File.Exists(CartellaDtb & "\StampaFattureElettronicheLista") Then
                        Kill(CartellaDtb & "\StampaFattureElettronicheLista")
                    End If
                    End
                Case "Raggruppa"
                    rptcLista.GroupByBoxVisible = Not rptcLista.GroupByBoxVisible
                Case "Aggiungi campi alla lista"
                    rptcLista.ShowFieldChooser(Me.ParentForm)
                ' Prints each checked invoice on the default printer through the wbAnteprima
                ' browser; under TsPlus the confirmation question is skipped.
                Case ("Stampa diretta su stampante predefinita")
                    Dim GRig() As GridEXRow = rptcLista.GetCheckedRows
                    Dim GR As GridEXRow
                    Dim RelativePath As Object = Nothing
                    Dim Wb As New System.Windows.Forms.WebBrowser
                    If (GRig.Count = 0) Then
                        MsgBox("Nessun dato selezionato", MsgBoxStyle.Information, "Controllo:")
                    Else
                        If TsPlus = False Then
                            If MsgBox("Confermi la stampa diretta dei documenti selezionati sulla stampante predefinita?", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Controllo stampa:") = MsgBoxResult.No Then
                                Exit Sub
                            End If
                        End If
                        Me.Enabled = False
                        Me.Cursor = Cursors.WaitCursor
                        ' Checked line rows are climbed to their root header, so a header and one
                        ' of its lines that are both checked print the same invoice twice.
                        For G = 0 To GRig.Count - 1
                            GR = GRig(G)
                            If GR.RowType = RowType.Record Then
                                Do While GR.Parent IsNot Nothing
                                    GR = GR.Parent()
                                Loop
                                ' StampaRiga loads the invoice into wbAnteprima. The loop pumps
                                ' messages with DoEvents until the page reports Complete, so Print
                                ' runs only on a fully loaded page.
                                StampaRiga(GR)
                                Do While wbAnteprima.ReadyState <> WebBrowserReadyState.Complete
                                    Application.DoEvents()
                                Loop
                                wbAnteprima.Print()
                            End If
                        Next
                    End If
                    ' Reached on both the empty-selection path and the printing path.
                    Me.Enabled = True
                    Me.Cursor = Cursors.Default
                ' Writes each checked invoice as a PDF named after its XML file, along four paths.
                ' TsPlus decides the target: a chosen folder, or the fixed share with no dialog.
                ' VerificaChrome decides the writer: frmExportPDF when it returns False,
                ' StampainPDFChrome otherwise.
                Case "Stampa in pdf"
                    Dim GRig() As GridEXRow = rptcLista.GetCheckedRows
                    Dim GR As GridEXRow
                    Dim RelativePath As Object = Nothing
                    Dim Wb As New System.Windows.Forms.WebBrowser
                    If (GRig.Count = 0) Then
                        MsgBox("Nessun dato selezionato", MsgBoxStyle.Information, "Controllo:")
                    Else
                        Dim NomeFilePdf As String = ""
                        ' AspettaPDF is an optional pause between StampainPDFChrome calls. It is
                        ' applied only when the stored text is numeric, and is passed to
                        ' basModulo.Aspetta as a Long.
                        Dim Aspetta As String = GetSetting("FatturaPAUI", "Costanti", "AspettaPDF", "")
                        If TsPlus = False Then
                            If VerificaChrome() = False Then
                                Dim FOL As New FolderBrowserDialog
                                ' Cancelling the folder dialog ends the command before the control
                                ' is disabled.
                                If FOL.ShowDialog() <> DialogResult.OK Then
                                    Exit Sub
                                End If
                                Me.Enabled = False
                                Me.Cursor = Cursors.WaitCursor
                                ' The export form is created once and kept hidden; EsportaInPDF is
                                ' then called for each invoice with the converted print file and
                                ' the target path.
                                Dim frmExportPdf As New frmExportPDF
                                frmExportPdf.Hide()
                                For G = 0 To GRig.Count - 1
                                    GR = GRig(G)
                                    If GR.RowType = RowType.Record Then
                                        Do While GR.Parent IsNot Nothing
                                            GR = GR.Parent()
                                        Loop
                                        ' The PDF name is the upper-cased XML file name with .XML
                                        ' replaced by .pdf, so fattura_1.xml gives FATTURA_1.pdf.
                                        ' A name without .XML keeps its upper-cased form
                                        ' unchanged.
                                        NomeFilePdf = Replace(UCase(Path.GetFileName(GR.Cells("NOMEFILEXML").Value)), ".XML", ".pdf")
                                        frmExportPdf.EsportaInPDF(ConvertiFileStampa(GR.Cells("NOMEFILEXML").Value, GR.Cells("FORMATOTRASMISSIONE").Value, cmbModulo.Text), FOL.SelectedPath & "\" & NomeFilePdf)
                                    End If
                                Next
                                ' This path shows its own message and re-enables the control
                                ' before Exit Sub, because leaving inside the Try skips the
                                ' re-enable at the bottom.
                                MsgBox("Creazione terminata", MsgBoxStyle.Information, "Controllo:")
                                Me.Enabled = True
                                Me.Cursor = Cursors.Default
                                Exit Sub
                            Else
                                Dim FOL As New FolderBrowserDialog
                                If FOL.ShowDialog() <> DialogResult.OK Then
                                    Exit Sub
                                End If
                                Me.Enabled = False
                                Me.Cursor = Cursors.WaitCursor
                                For G = 0 To GRig.Count - 1
                                    GR = GRig(G)
                                    If GR.RowType = RowType.Record Then
                                        Do While GR.Parent IsNot Nothing
                                            GR = GR.Parent()
                                        Loop
                                        NomeFilePdf = Replace(UCase(Path.GetFileName(GR.Cells("NOMEFILEXML").Value)), ".XML", ".pdf")
                                        ' ConvertiFileStampa builds the print file from the XML
                                        ' name, its FORMATOTRASMISSIONE and the model chosen in
                                        ' cmbModulo. StampainPDFChrome takes the target first and
                                        ' the source second, the reverse of EsportaInPDF.
                                        StampainPDFChrome(FOL.SelectedPath & "\" & NomeFilePdf, ConvertiFileStampa(GR.Cells("NOMEFILEXML").Value, GR.Cells("FORMATOTRASMISSIONE").Value, cmbModulo.Text))
                                        If Len(Aspetta) > 0 Then
                                            If IsNumeric(Aspetta) Then
                                                basModulo.Aspetta(CLng(Aspetta))
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        Else
                            If VerificaChrome() = False Then
                                Me.Enabled = False
                                Me.Cursor = Cursors.WaitCursor
                                Dim frmExportPdf As New frmExportPDF
                                frmExportPdf.Hide()
                                For G = 0 To GRig.Count - 1
                                    GR = GRig(G)
                                    If GR.RowType = RowType.Record Then
                                        Do While GR.Parent IsNot Nothing
                                            GR = GR.Parent()
                                        Loop
                                        NomeFilePdf = Replace(UCase(Path.GetFileName(GR.Cells("NOMEFILEXML").Value)), ".XML", ".pdf")
                                        ' Under TsPlus no folder is asked for; every PDF goes to
                                        ' the fixed share path.
                                        frmExportPdf.EsportaInPDF(ConvertiFileStampa(GR.Cells("NOMEFILEXML").Value, GR.Cells("FORMATOTRASMISSIONE").Value, cmbModulo.Text), "\\tsclient\webfile\" & NomeFilePdf)
                                    End If
                                Next
                                MsgBox("Creazione terminata", MsgBoxStyle.Information, "Controllo:")
                                Me.Enabled = True
                                Me.Cursor = Cursors.Default
                                Exit Sub
                            Else
                                Me.Enabled = False
                                Me.Cursor = Cursors.WaitCursor
                                For G = 0 To GRig.Count - 1
                                    GR = GRig(G)
                                    If GR.RowType = RowType.Record Then
                                        Do While GR.Parent IsNot Nothing
                                            GR = GR.Parent()
                                        Loop
                                        NomeFilePdf = Replace(UCase(Path.GetFileName(GR.Cells("NOMEFILEXML").Value)), ".XML", ".pdf")
                                        StampainPDFChrome("\\tsclient\webfile\" & NomeFilePdf, ConvertiFileStampa(GR.Cells("NOMEFILEXML").Value, GR.Cells("FORMATOTRASMISSIONE").Value, cmbModulo.Text))
                                        If Len(Aspetta) > 0 Then
                                            If IsNumeric(Aspetta) Then
                                                basModulo.Aspetta(CLng(Aspetta))
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                        ' Only the StampainPDFChrome paths reach this shared completion message;
                        ' the frmExportPDF paths have already left.
                        MsgBox("Creazione terminata", MsgBoxStyle.Information, "Controllo:")
                    End If
                    Me.Enabled = True
                    Me.Cursor = Cursors.Default
                ' Always calls RegistraInJalvevioEnterprise, whatever PROGRAMMADIORIGINE holds,
                ' after the same document-type check as Registra fatture.
                Case "Registra fatture in contabilità"
                    If ControloTipiDocOmogenei() = True Then
                        RegistraInJalvevioEnterprise()
                    Else
                        MsgBox("Non è possibile registrare automaticamente tipologie di documento diverse", MsgBoxStyle.Information, "Controllo")
                    End If
                ' Opens the registration linked to the root row of the current invoice, identified
                ' by ANNOABACO and NTESTATAABACO. An empty ANNOABACO, as written by Segna come da
                ' registrare, gives the no-registration message.
                Case "Dettaglio registrazione"
                    Dim G As Janus.Windows.GridEX.GridEXRow = rptcLista.GetRow
                    If G Is Nothing Then
                        Exit Sub
                    End If
                    If G.RowType = RowType.Record Then
                        Do While G.Parent IsNot Nothing
                            G = G.Parent()
                        Loop
                        If Len(G.Cells("ANNOABACO").Value) > 0 Then
                            ' Each use of RaccordoGestionali creates a fresh instance and calls
                            ' InizializzaDll with both connection strings and the company code
                            ' before any other method.
                            Dim Classe_Raccordo As New clsRaccordoGestionali.RaccordoGestionali
                            Classe_Raccordo.InizializzaDll(StrConnessione, StrConnessioneTMP, CodAnaAzienda)
                            Classe_Raccordo.ApriRegistrazioneInZallaFenEnterprise(DBAziendaJalvevio, G.Cells("ANNOABACO").Value, G.Cells("NTESTATAABACO").Value, False)
                            Classe_Raccordo = Nothing
                        Else
                            MsgBox("Nessuna registrazione presente", MsgBoxStyle.Information, "Controllo:")
                        End If
                    End If
                ' After one confirmation, looks up an account and a VAT deductibility from the
                ' counterparty of each checked invoice. It writes them to the header, to every
                ' goods/services line and to every summary line.
                Case "Recupera conto fornitore"
                    Dim ContoFornitore As String = ""
                    Dim Detraibile As Decimal = 100
                    Dim GRig() As GridEXRow = rptcLista.GetCheckedRows
                    Dim GR As GridEXRow
                    Dim Descrizione As String = ""
                    If GRig.Length = 0 Then
                        MsgBox("Nessuno dato selezionato", MsgBoxStyle.Information, "Controllo:")
                        Exit Sub
                    End If
                    If MsgBox("Confermi la sovrascrittura dei conti e delle detraibilità?", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Controllo:") = MsgBoxResult.No Then
                        Exit Sub
                    End If
                    Me.Enabled = False
                    Me.Cursor = Cursors.WaitCursor
                    For G = 0 To GRig.Length - 1
                        GR = GRig(G)
                        ' ContoFornitore is cleared for every invoice. Detraibile and Descrizione
                        ' keep the previous invoice's values (100 and empty for the first) when
                        ' the header is missing or TIPOAV is neither A nor V, and the line updates
                        ' below still run in that case, writing an empty account.
                        ContoFornitore = ""
                        RsUP = New Recordset
                        ' Opened with lock type 3 (optimistic) so fields can be updated. TIPOAV A
                        ' takes the cost account and deductibility from the seller's VAT number
                        ' and tax code. V takes the revenue account from the buyer's and fixes
                        ' deductibility at 100.
                        RsUP.Open("SELECT * FROM T_DatiGenerali WHERE NTESTATA=" & CLng(GR.Cells("NTESTATA").Value) & " AND CodiceAz='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, 1, 3)
                        If RsUP.EOF = False Then
                            Select Case RsUP.Fields("TIPOAV").Value
                                Case "A"
                                    Dim Classe_Raccordo As New clsRaccordoGestionali.RaccordoGestionali
                                    Classe_Raccordo.InizializzaDll(StrConnessione, StrConnessioneTMP, CodAnaAzienda)
                                    ContoFornitore = Classe_Raccordo.ContodiCostoFornitoreEnterprise(GR.Cells("PARTITAIVACEDENTE").Value, GR.Cells("CODICEFISCALECEDENTE").Value)
                                    Detraibile = Classe_Raccordo.DetraibilitaIVAFornitoreEnterprise(GR.Cells("PARTITAIVACEDENTE").Value, GR.Cells("CODICEFISCALECEDENTE").Value)
                                    Descrizione = Classe_Raccordo.DescrizioneContoEnterprise(ContoFornitore)
                                    Classe_Raccordo = Nothing
                                    RsUP.Fields("conto").Value = ContoFornitore
                                    RsUP.Fields("DETRAIBILE").Value = Detraibile
                                    RsUP.Update()
                                Case "V"
                                    Dim Classe_Raccordo As New clsRaccordoGestionali.RaccordoGestionali
                                    Classe_Raccordo.InizializzaDll(StrConnessione, StrConnessioneTMP, CodAnaAzienda)
                                    ContoFornitore = Classe_Raccordo.ContoRicavoClienteEnterprise(GR.Cells("PARTITAIVACESSIONARIO").Value, GR.Cells("CODICEFISCALECESSIONARIO").Value)
                                    Detraibile = 100
                                    Descrizione = Classe_Raccordo.DescrizioneContoEnterprise(ContoFornitore)
                                    Classe_Raccordo = Nothing
                                    RsUP.Fields("conto").Value = ContoFornitore
                                    RsUP.Fields("DETRAIBILE").Value = Detraibile
                                    RsUP.Update()
                            End Select
                        End If
                        RsUP.Close()
                        RsUP = Nothing
                        RsUP = New Recordset
                        ' Every goods/services line of the invoice receives the account and its
                        ' description, overwriting whatever it held.
                        RsUP.Open("SELECT * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & CLng(GR.Cells("NTESTATA").Value) & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, 1, 3)
                        Do While RsUP.EOF = False
                            RsUP.Fields("CONTO").Value = ContoFornitore
                            RsUP.Fields("CONTODESCRIZIONE").Value = Descrizione
                            RsUP.Update()
                            RsUP.MoveNext()
                        Loop
                        RsUP.Close()
                        RsUP = Nothing
                        RsUP = New Recordset
                        ' Every VAT summary line receives the same deductibility percentage as the
                        ' header.
                        RsUP.Open("SELECT * FROM R_DATIRIEPILOGO WHERE NTESTATA=" & CLng(GR.Cells("NTESTATA").Value) & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, 1, 3)
                        Do While RsUP.EOF = False
                            RsUP.Fields("DETRAIBILE").Value = Detraibile
                            RsUP.Update()
                            RsUP.MoveNext()
                        Loop
                        RsUP.Close()
                        RsUP = Nothing
                    Next
                    ' An exception inside the loop skips these lines; the outer handler's
                    ' re-enable then applies instead.
                    Me.Enabled = True
                    Me.Cursor = Cursors.Default
                    ElencaFatture()
                ' Shows supplier accounting details for the current row itself, without climbing
                ' to the root. Descrizione carries the seller's tax code and ContoFornitore the
                ' seller's VAT number; each stays empty when its cell is DBNull.
                Case "Dettagli contabili fornitore"
                    Dim G As Janus.Windows.GridEX.GridEXRow = rptcLista.GetRow
                    Dim ContoFornitore As String = ""
                    Dim Descrizione As String = ""
                    If G Is Nothing Then
                        Exit Sub
                    End If
                    If G.RowType = RowType.Record Then
                        If IsDBNull(G.Cells("CODICEFISCALECEDENTE").Value) = False Then
                            Descrizione = G.Cells("CODICEFISCALECEDENTE").Value
                        End If
                        If IsDBNull(G.Cells("PARTITAIVACEDENTE").Value) = False Then
                            ContoFornitore = G.Cells("PARTITAIVACEDENTE").Value
                        End If
                        ' Sales invoices, marked Emesse in TIPORE, are refused with a message.
                        If G.Cells("TIPORE").Value = "Emesse" Then
                            MsgBox("E' stata selezionata una fattura emessa", MsgBoxStyle.Information, "Controllo:")
                            Exit Sub
                        End If
                        Dim ClasseRaccordoGestionali As New clsRaccordoGestionali.RaccordoGestionali
                        ClasseRaccordoGestionali.InizializzaDll(StrConnessione, StrConnessioneTMP, CodAnaAzienda)
                        ClasseRaccordoGestionali.DettagliContabiliFornitoreEnterprise(ContoFornitore, Descrizione)
                        ClasseRaccordoGestionali = Nothing
                    End If
                Case "Registra in ZallaFen Gestionale"
                    RegistraInZallaFenGestionale()
                Case "Apri in ZallaFen Gestionale"
                    Dim GRow As GridEXRow = rptcLista.GetRow
                    If GRow Is Nothing Then
                        Exit Sub
                    End If
                    If GRow.RowType = RowType.Record Then
                        Do While GRow.Parent IsNot Nothing
                            GRow = GRow.Parent()
                        Loop
                        ' A registration opens only when NTESTATAABACO of the root row is above
                        ' zero. Rows forced to -1 by Segna come già registrata, and unregistered
                        ' rows at 0, get the no-registration message.
                        If CLng(GRow.Cells("NTESTATAABACO").Value) > 0 Then
                            Dim Classe_Raccordo As New clsRaccordoGestionali.RaccordoGestionali
                            Classe_Raccordo.InizializzaDll(StrConnessione, StrConnessioneTMP, CodAnaAzienda)
                            Classe_Raccordo.ApriRegistrazioneInZallaFenGestionale(GRow.Cells("NTESTATAABACO").Value)
                            Classe_Raccordo = Nothing
                        Else
                            MsgBox("Nessuna registrazione presente", MsgBoxStyle.Information, "Controllo:")
                        End If
                    End If
                Case "Registra in ZallaFen Parcellazione"
                    RegistraInZallaFenParcellazione()
                Case "Apri in ZallaFen Parcellazione"
                    Dim GRow As GridEXRow = rptcLista.GetRow
                    If GRow Is Nothing Then
                        Exit Sub
                    End If
                    If GRow.RowType = RowType.Record Then
                        Do While GRow.Parent IsNot Nothing
                            GRow = GRow.Parent()
                        Loop
                        ' Same rule as the branch above: only a positive NTESTATAABACO opens a
                        ' registration.
                        If CLng(GRow.Cells("NTESTATAABACO").Value) > 0 Then
                            Dim Classe_Raccordo As New clsRaccordoGestionali.RaccordoGestionali
                            Classe_Raccordo.InizializzaDll(StrConnessione, StrConnessioneTMP, CodAnaAzienda)
                            Classe_Raccordo.ApriRegistrazioneInZallaFenParcellazione(GRow.Cells("NTESTATAABACO").Value)
                            Classe_Raccordo = Nothing
                        Else
                            MsgBox("Nessuna registrazione presente", MsgBoxStyle.Information, "Controllo:")
                        End If
                    End If
                ' Saves the attachments of the current invoice. Its XML file is deserialized into
                ' FatturaElettronicaType, and only the Allegati of the first body are read.
                Case "Esporta allegati"
                    Dim GRig As GridEXRow = rptcLista.GetRow
                    If GRig Is Nothing Then
                        Exit Sub
                    Else
                        Do While GRig.Parent IsNot Nothing
                            GRig = GRig.Parent()
                        Loop
                    End If
                    ' Under TsPlus the folder dialog is not shown and F keeps UltimoPath, which is
                    ' then also what gets saved as the last folder at the end.
                    Dim F As New FolderBrowserDialog
                    Try
                        F.SelectedPath = UltimoPath
                    Catch ex As Exception

                    End Try
                    If TsPlus = False Then
                        If F.ShowDialog() <> DialogResult.OK Then
                            Exit Sub
                        End If
                    End If
                    ' A file missing on disk gives the removed-file message instead of an error.
                    If IO.File.Exists(GRig.Cells("NOMEFILEXML").Value) = True Then
                        Dim Reader As New System.IO.StreamReader(GRig.Cells("NOMEFILEXML").Value.ToString)
                        Dim serializer As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(FatturaElettronicaType))
                        Dim fatturaelettronica As FatturaElettronicaType
                        ' The reader is closed in Finally, so the file is released even when
                        ' deserialization throws; that exception then reaches the outer handler.
                        Try
                            fatturaelettronica = CType(serializer.Deserialize(Reader), FatturaElettronicaType)
                        Finally
                            Reader.Close()
                        End Try
                        Dim FatturaElettronicaBody01 As FatturaElettronicaBodyType = fatturaelettronica.FatturaElettronicaBody(0)
                        Dim Allegato() As AllegatiType = FatturaElettronicaBody01.Allegati
                        If Not Allegato Is Nothing Then
                            ' A null Allegati and an empty one both give the no-attachments
                            ' message.
                            If Allegato.Count > 0 Then
                                For A = 0 To Allegato.Count - 1
                                    Dim AL As AllegatiType = Allegato(A)
                                    Dim NomeFile As String = AL.NomeAttachment
                                    ' After ControlloCaratteri, the four Replace calls drop
                                    ' slashes, colons, backslashes and spaces; on their own they
                                    ' would turn Doc 1/2.pdf into Doc12.pdf.
                                    NomeFile = ControlloCaratteri(NomeFile)
                                    NomeFile = Replace(NomeFile, "/", "")
                                    NomeFile = Replace(NomeFile, ":", "")
                                    NomeFile = Replace(NomeFile, "\", "")
                                    NomeFile = Replace(NomeFile, " ", "")
                                    If TsPlus = False Then
                                        Dim PathAll As String = F.SelectedPath & "\" & NomeFile
                                        ' An existing file is replaced only after a Yes answer (No
                                        ' is the default). A No, or a failed delete, skips this
                                        ' attachment and moves on to the next.
                                        If IO.File.Exists(PathAll) = True Then
                                            If MsgBox("Il file " & PathAll & " esiste già, vuoi sovrascriverlo?", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
                                                Try
                                                    Kill(PathAll)
                                                Catch ex As Exception
                                                    GestioneErroreNet(0, ex.Message, Me.Text & " Esporta allegati")
                                                    Continue For
                                                End Try
                                            Else
                                                Continue For
                                            End If
                                        End If
                                        Try
                                            ' Attachment is a byte array and is written as is; a
                                            ' write failure is logged and the loop continues.
                                            IO.File.WriteAllBytes(PathAll, AL.Attachment)
                                        Catch ex As Exception
                                            GestioneErroreNet(0, ex.Message, Me.Text & " Esporta allegati")
                                        End Try
                                    Else
                                        ' Under TsPlus, files go to basModulo.CartellaDownload,
                                        ' existing ones are deleted without asking, and each
                                        ' written file is opened with ApriFile.
                                        Dim PathAll As String = basModulo.CartellaDownload & "\" & NomeFile
                                        If IO.File.Exists(PathAll) = True Then
                                            Try
                                                Kill(PathAll)
                                            Catch ex As Exception
                                                GestioneErroreNet(0, ex.Message, Me.Text & " Esporta allegati")
                                                Continue For
                                            End Try
                                        End If
                                        Try
                                            IO.File.WriteAllBytes(PathAll, AL.Attachment)
                                        Catch ex As Exception
                                            GestioneErroreNet(0, ex.Message, Me.Text & " Esporta allegati")
                                        End Try
                                        If IO.File.Exists(PathAll) = True Then
                                            ApriFile(PathAll)
                                        Else
                                            MsgBox("FIle allegato inesistente", MsgBoxStyle.Information, "Controllo:")
                                        End If
                                    End If
                                Next
                                ' The folder is saved and the finish message shown even when some
                                ' attachments were skipped or failed.
                                SaveSetting("FatturaPAUI", "Costanti", "UltimaPath", F.SelectedPath)
                                MsgBox("Esportazione terminata", MsgBoxStyle.Information, "Controllo:")
                            Else
                                MsgBox("Il documento non contiene allegati", MsgBoxStyle.Information, "Controllo:")
                            End If
                        Else
                            MsgBox("Il documento non contiene allegati", MsgBoxStyle.Information, "Controllo:")
                        End If
                    Else
                        MsgBox("Il file " & GRig.Cells("NOMEFILEXML").Value & " è stato rimosso", MsgBoxStyle.Information, "Controllo:")
                    End If
                ' Marks checked invoices that show Registrata = No as registered. NTESTATAABACO is
                ' set to -1 when it is null or 0; other values are left as they are.
                Case "Segna come già registrata"
                    Dim GRig() As GridEXRow = rptcLista.GetCheckedRows
                    Dim GR As GridEXRow
                    If MsgBox("Confermi la forzatura della registrazione per le fatture selezionate?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Information, "Controllo:") = MsgBoxResult.No Then
                        Exit Sub
                    End If
                    For G = 0 To GRig.Count - 1
                        GR = GRig(G)
                        If GR.RowType = RowType.Record Then
                            If GR.Cells("Registrata").Value = "No" Then
                                RsUP = New Recordset
                                RsUP.Open("SELECT * FROM T_DATIGENERALI WHERE NTESTATA=" & CLng(GR.Cells("NTESTATA").Value) & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, 1, 3)
                                If RsUP.EOF = False Then
                                    If IsDBNull(RsUP.Fields("NTESTATAABACO").Value) = True Then
                                        RsUP.Fields("NTESTATAABACO").Value = -1
                                        RsUP.Update()
                                    Else
                                        If RsUP.Fields("NTESTATAABACO").Value = 0 Then
                                            RsUP.Fields("NTESTATAABACO").Value = -1
                                            RsUP.Update()
                                        End If
                                    End If
                                End If
                                RsUP.Close()
                                RsUP = Nothing
                            End If
                        End If
                    Next
                    ElencaFatture()
                ' Undoes the mark for checked invoices that show Registrata = Si: NTESTATAABACO
                ' goes to 0 and ANNOABACO to an empty string, whatever registration they held. The
                ' confirmation text is the same as in the branch above.
                Case "Segna come da registrare"
                    Dim GRig() As GridEXRow = rptcLista.GetCheckedRows
                    Dim GR As GridEXRow
                    If MsgBox("Confermi la forzatura della registrazione per le fatture selezionate?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Information, "Controllo:") = MsgBoxResult.No Then
                        Exit Sub
                    End If
                    For G = 0 To GRig.Count - 1
                        GR = GRig(G)
                        If GR.RowType = RowType.Record Then
                            If GR.Cells("Registrata").Value = "Si" Then
                                RsUP = New Recordset
                                RsUP.Open("SELECT * FROM T_DATIGENERALI WHERE NTESTATA=" & CLng(GR.Cells("NTESTATA").Value) & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, 1, 3)
                                If RsUP.EOF = False Then
                                    RsUP.Fields("NTESTATAABACO").Value = 0
                                    RsUP.Fields("ANNOABACO").Value = ""
                                    RsUP.Update()
                                End If
                                RsUP.Close()
                                RsUP = Nothing
                            End If
                        End If
                    Next
                    ElencaFatture()
                ' Not available under TsPlus; the message points to the zip export instead.
                Case "Esporta singoli file xml"
                    If TsPlus = True Then
                        MsgBox("Non disponibile nella versione cloud, utilizzare la funzione Esporta file per commercialisti", MsgBoxStyle.OkOnly)
                        Exit Sub
                    End If
                    EportaFileXmlAcquisti()
                ' Copies the files of the checked invoices into a new staging folder and zips it
                ' with CreaFileZIP. Outside TsPlus the zip is copied to the path chosen in the
                ' save dialog; under TsPlus no dialog is shown and the zip is opened with
                ' ApriFile.
                Case "Esporta file"
                    Dim PathDoc As String = CartellaDtb & "\FilexmlACQ"
                    Dim SaveFileDialog1 As New SaveFileDialog
                    Dim GR As GridEXRow
                    Dim GRig() As GridEXRow = rptcLista.GetCheckedRows
                    Dim PathUt As String = ""
                    Dim PathNomeFile As String = ""
                    ' The staging folder is a per-user subfolder of the local application data
                    ' folder.
                    Dim PathConsegna As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\" & "ZallaFen\" & UtenteUI
                    ' The folder name joins Millisecond, Second, Minute, Year, Month and Day
                    ' without padding, then adds exp; for example, 7 ms and 45 s make the name
                    ' start with 745.
                    Dim NomeFileConf As String = PathConsegna & "\" & Now.Millisecond & Now.Second & Now.Minute & Now.Year & Now.Month & Now.Day & "exp"
                    If GRig.Length = 0 Then
                        MsgBox("Nessun documento selezionato", MsgBoxStyle.Information, "Controllo:")
                        Exit Sub
                    End If
                    If TsPlus = False Then
                        SaveFileDialog1.FileName = "Fatturexmlexport.zip"
                        Try
                            SaveFileDialog1.InitialDirectory = UltimoPath
                        Catch ex As Exception

                        End Try
                        SaveFileDialog1.Filter = "File zip | *.zip"
                        ' Cancelling the save dialog ends the command before anything is staged.
                        If SaveFileDialog1.ShowDialog = DialogResult.OK Then
                        Else
                            Exit Sub
                        End If
                    End If
                    ' Errors while staging or zipping are logged and end the command before
                    ' the "export finished" message below.
                    Try
                        If Directory.Exists(NomeFileConf) = False Then
                            Directory.CreateDirectory(NomeFileConf)
                        End If
                        For G = 0 To GRig.Count - 1
                            GR = GRig(G)
                            If GR.RowType = RowType.Record Then
                                If IO.File.Exists(GR.Cells("NOMEFILEXML").Value) = True Then
                                    ' A signed copy next to the XML, named with .p7m appended, is
                                    ' preferred: for X.xml the code first looks for X.xml.p7m and
                                    ' falls back to X.xml. A staged copy with the same name is
                                    ' deleted first.
                                    PathUt = GR.Cells("NOMEFILEXML").Value & ".p7m"
                                    If IO.File.Exists(PathUt) = False Then
                                        PathUt = GR.Cells("NOMEFILEXML").Value
                                    End If
                                    PathNomeFile = NomeFileConf & "\" & Path.GetFileName(PathUt)
                                    If IO.File.Exists(PathNomeFile) Then
                                        IO.File.Delete(PathNomeFile)
                                    End If
                                    IO.File.Copy(PathUt, PathNomeFile)
                                    ' With ScaricaMetaDati set, the metadata file named in
                                    ' FILECREATIACQ.NOMEFILEMT is also copied from
                                    ' CartellaDtb\FilexmlACQ. A name clash asks before
                                    ' overwriting; a No, or a failed delete, closes the recordset
                                    ' and skips to the next invoice.
                                    If ScaricaMetaDati = True Then
                                        RsUP = New Recordset
                                        RsUP.Open("SELECT * FROM FILECREATIACQ WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND NTESTATA=" & CLng(GR.Cells("NTESTATA").Value) & "", Base, 1, 1)
                                        If RsUP.EOF = False Then
                                            If IsDBNull(RsUP.Fields("NOMEFILEMT").Value) = False Then
                                                If Len(RsUP.Fields("NOMEFILEMT").Value) > 0 Then
                                                    PathUt = PathDoc & "\" & RsUP.Fields("NOMEFILEMT").Value

                                                    PathNomeFile = NomeFileConf & "\" & RsUP.Fields("NOMEFILEMT").Value
                                                    If IO.File.Exists(PathNomeFile) Then
                                                        If MsgBox("Il file " & PathNomeFile & " esiste già, vuoi sovrascriverlo?", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
                                                            Try
                                                                Kill(PathNomeFile)
                                                            Catch ex As Exception
                                                                GestioneErroreNet(0, ex.Message, Me.Text & " Esporta file")
                                                                RsUP.Close()
                                                                Continue For
                                                            End Try
                                                        Else
                                                            RsUP.Close()
                                                            Continue For
                                                        End If
                                                    End If
                                                    Try
                                                        ' A copy failure is logged and the loop continues.
                                                        IO.File.Copy(PathUt, PathNomeFile)
                                                    Catch ex As Exception
                                                        GestioneErroreNet(0, ex.Message, Me.Text & " Esporta file")
                                                    End Try

                                                End If
                                            End If
                                        End If
                                        RsUP.Close()
                                        RsUP = Nothing
                                    End If
                                End If
                            End If
                        Next
                        Dim classeFIleFatture As New quaviRel.clsFIleFattureXml
                        classeFIleFatture.ApriFileXML(StrConnessione, CodAnaAzienda, CartellaDtb, PathAllegati, UtenteUI)
                        ' CreaFileZIP returns the path of the zip it built from the staging
                        ' folder. When that path does not exist, the message names it and nothing
                        ' is delivered.
                        PathNomeFile = classeFIleFatture.CreaFileZIP(NomeFileConf)
                        If IO.File.Exists(PathNomeFile) Then
                            If TsPlus = False Then
                                ' The copy overwrites any file already at the chosen path.
                                IO.File.Copy(PathNomeFile, SaveFileDialog1.FileName, True)
                            Else
                                ApriFile(PathNomeFile)
                            End If
                        Else
                            MsgBox("File " & PathNomeFile & " non trovato", MsgBoxStyle.Information, "Controllo:")
                        End If
                        classeFIleFatture = Nothing
                    Catch ex As Exception
                        GestioneErroreNet(0, ex.Message, Me.Text & " Esporta file")
                        Exit Sub
                    End Try
                    ' The save folder is remembered only outside TsPlus, and errors from this step
                    ' are ignored.
                    Try
                        If TsPlus = False Then
                            SaveSetting("FatturaPAUI", "Costanti", "UltimaPath", Path.GetDirectoryName(SaveFileDialog1.FileName))
                        End If
                    Catch ex As Exception

                    End Try
                    MsgBox("Esportazione terminata", MsgBoxStyle.Information, "Controllo:")
                ' Collects the checked rows into a ListView, one item per row with the text
                ' §NTESTATA§ and the XML file name as its sub-item. It passes this list, with the
                ' smallest NTESTATA among the rows, to EsportaInFormatoCSVDocumenti.
                Case "Esporta documenti in formato csv"
                    Me.Enabled = False
                    Dim GRig() As GridEXRow = rptcLista.GetCheckedRows
                    Dim GR As GridEXRow
                    Dim LV As New ListView
                    Dim NTestata As Long = 0
                    Dim R As ListViewItem
                    Dim InserisciData As Boolean = False
                    For A = 0 To GRig.Length - 1
                        GR = GRig(A)
                        R = LV.Items.Add("§" & GR.Cells("NTESTATA").Value & "§")
                        ' Tracks the smallest value: checked rows with NTESTATA 15, 9 and 22 leave
                        ' NTestata at 9. With no checked rows it stays 0, so no question is asked
                        ' and nothing is exported.
                        If NTestata = 0 Then
                            NTestata = GR.Cells("NTESTATA").Value
                        Else
                            If CLng(GR.Cells("NTESTATA").Value) < NTestata Then
                                NTestata = GR.Cells("NTESTATA").Value
                            End If
                        End If
                        R.SubItems.Add(GR.Cells("NOMEFILEXML").Value)
                    Next
                    If NTestata > 0 Then
                        ' The answer decides whether the reception date is included; No is the
                        ' default button.
                        If MsgBox("Vuoi esportare anche la data di ricezione?", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
                            InserisciData = True
                        End If
                        EsportaInFormatoCSVDocumenti(NTestata, LV, InserisciData)
                    End If
                    Me.Enabled = True
                ' Builds a TD16 from the current row. It passes NTESTATA, the reception date, the
                ' SDI id, the number, the date and the first four characters of TIPO, so Acquisto
                ' gives Acqu.
                Case "EmettiTD16"
                    Dim GR As Janus.Windows.GridEX.GridEXRow = rptcLista.GetRow
                    If GR Is Nothing Then
                        Exit Sub
                    End If
                    Dim Form As Object = Nothing
                    ' The parent form is passed only when PROGRAMMADIORIGINE is empty; otherwise
                    ' Form stays Nothing.
                    If Len(PROGRAMMADIORIGINE) = 0 Then
                        Form = Me.ParentForm
                    End If
                    CreaTD16DaformAcq(GR.Cells("NTESTATA").Value, GR.Cells("DATARICEZIONE").Value, GR.Cells("IDSDI").Value, GR.Cells("NUMERO").Value, GR.Cells("Data").Value, Mid(GR.Cells("TIPO").Value, 1, 4), Form)
            End Select
        Catch ex As Exception
            ' Exceptions not caught inside a branch are reported under the label
            ' UiCommandManager1_CommandClick, and execution then continues below.
            GestioneErroreNet(0, ex.Message, "UiCommandManager1_CommandClick")
        End Try
        ' Runs after every branch that finishes normally and after a caught exception, which
        ' restores a control left disabled by a failing loop. Exit Sub paths inside the Try never
        ' reach it.
        Me.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub
End Class
