' Backs a DevExpress user control that lists electronic invoices for the accounting workflow. It
' posts selected unposted invoices through clsRaccordoGestionali, but only after checking that
' every line has an account. It also copies invoice XML files (and optional metadata files) to a
' chosen folder, styles the grid, and pastes an account from the clipboard into every header and
' line of the selected invoices. A timer asks the user whether to download newly counted
' documents, and a zoom control drives the preview browser. The methods share the DataSet DS
' (table 0 holds invoice headers, table 1 holds lines and is filtered by NTESTATA), the grid
' selection, the fields StoSelezionando, RigoFocus and DettaglioFocus, and registry values under
' FatturaPAUI/Costanti.
Imports System.IO
Imports System.Math
Imports ADODB
Imports quaviRel
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress
Imports DevExpress.Spreadsheet
Imports DevExpress.CodeParser
Imports System.Drawing.Printing


Partial Public Class frmElencoFattureContabilitaDEV
    Inherits DevExpress.XtraEditors.XtraUserControl

    ''' <summary>
    ''' Metodo che permette la registrazioni dei documenti in Jalvevio Enterprise
    ''' </summary>
    Private Sub RegistraInJalvevioEnterprise()

        ' Any exception anywhere in the procedure is caught once at the end and reported through
        ' GestioneErroreNet with an empty context string.
        Try

            ' Holds the NTESTATA of each selected row not yet registered. A VB Collection is
            ' 1-based, so the single-invoice branch later reads its only element as
            ' NumeriTestate(1).
            Dim NumeriTestate As New Collection
            Dim TuttoOk As Boolean = False
            Dim Registrata As Boolean = False
            Dim ElementiNonValorizzati As Boolean
            ' Becomes True if at least one unregistered selected row has COLORE "ARANCIONE". It is
            ' passed unchanged to the posting call.
            Dim ControlloAutoparcella As Boolean
            Dim RecFattura As ADODB.Recordset
            Dim DettaglioFocus As DataRowView

            Dim DettagliElenco() As DataRow
            Dim Selezionati() As Integer
            Dim i As Integer


            Selezionati = GridListaView.GetSelectedRows

            RecFattura = New ADODB.Recordset
            ElementiNonValorizzati = False
            ControlloAutoparcella = False

            If Selezionati.Length = 0 Then
                MsgBox("Nessun documento selezionato", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Controllo:")
                Exit Sub
            End If

            ' Rows already marked Registrata are skipped entirely: they are neither posted nor
            ' checked for missing accounts.
            For i = 0 To Selezionati.Count - 1

                DettaglioFocus = GridListaView.GetRow(Selezionati(i))
                If DettaglioFocus.Item("Registrata") = False Then

                    If DettaglioFocus.Item("COLORE") = "ARANCIONE" Then
                        ControlloAutoparcella = True
                    End If

                    NumeriTestate.Add(DettaglioFocus.Item("NTESTATA"))

                    ' Looks in the lines table for rows of this invoice whose CONTO is empty or
                    ' null. One such row is enough to block posting.
                    DettagliElenco = DS.Tables(1).Select("NTESTATA=" & DettaglioFocus.Item("NTESTATA") & "AND (LEN(CONTO)=0 OR CONTO IS NULL)")

                    If DettagliElenco.Length > 0 Then
                        ElementiNonValorizzati = True
                    End If

                End If

            Next

            ' The check covers the whole batch, so a single invoice with an unfilled account stops
            ' every selected invoice from being posted.
            If ElementiNonValorizzati = True Then
                MsgBox("Attenzione, alcuni conti non sono stati valorizzati. Non è possibile procedere alla registrazione.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Controllo:")
                Exit Sub
            End If

            ' When every selected row was already registered the collection is empty, and the
            ' method ends without any message.
            If NumeriTestate.Count > 0 Then
                Dim RaccordoGestionali As clsRaccordoGestionali.RaccordoGestionali
                RaccordoGestionali = New clsRaccordoGestionali.RaccordoGestionali
                ' InizializzaDll receives the connection strings and company code and must run
                ' before RegistraInZallaFenEnterprise on the same instance.
                RaccordoGestionali.InizializzaDll(StrConnessione, StrConnessioneTMP, CodAnaAzienda)
                TuttoOk = RaccordoGestionali.RegistraInZallaFenEnterprise(NumeriTestate, DBAziendaJalvevio, True, ControlloAutoparcella, Me)

                RaccordoGestionali = Nothing
                ' The database is reopened after the posting attempt whether it succeeded or not.
                RiapriDTB()
                If TuttoOk = True Then
                    ' After a successful single-invoice posting, only the grid row of the posted
                    ' invoice is deleted and the list is not reloaded. With several invoices the whole
                    ' list is rebuilt.
                    If NumeriTestate.Count = 1 Then
                        ' Registrata is set to True inside the For on its first pass, so the Do
                        ' While body runs once. It removes only the selected grid row whose
                        ' NTESTATA equals the single posted number.
                        Do While Registrata = False
                            Registrata = False
                            For i = 0 To Selezionati.Count - 1
                                DettaglioFocus = GridListaView.GetRow(Selezionati(i))
                                Registrata = True
                                If DettaglioFocus.Item("NTESTATA") = NumeriTestate(1) Then
                                    DettaglioFocus.Delete()
                                    Exit For
                                End If
                            Next
                        Loop

                    Else
                        ' With two or more posted invoices the grid is rebuilt by ElencaFatture
                        ' instead of deleting rows one by one.
                        Call ElencaFatture()
                    End If
                End If
            End If

        Catch Err As Exception
            GestioneErroreNet(0, Err.Message, "")
        End Try

    End Sub


    ''' <summary>
    ''' The timer disables itself on entry and is re-enabled only at the bottom. When
    ''' FattureDaScaricare &gt; 0 it exits after the prompt, whatever the answer. When the count is
    ''' negative and FaseConteggioFattureDaScaricare is False it also exits. In both cases the timer
    ''' stays off. A count of 0, a negative count while counting is in progress, or a swallowed
    ''' exception lets it restart.
    ''' </summary>
    Private Sub TimerListaDaSdiConteggio_Tick(sender As Object, e As EventArgs) Handles TimerListaDaSdiConteggio.Tick
        Try

            TimerListaDaSdiConteggio.Enabled = False
            If FattureDaScaricare > 0 Then
                If MsgBox("Sono presenti " & FattureDaScaricare & " nuovi documenti ricevuti, vuoi scaricarli adesso?", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Controllo:") = MsgBoxResult.Yes Then
                    ' Only when no originating program is set does the control try to bring the
                    ' TabPane two parents up to page index 2 before reading. Any failure to reach
                    ' or switch that pane is ignored.
                    If PROGRAMMADIORIGINE = "" Then
                        Try
                            Dim TP As DevExpress.XtraBars.Navigation.TabPane = Me.Controls.Owner.Parent.Parent

                            If TP.SelectedPageIndex <> 2 Then
                                TP.SelectedPageIndex = 2
                            End If
                        Catch Err As Exception
                        End Try
                    End If
                    Call EseguiLetturaFattureSDI()
                End If
                Exit Sub
            ElseIf FattureDaScaricare < 0 Then
                If FaseConteggioFattureDaScaricare = False Then
                    Exit Sub
                End If
            End If
        Catch ex As Exception

        End Try
        TimerListaDaSdiConteggio.Enabled = True
    End Sub

    ''' <summary>
    ''' Inserts dots only into 9-character accounts, split 2-3-4: for example "011230005" becomes
    ''' "01.123.0005". Any other length is returned unchanged, and on error the input value is still
    ''' returned.
    ''' </summary>
    Private Function FormattaContoEnterprise(ByVal Conto As String) As String
        FormattaContoEnterprise = Conto
        Dim Conto02 As String
        Dim Conto03 As String
        Dim Conto04 As String
        Conto02 = Conto
        Try
            If Len(Conto) = 9 Then
                Conto02 = Mid(Conto, 1, 2)
                Conto03 = Mid(Conto, 3, 3)
                Conto04 = Mid(Conto, 6, 4)
                Conto02 &= "." & Conto03 & "." & Conto04
            End If
            FormattaContoEnterprise = Conto02
        Catch Err As Exception
            GestioneErroreNet(0, Err.Message, "FormattaContoEnterprise")
        End Try
    End Function

    ''' <summary>
    ''' The ProfiloArancione registry flag works as a one-time switch. While it is empty, the saved
    ''' layout files in CartellaDtb are deleted so that old grid profiles are not reloaded, and the
    ''' flag is then set to "SI" so this does not repeat.
    ''' </summary>
    Private Sub frmElencoFattureContabilitaDEV_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If TsPlus = True Then
            BarButtonItem2.Caption = "Stampa"
        End If
        Dim Versione As String
        Versione = GetSetting("FatturaPAUI", "Costanti", "ProfiloArancione")
        If Len(Versione) = 0 Then
            If File.Exists(CartellaDtb & "\StampaFattureElettroniche") = True Then
                Kill(CartellaDtb & "\StampaFattureElettroniche")
            End If
            If File.Exists(CartellaDtb & "\StampaFattureElettronicheListadev") = True Then
                Kill(CartellaDtb & "\StampaFattureElettronicheListadev")
            End If
            SaveSetting("FatturaPAUI", "Costanti", "ProfiloArancione", "SI")
        End If
    End Sub

    ''' <summary>
    ''' Rows whose Letto is False are drawn in bold. Any exception while reading the row, for
    ''' example a handle that yields no DataRowView, leaves the default style.
    ''' </summary>
    Private Sub GridListaView_RowStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles GridListaView.RowStyle
        Try
            Dim RowTestata As DataRowView = GridListaView.GetRow(e.RowHandle)
            If RowTestata.Item("Letto") = False Then
                e.Appearance.Font = New Font("Tahoma", 8.25, FontStyle.Bold)
            End If
        Catch Err As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The TD16 button is shown only while the focused row has COLORE "ARANCIONE". It is hidden for
    ''' every other value.
    ''' </summary>
    Private Sub GridListaControl_MouseClick(sender As Object, e As MouseEventArgs) Handles GridListaControl.MouseClick

        Try
            Dim DRV As DataRowView
            DRV = GridListaView.GetFocusedRow
            If DRV Is Nothing Then Exit Sub

            If DRV.Item("COLORE") = "ARANCIONE" Then
                Me.BarButtonEmettiTD16.Visibility = BarItemVisibility.Always
            Else
                Me.BarButtonEmettiTD16.Visibility = BarItemVisibility.Never
            End If
        Catch Err As Exception

        End Try

    End Sub

    ''' <summary>
    '''  * verifica che la selezione dei documenti sia nello stessa tipologia, ovvero o tutti arancioni o tutti gli altri
    ''' </summary>
    Private Function ControloTipiDocOmogenei() As Boolean
        ' Starts as True, so the function also returns True for the GESTIONALE and PARCELLAZIONE
        ' origins, when no rows are selected, and when an error is logged.
        ControloTipiDocOmogenei = True
        Try
            Dim Arancioni As Boolean
            Dim NonArancioni As Boolean
            Dim R() As Integer
            Dim DRV As DataRowView

            Select Case PROGRAMMADIORIGINE
                Case "GESTIONALE", "PARCELLAZIONE"
                    Exit Function
                Case Else
            End Select

            Arancioni = False
            NonArancioni = False

            R = GridListaView.GetSelectedRows()

            For i As Integer = 0 To R.Length - 1
                DRV = GridListaView.GetRow(R(i))
                ' Null COLORE values count as neither kind. An empty string counts as non-orange,
                ' and any non-empty value, including "AZZURRO", counts on the orange side.
                If IsDBNull(DRV.Item("COLORE")) = False Then
                    If Len(DRV.Item("COLORE")) = 0 Then
                        NonArancioni = True
                    Else
                        Arancioni = True
                    End If
                End If
            Next

            ' False only when both kinds appear: for example one row "" and one row "ARANCIONE"
            ' make the selection mixed.
            If NonArancioni = True Then
                If Arancioni = True Then
                    ControloTipiDocOmogenei = False
                End If
            End If

        Catch err As Exception
            GestioneErrorenet(0, err.Message, "ControloTipiDocOmogenei")
        End Try
    End Function

    Private Sub EportaFileXmlAcquisti()
        Try
            Dim FileSorgente As String
            Dim NomeFileDestinazione As String
            Dim PathDestinazione As String
            Dim RecfileXlm As New Recordset
            Dim FBD As New FolderBrowserDialog
            Dim UltimaPath As String
            Dim RowTestata As DataRowView
            Dim Selezionati() As Integer
            Dim CartellaMetadati As String

            UltimaPath = GetSetting("FatturaPAUI", "Costanti", "UltimaPath")

            CartellaMetadati = CartellaDtb & "\" & "FilexmlACQ"

            Selezionati = GridListaView.GetSelectedRows

            If Selezionati.Length = 0 Then
                MsgBox("Nessun documento selezionato", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Controllo:")
                Exit Sub
            End If
            Try
                FBD.SelectedPath = UltimaPath
            Catch Err As Exception
            End Try

            ' Cancelling the folder dialog ends the export before any file is touched and without
            ' saving a path.
            If FBD.ShowDialog <> DialogResult.OK Then Exit Sub

            For i As Integer = 0 To Selezionati.Count - 1
                RowTestata = GridListaView.GetRow(Selezionati(i))
                ' Rows whose XML path does not exist are skipped without notice, together with
                ' their metadata.
                If File.Exists(RowTestata.Item("NOMEFILEXML")) = True Then

                    ' The signed copy is preferred when present. For NOMEFILEXML "C:\x\IT01.xml"
                    ' the method first tries "C:\x\IT01.xml.p7m" and falls back to the plain XML.
                    FileSorgente = RowTestata.Item("NOMEFILEXML") & ".p7m"
                    If File.Exists(FileSorgente) = False Then
                        FileSorgente = RowTestata.Item("NOMEFILEXML")
                    End If
                    NomeFileDestinazione = System.IO.Path.GetFileName(FileSorgente)
                    PathDestinazione = FBD.SelectedPath & "\" & NomeFileDestinazione

                    ' Declining the overwrite, or failing to delete the existing file, skips the
                    ' whole row, including its metadata file.
                    If File.Exists(PathDestinazione) = True Then
                        If MsgBox("Il file " & PathDestinazione & " esiste già, vuoi sovrascriverlo?", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) <> MsgBoxResult.Yes Then
                            Continue For
                        Else
                            Try
                                Kill(PathDestinazione)
                            Catch Err As Exception
                                GestioneErrorenet(0, Err.Message, Me.Text & " Esporta file")
                                Continue For
                            End Try
                        End If
                    End If

                    Try
                        File.Copy(FileSorgente, PathDestinazione)
                    Catch Err As Exception
                        GestioneErrorenet(0, Err.Message, Me.Text & " Esporta file")
                    End Try

                    ' The metadata file name is looked up in FILECREATIACQ by company code (with
                    ' quotes doubled) and header number. The file is read from the FilexmlACQ
                    ' folder under CartellaDtb.
                    If ScaricaMetaDati = True Then
                        RecfileXlm = New Recordset
                        RecfileXlm.Open("SELECT * FROM FILECREATIACQ WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND NTESTATA=" & CLng(RowTestata.Item("NTESTATA")) & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                        If RecfileXlm.EOF = False Then

                            If IsDBNull(RecfileXlm.Fields("NOMEFILEMT").Value) = False Then
                                If Len(RecfileXlm.Fields("NOMEFILEMT").Value) > 0 Then

                                    FileSorgente = CartellaMetadati & "\" & RecfileXlm.Fields("NOMEFILEMT").Value

                                    NomeFileDestinazione = System.IO.Path.GetFileName(FileSorgente)
                                    PathDestinazione = FBD.SelectedPath & "\" & NomeFileDestinazione

                                    If File.Exists(PathDestinazione) = True Then
                                        If MsgBox("Il file " & PathDestinazione & " esiste già, vuoi sovrascriverlo?", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) <> MsgBoxResult.Yes Then
                                            ' The recordset is closed here because Continue For
                                            ' jumps past the Close further down.
                                            RecfileXlm.Close()
                                            Continue For
                                        Else
                                            Try
                                                Kill(PathDestinazione)
                                            Catch Err As Exception
                                                GestioneErrorenet(0, Err.Message, Me.Text & " Esporta file")
                                                RecfileXlm.Close()
                                                Continue For
                                            End Try
                                        End If
                                    End If

                                    Try
                                        File.Copy(FileSorgente, PathDestinazione)
                                    Catch Err As Exception
                                        GestioneErrorenet(0, Err.Message, Me.Text & " Esporta file")
                                    End Try

                                End If
                            End If
                        End If
                        RecfileXlm.Close()
                        RecfileXlm = Nothing
                    End If

                End If
            Next

            ' The completion message and the saved folder are written even if some copies failed
            ' and were only logged.
            MsgBox("Esportazione terminata in " & FBD.SelectedPath, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Controllo:")
            SaveSetting("FatturaPAUI", "Costanti", "UltimaPath", FBD.SelectedPath)

        Catch Err As Exception
            GestioneErrorenet(0, Err.Message, "EportaFileXmlAcquisti")
        End Try

    End Sub

    ''' <summary>
    ''' Writes the grid layout and the dock panel layout to separate files in CartellaDtb.
    ''' </summary>
    Sub SalvaProfili()
        SalvaProfiloListeDEV(GridListaView, CartellaDtb & "\StampaFattureElettronicheListadev")

        SalvaProfiloPannelliDEV(DockManager1, CartellaDtb & "\StampaFattureElettronichedev")
    End Sub

    Private Sub GridListaView_PrintInitialize(sender As Object, e As DevExpress.XtraGrid.Views.Base.PrintInitializeEventArgs) Handles GridListaView.PrintInitialize
        ' Turning AutoWidth off keeps the on-screen column widths in the printout instead of
        ' squeezing columns to the page. The preview setup is then delegated.
        sender.OptionsPrint.AutoWidth = False
        ImpostaAnteprimaListe(e.PrintingSystem, True)
    End Sub

    Private Sub GridListaView_RowCellStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs) Handles GridListaView.RowCellStyle
        Try
            Dim RowTestata As DataRowView = GridListaView.GetRow(e.RowHandle)
            If RowTestata.Item("COLORE") Is Nothing Then Exit Sub

            ' Only the Tipo cell is tinted. ARANCIONE and AZZURRO both take the background of
            ' lblTD01N6, and exceptions leave the default look.
            If e.Column.FieldName = "Tipo" Then
                If Len(RowTestata.Item("COLORE")) > 0 Then
                    Select Case RowTestata.Item("COLORE")
                        Case "ARANCIONE"
                            e.Appearance.BackColor = lblTD01N6.ItemAppearance.Normal.BackColor
                        Case "AZZURRO"
                            e.Appearance.BackColor = lblTD01N6.ItemAppearance.Normal.BackColor
                    End Select
                End If
            End If
        Catch Err As Exception
        End Try

    End Sub

    Private Sub GridListaView_MouseDown(sender As Object, e As MouseEventArgs) Handles GridListaView.MouseDown
        Try
            ' StoSelezionando is cleared on every press and set only when the checkbox selector
            ' column is hit. Clicking CONTOTESTATA or DETRAIBILETESTATA expands that row's detail
            ' view.
            StoSelezionando = False
            Dim View As DevExpress.XtraGrid.Views.Grid.GridView = sender
            If e.Button = MouseButtons.Left Then
                If View.CalcHitInfo(e.Location).HitTest = DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitTest.Row Then
                    Select Case View.CalcHitInfo(e.Location).Column.FieldName
                        Case "CONTOTESTATA", "DETRAIBILETESTATA"
                            GridListaView.ExpandMasterRow(View.CalcHitInfo(e.Location).RowHandle)
                        Case "DX$CheckboxSelectorColumn"
                            StoSelezionando = True
                    End Select
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmElencoFattureContabilitaDEV_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed

    End Sub

    Private Sub RepositoryItemTrackBar1_ValueChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' OLE command identifier that the preview browser's ExecWB uses for optical zoom.
    ''' </summary>
    Enum Exec
        OLECMDID_OPTICAL_ZOOM = 63
    End Enum

    ''' <summary>
    ''' Execution options for ExecWB. PerformZoom passes OLECMDEXECOPT_PROMPTUSER.
    ''' </summary>
    Private Enum execOpt
        OLECMDEXECOPT_DODEFAULT = 0
        OLECMDEXECOPT_PROMPTUSER = 1
        OLECMDEXECOPT_DONTPROMPTUSER = 2
        OLECMDEXECOPT_SHOWHELP = 3
    End Enum

    ''' <summary>
    ''' Calls ExecWB late-bound on the ActiveX browser behind wbAnteprima, passing Value as the zoom
    ''' percentage. Any failure is swallowed and the zoom simply stays as it was.
    ''' </summary>
    Public Sub PerformZoom(ByVal Value As Integer)

        Try
            With wbAnteprima
                Dim oWb As Object = .ActiveXInstance
                oWb.ExecWB(Exec.OLECMDID_OPTICAL_ZOOM, execOpt.OLECMDEXECOPT_PROMPTUSER, Value, IntPtr.Zero)
            End With
        Catch ex As Exception
        End Try

    End Sub

    Private Sub uiZoom_EditValueChanged(sender As Object, e As EventArgs) Handles uiZoom.EditValueChanged
        ' The editor's value is converted implicitly to Integer when passed as the zoom.
        PerformZoom(uiZoom.EditValue)
    End Sub


    ''' <summary>
    ''' On Ctrl+V the clipboard text becomes the account of every header row and every line row of
    ''' each selected invoice. It is saved row by row through SalvaContoTestata and SalvaConto, then
    ''' checked with VerificaContoTestataDiversi.
    ''' </summary>
    Private Sub GridListaView_KeyUp(sender As Object, e As KeyEventArgs)
        Try
            Dim Righi() As DataRow
            Dim strInVaEll As String
            Dim Selezionati() As Integer
            Dim DettaglioFocus As DataRowView
            Dim i As Integer

            If e.Control Then
                If e.KeyData = (Keys.V Or Keys.Control) Then

                    Selezionati = GridListaView.GetSelectedRows

                    DettaglioFocus = GridListaView.GetFocusedRow()

                    strInVaEll = Clipboard.GetText


                    ' Exceptions are swallowed at the end, so a failure partway through leaves the
                    ' invoices and rows already processed changed and saved.
                    For i = 0 To Selezionati.Length - 1
                        DettaglioFocus = GridListaView.GetRow(Selezionati(i))
                        Righi = DS.Tables(0).Select("NTESTATA=" & DettaglioFocus.Item("NTESTATA"))
                        For z = 0 To Righi.Length - 1
                            With Righi(z)
                                .BeginEdit()
                                .Item("CONTOTESTATA") = strInVaEll
                                .EndEdit()
                                SalvaContoTestata(Righi(z), strInVaEll)
                            End With
                        Next
                        Righi = DS.Tables(1).Select("NTESTATA=" & DettaglioFocus.Item("NTESTATA"))
                        For z = 0 To Righi.Length - 1
                            With Righi(z)
                                .BeginEdit()
                                .Item("CONTO") = strInVaEll
                                ' The line description receives the same raw clipboard text as the
                                ' account code.
                                .Item("CONTODESCRIZIONE") = strInVaEll
                                .EndEdit()
                                SalvaConto(DettaglioFocus.Item("NTESTATA"), strInVaEll, Righi(z).Item("NRLINEA"), Righi(z))
                            End With
                        Next
                        VerificaContoTestataDiversi(DettaglioFocus.Item("NTESTATA"))
                    Next
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Keeps RigoFocus pointing at the focused line row. It is set to Nothing when the row cannot
    ''' be read.
    ''' </summary>
    Private Sub GridViewLinee_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles GridViewLinee.FocusedRowChanged
        Try
            Dim View As DevExpress.XtraGrid.Views.Grid.GridView = sender
            RigoFocus = View.GetRow(e.FocusedRowHandle)
        Catch ex As Exception
            RigoFocus = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Updates the class-level DettaglioFocus from the summary grid. It is set to Nothing if the
    ''' focused row cannot be read.
    ''' </summary>
    Private Sub GridViewRiepilogo_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles GridViewRiepilogo.FocusedRowChanged
        Try
            Dim View As DevExpress.XtraGrid.Views.Grid.GridView = sender
            DettaglioFocus = View.GetRow(e.FocusedRowHandle)
        Catch ex As Exception
            DettaglioFocus = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' A right click opens the MDESTRO popup at the click point, converted to screen coordinates.
    ''' Any mouse press also clears StoSelezionando.
    ''' </summary>
    Private Sub GridListaControl_MouseDown(sender As Object, e As MouseEventArgs) Handles GridListaControl.MouseDown
        Try
            StoSelezionando = False
            Dim View As DevExpress.XtraGrid.GridControl = sender
            If e.Button = MouseButtons.Right Then
                MDESTRO.ShowPopup(Me.GridListaControl.PointToScreen(e.Location))
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Treats the event arguments as ChangingEventArgs and stores NewValue as the Modulo registry
    ''' setting. Errors are logged under the handler's name.
    ''' </summary>
    Private Sub cmbModulo_EditValueChanged(sender As Object, e As EventArgs)

        Try
            Dim E2 As DevExpress.XtraEditors.Controls.ChangingEventArgs
            E2 = e
            SaveSetting("FatturaPAUI", "Costanti", "Modulo", E2.NewValue)
        Catch Err As Exception
            GestioneErrorenet(0, Err.Message, "cmbModulo_EditValueChanged")
        End Try

    End Sub

End Class
