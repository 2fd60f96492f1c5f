' Main company-selection window. It lists the non-deleted companies from the shared ADODB
' connection Base in a DevExpress grid and opens the other windows for the selected row. Each
' action copies the ID from column 2 of that row into the shared CodAnaAzienda, then calls
' CompilaVariabiliAz before opening its window, so that window sees the chosen company's data.
' Loading runs the startup checks and fills the list, and the first activation checks how old the
' last backup is. Closing releases Base and either passes shutdown to the owning start form or
' ends the process.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports ADODB
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.LookAndFeel

Public Class frmInputAzienda
    ''' <summary>
    ''' True until the first activation has run the backup-age check, so the check happens once per
    ''' form instance.
    ''' </summary>
    Private Controllabackup As Boolean = True
    ''' <summary>
    ''' Set once the company-variable reload on a later activation has run, or has been skipped for
    ''' lack of a selected row, so it is not repeated.
    ''' </summary>
    Private ControlloUltimoAccessoSDI As Boolean = False
    ''' <summary>
    ''' The first activation only checks the backup date. The next activation loads the selected
    ''' company's variables once. Activations after that do nothing.
    ''' </summary>
    Private Sub frmInputAzienda_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If Controllabackup = True Then
            Dim Risp As String
            ' If nothing is stored yet, the current time is saved as the last backup, so a fresh
            ' install shows no reminder.
            Risp = GetSetting("FatturaPAUI", "Costanti", "UltimoBKP", "")
            If Len(Risp) = 0 Then
                Risp = Now.ToString
                SaveSetting("FatturaPAUI", "Costanti", "UltimoBKP", Risp)
            End If
            ' Dots become colons so CDate can read a time stored with dot separators: "14.30.00"
            ' becomes "14:30:00".
            Risp = Replace(Risp, ".", ":")
            ' More than 15 whole days are needed: a backup 16 days old shows the reminder, one 15
            ' days old does not.
            If DateDiff(DateInterval.Day, CDate(Risp), Now) > 15 Then
                Dim frm As New frmAvvisoBackup
                frm.Show(Me)
            End If
            Controllabackup = False
        Else
            If Me.ControlloUltimoAccessoSDI = False Then
                Dim selection() As Integer = GridListaView.GetSelectedRows
                Dim dr As DataRowView
                If selection.Length = 0 Then
                    Me.ControlloUltimoAccessoSDI = True
                    Exit Sub
                End If
                dr = GridListaView.GetRow(selection(0))
                ' Column 2 holds the company ID (CODICEAZ) put in the grid by CaricaListaAziende.
                CodAnaAzienda = dr(2)
                CompilaVariabiliAz()
                Me.ControlloUltimoAccessoSDI = True
            End If
        End If
    End Sub

    Private Sub frmInputAzienda_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Call Chiudi()
    End Sub

    ''' <summary>
    ''' Each step has its own Try, so a failure closing Base does not stop the shutdown hand-off.
    ''' </summary>
    Private Sub Chiudi()
        Try
            Try
                Base.Close()
                Base = Nothing
            Catch ex As Exception

            End Try
            Try
                ' If the owner is missing, CType yields Nothing and the first End runs. If the
                ' owner is another form type, the cast throws and the Catch ends the process.
                Dim Form As frmStart = CType(Me.Owner, frmStart)
                If Form Is Nothing Then
                    End
                End If
                ' Tells the start form through the registry that closing was requested. Its timer
                ' then carries out the shutdown.
                SaveSetting("FatturaPAUI", "Costanti", "Chiudi", "SI")
                Form.TimerChiudi.Enabled = True
            Catch ex As Exception
                End
            End Try
            Me.Dispose()
        Catch ex As Exception
            End
        End Try
    End Sub

    ''' <summary>
    ''' Runs in this order: update check, path check, list load, signature-program check, stylesheet
    ''' update, then one stored XML file name is passed to StampaXmlPrimoAvvio.
    ''' </summary>
    Private Sub frmInputAzienda_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ControlloAggiornamentoSito(True)
        Verificapath()
        Call CaricaListaAziende()
        VerificaProgrammaFirma()
        AggiornaFoglioDiStile()
        Try
            ' Stays empty when FILECREATI has no rows, and any error here is ignored so the form
            ' still opens.
            Dim NomeFileXML As String = ""
            Dim Rs As New Recordset
            Rs.Open("SELECT TOP 1 NOMEFILEXML FROM FILECREATI", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If Not Rs.EOF Then
                NomeFileXML = Rs.Fields("NOMEFILEXML").Value
            End If
            Rs.Close()
            Rs = Nothing
            StampaXmlPrimoAvvio(NomeFileXML)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub CaricaListaAziende()
        ' Each error is reported and execution resumes at the next statement, so the form and
        ' cursor are still restored at the end.
        On Error GoTo errori
        Dim Rs As New ADODB.Recordset
        Dim Rs2 As New ADODB.Recordset
        Dim dt As New DataTable
        Dim ds As New DataSet
        Cursor.Current = Cursors.WaitCursor
        ' The form and the company buttons stay disabled while loading. They are re-enabled only
        ' if the grid ends up with at least one row.
        Me.Enabled = False
        cmdNuovaF.Enabled = False
        cmdGestioneFattureElettroniche.Enabled = False
        cmdModifica.Enabled = False
        cmdEliminaAzienda.Enabled = False
        dt.TableName = "AZIENDE"
        dt.Columns.Add("Partita IVA", GetType(System.String))
        dt.Columns.Add("Azienda", GetType(System.String))
        ' Grid columns are read by index elsewhere: 0 VAT number, 1 display name, 2 company ID.
        dt.Columns.Add("ID", GetType(System.Int64))
        Rs.Open("SELECT CODICEAZ, RAGIONESOCIALE, NOME, COGNOME, PARTITAIVA FROM Aziende WHERE ELIMINATA=0 Order by RAGIONESOCIALE", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
        If Not Rs.EOF Then
            cmdGestioneFattureElettroniche.Enabled = True
            cmdEliminaAzienda.Enabled = True
        Else
            cmdGestioneFattureElettroniche.Enabled = False
            cmdEliminaAzienda.Enabled = False
            ' With no companies, the NuovaForm setting is set to "SI".
            SaveSetting("FatturaPAUI", "Costanti", "NuovaForm", "SI")
        End If
        Dim R As Data.DataRow
        ' The State test stops the loop when the Open failed and On Error resumed past it.
        Do While Rs.State = ObjectStateEnum.adStateOpen AndAlso Rs.EOF = False
            R = dt.Rows.Add()
            R.BeginEdit()
            If Not IsDBNull(Rs.Fields("PARTITAIVA").Value) Then
                R.Item(0) = Rs.Fields("PARTITAIVA").Value
            End If
            If Not IsDBNull(Rs.Fields("RAGIONESOCIALE").Value) Then
                R.Item(1) = Rs.Fields("RAGIONESOCIALE").Value
            End If
            If Not IsDBNull(Rs.Fields("COGNOME").Value) Then
                ' The display name is the company name followed by surname and first name, each
                ' after a space, when those fields are not null.
                R.Item(1) = R.Item(1) & " " & Rs.Fields("COGNOME").Value
            End If
            If Not IsDBNull(Rs.Fields("NOME").Value) Then
                R.Item(1) = R.Item(1) & " " & Rs.Fields("NOME").Value
            End If
            If Not IsDBNull(Rs.Fields("CODICEAZ").Value) Then
                R.Item(2) = Rs.Fields("CODICEAZ").Value
            End If
            R.EndEdit()
            Rs.MoveNext()
        Loop
        Rs.Close()
        ds.Tables.Add(dt)
        Me.GridListaControl.DataMember = "AZIENDE"
        Me.GridListaControl.DataSource = ds
        If Me.GridListaView.RowCount > 0 Then
            Me.GridListaView.SelectRow(0)
            cmdNuovaF.Enabled = True
            cmdGestioneFattureElettroniche.Enabled = True
            cmdModifica.Enabled = True
            cmdEliminaAzienda.Enabled = True
        End If
        Cursor.Current = Cursors.Default
        Me.Enabled = True
        Exit Sub

errori:
        Call GestioneErroreNet(0, Err.Number, Me.Text, False)
        Resume Next
    End Sub

#Region "Button"
    ''' <summary>
    ''' Creates a company after the licence check, then reloads the list once the modal form closes.
    ''' </summary>
    Private Sub cmdCreaNuova_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCreaNuova.Click
        Dim frm As New frmAziendaCedente
        Dim Rs As New ADODB.Recordset
        Dim LicenzaValida As Boolean
        Dim L As New Licenza.LicenzaFattEl
        L.ControlloLicenza("")
        LicenzaValida = L.RestuiscimLicenzaMultiAz()
        L = Nothing

        Rs.Open("SELECT CodiceAZ FROM Aziende WHERE ELIMINATA=0", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
        ' A second company needs the multi-company licence: if one already exists and the licence
        ' check fails, the licence window is shown and nothing is created.
        If Not Rs.EOF Then
            If LicenzaValida = False Then
                Rs.Close()
                Rs = Nothing
                Dim frmLic As New frmLicenzaDesktop
                frmLic.TipoMessaggio(False, True)
                frmLic.ShowDialog(Me)
                Exit Sub
            End If
        End If
        Rs.Close()
        Rs = Nothing
        ' Cleared so the detail form starts as a new company rather than the last selected one.
        CodAnaAzienda = ""
        PartitaIVAAz = ""
        frm.ShowDialog(Me)
        Call CaricaListaAziende()
    End Sub
    Private Sub cmdAssistente_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAssistente.Click
        ApriSito("https://www.zallafen.it/?openChat=true")
    End Sub
    ''' <summary>
    ''' Loads the selected company, sets the send mode, opens the issued-invoices window owned by
    ''' this form and hides this one.
    ''' </summary>
    Private Sub cmdGestioneFattureElettroniche_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGestioneFattureElettroniche.Click
        Try
            Dim TipoAutofattura As String = GetSetting("FatturaPAUI", "Costanti", "NuovaForm", "SI")
            Dim frmElencoEmesse As frmEmesseDEV
            Dim dr As DataRowView
            Dim selection() As Integer = GridListaView.GetSelectedRows
            If selection.Length = 0 Then Exit Sub
            dr = GridListaView.GetRow(selection(0))
            CodAnaAzienda = dr(2)
            CompilaVariabiliAz()
            ImpostaTipoInvio()
            frmElencoEmesse = New frmEmesseDEV
            frmElencoEmesse.Show(Me)
            frmElencoEmesse.FrmInvioMassivo.AttivaGestione(0)
            Me.Visible = False
        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "cmdGestioneFattureElettroniche_Click", False)
        End Try
    End Sub
    ''' <summary>
    ''' Soft delete: the row gets ELIMINATA=-1, so the list query, which keeps only ELIMINATA=0, no
    ''' longer shows it.
    ''' </summary>
    Private Sub cmdEliminaAzienda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEliminaAzienda.Click
        Dim cod As String = "", RagSoc As String = ""
        Dim dr As DataRowView
        Dim selection() As Integer = GridListaView.GetSelectedRows
        If selection.Length = 0 Then Exit Sub
        dr = GridListaView.GetRow(selection(0))
        cod = dr(2)
        RagSoc = dr(1)
        If MsgBox("Confermi l'eliminazione dell'azienda " & RagSoc & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Eliminazione archivio azienda") = MsgBoxResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            ' Single quotes in the code are doubled so the SQL literal stays intact.
            Base.Execute("UPDATE Aziende SET ELIMINATA=-1 WHERE CODICEAZ='" & Replace(cod, "'", "''") & "'")
            Base.Close()
            ' The connection is closed and reopened before the list is read again through it.
            Base.Open()
            Call CaricaListaAziende()
            Me.Cursor = Cursors.Default
        End If
    End Sub
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ApriSito(" https://www.zallafen.it/prodotti/fatturapa/manuale.aspx")
    End Sub
    Private Sub cmdFaq_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFaq.Click
        ApriSito(" https://www.zallafen.it/prodotti/fatturapa/faq.aspx")
    End Sub
    Private Sub cmdNoteOnLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNoteOnLine.Click
        ApriSito("https://www.zallafen.it/prodotti/fatturapa/novitaversione.aspx")
    End Sub

    ''' <summary>
    ''' Opens the company detail window without blocking. The code box is filled after Show, so the
    ''' detail form's Load has already run by then.
    ''' </summary>
    Private Sub cmdModifica_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdModifica.Click
        Try
            Dim frm As New frmAziendaCedente
            Dim dr As DataRowView
            Dim selection() As Integer = GridListaView.GetSelectedRows
            If selection.Length = 0 Then Exit Sub
            dr = GridListaView.GetRow(selection(0))
            CodAnaAzienda = dr(2)
            CompilaVariabiliAz()
            frm.Show(Me)
            frm.txtCodiceAz.Text = dr(2)
        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "cmdModifica_Click", False)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a new invoice for the selected company. Its variables are filled before Show so the
    ''' invoice form loads with them.
    ''' </summary>
    Private Sub cmdNuovaF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNuovaF.Click
        Try
            Dim frmFattura As frmFatturadev
            Dim dr As DataRowView
            Dim selection() As Integer = GridListaView.GetSelectedRows
            If selection.Length = 0 Then Exit Sub
            dr = GridListaView.GetRow(selection(0))
            frmFattura = New frmFatturadev
            CodAnaAzienda = dr(2)
            CompilaVariabiliAz()
            frmFattura.Show(Me)
        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "cmdGestioneFattureElettroniche_Click", False)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the specification PDF shipped in the startup folder; other errors are ignored.
    ''' </summary>
    Private Sub cmbSpecifiche_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSpecifiche.Click
        Try
            If System.IO.File.Exists(Application.StartupPath & "\ST_v1_2.pdf") Then
                ApriFile(Application.StartupPath & "\ST_v1_2.pdf")
            Else
                MsgBox("File non trovato", MsgBoxStyle.Information, "Controllo:")
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs the import window modally for the selected company.
    ''' </summary>
    Private Sub cmbImporta_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbImporta.Click
        Try
            Dim dr As DataRowView
            Dim selection() As Integer = GridListaView.GetSelectedRows
            If selection.Length = 0 Then Exit Sub
            dr = GridListaView.GetRow(selection(0))
            CodAnaAzienda = dr(2)
            CompilaVariabiliAz()
            Dim Invio As New frmImportIniziale
            Invio.ShowDialog(Me)
        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "cmbImporta_Click", False)
        End Try
    End Sub
    Private Sub lblSalvataggio_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblSalvataggio.LinkClicked
        Call Salvataggio()
    End Sub
    ''' <summary>
    ''' Public so it can be started from outside this form. Nothing happens if the user declines or
    ''' the backup program is not in the startup folder.
    ''' </summary>
    Public Sub Salvataggio()
        Try
            If MsgBox("Attenzione, il programma verrà chiuso, vuoi continuare?", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Controllo:") = MsgBoxResult.Yes Then
                If System.IO.File.Exists(Application.StartupPath & "\GallaLor.exe") Then
                    Try
                        Base.Close()
                    Catch ex As Exception

                    End Try
                    Try
                        Base = Nothing
                    Catch ex As Exception

                    End Try
                    ' Shell does not wait, so this process ends with End while the backup program
                    ' is still running. The connection is closed and released first.
                    ' The path is joined with the system's separator: under Mono a backslash in it keeps
                    ' GallaLor from reading its .config.
                    Shell(IO.Path.Combine(Application.StartupPath, "GallaLor.exe") & " PAUI BACKUP")
                    Try
                        Me.Dispose()
                        End
                    Catch ex As Exception

                    End Try
                End If
            End If
        Catch Ex As Exception
            Call GestioneErroreNet(0, Ex.Message, Me.Text & " - lblBackup_LinkClicked", False)
        End Try
    End Sub

    Private Sub lblRipristino_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblRipristino.LinkClicked
        Try
            If MsgBox("Attenzione, il programma verrà chiuso, vuoi continuare?", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Controllo:") = MsgBoxResult.Yes Then
                If System.IO.File.Exists(Application.StartupPath & "\GallaLor.exe") Then
                    Try
                        Base.Close()
                    Catch ex As Exception

                    End Try
                    Try
                        Base = Nothing
                    Catch ex As Exception

                    End Try
                    ' Same hand-over as Salvataggio, but the program is started with the restore
                    ' argument.
                    Shell(IO.Path.Combine(Application.StartupPath, "GallaLor.exe") & " PAUI RIPRISTINO")
                    Try
                        Me.Dispose()
                        End
                    Catch ex As Exception

                    End Try
                End If
            End If
        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, Me.Text & " - cmbRipristino_Click", False)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the receipts window for the selected company, with its accounting list enabled before
    ''' Show, and hides this form.
    ''' </summary>
    Private Sub cmdRegistra_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRegistra.Click
        Dim frmFattura As frmRicevuteDev
        Dim dr As DataRowView
        Dim selection() As Integer = GridListaView.GetSelectedRows
        If selection.Length = 0 Then Exit Sub
        dr = GridListaView.GetRow(selection(0))
        CodAnaAzienda = dr(2)
        CompilaVariabiliAz()
        frmFattura = New frmRicevuteDev
        frmFattura.FrmElencoFattureContabilita.AttivaGestione()
        frmFattura.Show(Me)
        Me.Visible = False
    End Sub

    Private Sub GridListaControl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridListaControl.DoubleClick
        ' Reuses the edit handler, which ignores sender and e, so Nothing is passed for both.
        cmdModifica_Click(Nothing, Nothing)
    End Sub
#End Region
End Class
