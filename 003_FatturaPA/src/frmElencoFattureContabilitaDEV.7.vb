' Assigns accounts and VAT codes to invoice lines and summary rows in the invoice list, and runs
' bulk actions on the selected grid rows. The lookup button handlers ask a clsRaccordoGestionali
' picker for a code, chosen by PROGRAMMADIORIGINE. They write the code into the in-memory DataSet
' row (DS.Tables(1) for lines, DS.Tables(2) for summaries), then persist it through SalvaConto or
' SalvaContoDett. Those methods reopen an ADODB recordset on the shared Base connection, filtered
' by CodAnaAzienda, and update the matching database row. The posting routines collect the
' selected received documents, hand them to the raccordo object, then reopen Base and rebuild the
' list with ElencaFatture.
Imports Chilkat
Imports DevExpress.Docs.Model
Imports DevExpress.XtraRichEdit.Commands
Imports Microsoft.Office.Interop

Partial Public Class frmElencoFattureContabilitaDEV
    Inherits DevExpress.XtraEditors.XtraUserControl

    ''' <summary>
    ''' Resolves the description of Conto from the source program, copies it into RWFiglio's
    ''' CONTODESCRIZIONE, then stores CONTO and the description on the R_DatiBeniServizi row keyed
    ''' by company, NrTestata and NRLINEA. When PROGRAMMADIORIGINE matches none of the three cases,
    ''' the description stays empty and that empty value is still written to the database.
    ''' Exceptions are reported through GestioneErroreNet and not rethrown.
    ''' </summary>
    Private Sub SalvaConto(ByVal NrTestata As Long, ByVal Conto As String, ByVal NRLINEA As String, RWFiglio As DataRow)
        Try

            Dim RsTesta As New ADODB.Recordset
            Dim ContoDescrizione As String = ""

            ' Each origin uses a different description source: ENTERPRISE goes through the
            ' raccordo object, while GESTIONALE and PARCELLAZIONE use their import classes with
            ' CodiceAzEsterno instead of CodAnaAzienda.
            Select Case PROGRAMMADIORIGINE
                Case "ENTERPRISE"

                    Dim RACCORDOGESTIONALI As New clsRaccordoGestionali.RaccordoGestionali
                    RACCORDOGESTIONALI.InizializzaDll(StrConnessione, StrConnessioneTMP, CodAnaAzienda)
                    ContoDescrizione = RACCORDOGESTIONALI.DescrizioneContoEnterprise(Conto)

                    RACCORDOGESTIONALI = Nothing

                    ' A failure while editing the DataRow is swallowed so that the database update
                    ' below still runs.
                    Try
                        RWFiglio.BeginEdit()
                        RWFiglio.Item("CONTODESCRIZIONE") = ContoDescrizione
                        RWFiglio.EndEdit()
                    Catch ex As Exception
                    End Try
                    ' RiapriDTB is called here only in the ENTERPRISE branch, after the raccordo
                    ' lookup.
                    RiapriDTB()

                Case "GESTIONALE"
                    Dim sGestionale As clsImportEsternoGestionale = New clsImportEsternoGestionale()
                    ContoDescrizione = sGestionale.RestituisciDescrizioneConto(Conto, CodiceAzEsterno)
                    sGestionale = Nothing
                    Try
                        RWFiglio.BeginEdit()
                        RWFiglio.Item("CONTODESCRIZIONE") = ContoDescrizione
                        RWFiglio.EndEdit()
                    Catch ex As Exception
                    End Try
                Case "PARCELLAZIONE"
                    Dim sParcellazione As New clsImportEsternoParcellazione
                    ContoDescrizione = sParcellazione.RestituisciDescrizioneConto(Conto, CodiceAzEsterno)
                    sParcellazione = Nothing
                    Try
                        RWFiglio.BeginEdit()
                        RWFiglio.Item("CONTODESCRIZIONE") = ContoDescrizione
                        RWFiglio.EndEdit()
                    Catch ex As Exception

                    End Try
            End Select

            RsTesta = New ADODB.Recordset
            ' String values have single quotes doubled before concatenation, while NrTestata is a
            ' Long and goes in unquoted; the dynamic cursor with optimistic locking lets Update
            ' write back to the selected row.
            RsTesta.Open("SELECT * FROM R_DatiBeniServizi WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND NTESTATA=" & NrTestata & "  AND NUMEROLINEA='" & Replace(NRLINEA, "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            ' If no row matches, nothing is saved, although RWFiglio already holds the new
            ' description.
            If Not RsTesta.EOF Then
                RsTesta.Fields("CONTO").Value = Conto
                RsTesta.Fields("contoDESCRIZIONE").Value = ContoDescrizione
                RsTesta.Update()
            End If
            RsTesta.Close()
            RsTesta = Nothing

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "Salvaconto", False)

        End Try
    End Sub
    ''' <summary>
    ''' Writes Conto into the CONTO column of the T_DATIGENERALI header row; RW supplies only
    ''' NTESTATA, which is concatenated unquoted and so must be numeric. Errors are logged under the
    ''' same routine name as SalvaConto.
    ''' </summary>
    Private Sub SalvaContoTestata(ByVal RW As DataRow, ByVal Conto As String)

        Try

            Dim RsTesta As New ADODB.Recordset

            RsTesta = New ADODB.Recordset
            RsTesta.Open("SELECT * FROM T_DATIGENERALI WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND NTESTATA=" & RW.Item("NTESTATA") & "", Base, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            If Not RsTesta.EOF Then
                RsTesta.Fields("CONTO").Value = Conto
                RsTesta.Update()
            End If

            RsTesta.Close()
            RsTesta = Nothing

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "Salvaconto", False)

        End Try
    End Sub

    ''' <summary>
    ''' Empty PROGRAMMADIORIGINE exits before any lookup. GESTIONALE and PARCELLAZIONE open
    ''' ApriConti with their own name, and any other value, ENTERPRISE included, opens ApriPDC.
    ''' </summary>
    Private Sub txtContoLineeLista_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles txtContoLineeLista.ButtonClick
        Dim record As System.Data.DataRowView = CType(Me.GridListaView.GetFocusedRow(), System.Data.DataRowView)
        Dim RW As System.Data.DataRow = Nothing
        Dim RWMOD() As System.Data.DataRow = Nothing
        Dim CONTO As String = ""
        Dim ContoDescrizione As String = ""

        Select Case PROGRAMMADIORIGINE
            Case ""
                Exit Sub
            Case "GESTIONALE"

                Dim RACCORDOGESTIONALI As New clsRaccordoGestionali.RaccordoGestionali
                RACCORDOGESTIONALI.InizializzaDll(StrConnessione, StrConnessioneTMP, CodAnaAzienda)
                CONTO = RACCORDOGESTIONALI.ApriConti("GESTIONALE")

                RACCORDOGESTIONALI = Nothing
            Case "PARCELLAZIONE"

                Dim RACCORDOGESTIONALI As New clsRaccordoGestionali.RaccordoGestionali
                RACCORDOGESTIONALI.InizializzaDll(StrConnessione, StrConnessioneTMP, CodAnaAzienda)
                CONTO = RACCORDOGESTIONALI.ApriConti("PARCELLAZIONE")

                RACCORDOGESTIONALI = Nothing
            Case Else

                Dim RACCORDOGESTIONALI As New clsRaccordoGestionali.RaccordoGestionali
                RACCORDOGESTIONALI.InizializzaDll(StrConnessione, StrConnessioneTMP, CodAnaAzienda)
                CONTO = RACCORDOGESTIONALI.ApriPDC

                RACCORDOGESTIONALI = Nothing
        End Select

        ' Runs whether or not an account was chosen; the empty-account branch below calls
        ' RiapriDTB again before exiting.
        RiapriDTB()

        ' An empty CONTO from the picker means nothing was chosen, so no row is touched.
        If CONTO.Length > 0 Then

            ' Same description resolution as in SalvaConto; any other origin leaves
            ' ContoDescrizione empty.
            Select Case PROGRAMMADIORIGINE
                Case "ENTERPRISE"

                    Dim RACCORDOGESTIONALI As New clsRaccordoGestionali.RaccordoGestionali
                    RACCORDOGESTIONALI.InizializzaDll(StrConnessione, StrConnessioneTMP, CodAnaAzienda)
                    ContoDescrizione = RACCORDOGESTIONALI.DescrizioneContoEnterprise(CONTO)

                    RACCORDOGESTIONALI = Nothing

                Case "GESTIONALE"
                    Dim sGestionale As clsImportEsternoGestionale = New clsImportEsternoGestionale()

                    ContoDescrizione = sGestionale.RestituisciDescrizioneConto(CONTO, CodiceAzEsterno)
                    sGestionale = Nothing
                Case "PARCELLAZIONE"
                    Dim sParcellazione As New clsImportEsternoParcellazione

                    ContoDescrizione = sParcellazione.RestituisciDescrizioneConto(CONTO, CodiceAzEsterno)
                    sParcellazione = Nothing

            End Select

            RWMOD = DS.Tables(1).Select("NTESTATA=" & record("NTESTATA") & " AND NRLINEA ='" & RigoFocus("NRLINEA") & "'")
            If RWMOD.Length > 0 Then
                RW = RWMOD(0)

                RW.BeginEdit()
                RW.Item("CONTO") = CONTO
                RW.Item("CONTODESCRIZIONE") = ContoDescrizione
                RW.EndEdit()
                ' Moving focus to the ribbon and then the preview control takes it off the grid;
                ' focus errors are ignored.
                Try
                    Me.RibbonControlMenu.Focus()
                    Me.wbAnteprima.Focus()
                Catch ex As Exception

                End Try

                RiapriDTB()

                ' SalvaConto resolves the description again for the same account and writes it
                ' into RW as well, so the grid row and the database row end up with the same text.
                Call SalvaConto(record("NTESTATA"), CONTO, RW("NRLINEA"), RW)
                Call VerificaContoTestataDiversi(record("NTESTATA"))

                ' Pushes the edited values into the grid's current row and posts any open editor.
                Me.GridListaView.UpdateCurrentRow()
                Me.GridListaView.PostEditor()
                Try
                    Me.RibbonControlMenu.Focus()
                    Me.wbAnteprima.Focus()
                Catch ex As Exception

                End Try
            End If
        Else
            RiapriDTB()
            Exit Sub
        End If
        Try
            Me.RibbonControlMenu.Focus()
            Me.wbAnteprima.Focus()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same shape as the account handler, but it picks a VAT code: ApriCodiciIVA receives
    ''' "GESTIONALE", "ParcellazioneUI" for PARCELLAZIONE, or no argument for other origins. The
    ''' result goes into CONTODETT of the summary row.
    ''' </summary>
    Private Sub txtCodiceIVARiepilogoLista_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles txtCodiceIVARiepilogoLista.ButtonClick
        Dim record As System.Data.DataRowView = CType(Me.GridListaView.GetFocusedRow(), System.Data.DataRowView)
        Dim CONTO As String = ""
        Dim RW As System.Data.DataRow = Nothing
        Dim RWMOD() As System.Data.DataRow = Nothing

        Select Case PROGRAMMADIORIGINE
            Case ""
                Exit Sub
            Case "GESTIONALE"

                Dim RACCORDOGESTIONALI As New clsRaccordoGestionali.RaccordoGestionali
                RACCORDOGESTIONALI.InizializzaDll(StrConnessione, StrConnessioneTMP, CodAnaAzienda)
                CONTO = RACCORDOGESTIONALI.ApriCodiciIVA("GESTIONALE")

                RACCORDOGESTIONALI = Nothing
            Case "PARCELLAZIONE"

                Dim RACCORDOGESTIONALI As New clsRaccordoGestionali.RaccordoGestionali
                RACCORDOGESTIONALI.InizializzaDll(StrConnessione, StrConnessioneTMP, CodAnaAzienda)
                CONTO = RACCORDOGESTIONALI.ApriCodiciIVA("ParcellazioneUI")

                RACCORDOGESTIONALI = Nothing
            Case Else

                Dim RACCORDOGESTIONALI As New clsRaccordoGestionali.RaccordoGestionali
                RACCORDOGESTIONALI.InizializzaDll(StrConnessione, StrConnessioneTMP, CodAnaAzienda)
                CONTO = RACCORDOGESTIONALI.ApriCodiciIVA

                RACCORDOGESTIONALI = Nothing
        End Select

        RiapriDTB()

        If CONTO.Length > 0 Then
            ' RIGO from DettaglioFocus is concatenated unquoted, so it is matched as a number
            ' together with the focused header's NTESTATA.
            RWMOD = DS.Tables(2).Select("NTESTATA=" & record("NTESTATA") & " AND RIGO=" & DettaglioFocus("RIGO"))
            If RWMOD.Length > 0 Then
                RW = RWMOD(0)
                RW.BeginEdit()
                RW.Item("CONTODETT") = CONTO
                RW.EndEdit()
                Try
                    Me.RibbonControlMenu.Focus()
                Catch ex As Exception

                End Try
                ' RIGO is passed as Nrigo, and SalvaContoDett adds 1 when matching the database
                ' row, so grid RIGO 0 updates database NRIGO 1.
                Call SalvaContoDett(RW, RW("RIGO"))
                Try
                    Me.wbAnteprima.Focus()
                Catch ex As Exception

                End Try
            End If
        End If

        Try
            Me.RibbonControlMenu.Focus()
            Me.wbAnteprima.Focus()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' With an empty Operazione, only the focused row is marked read, and only if it is not
    ''' already. "Si" and "No" set LETTO to 1 or 0 on every selected row, and any other value
    ''' changes nothing but still refreshes the grid. If no row has focus, the access to record
    ''' fails and the error is logged.
    ''' </summary>
    Private Sub Letto(ByVal Operazione As String)
        Try


            Dim record As System.Data.DataRowView
            Dim records As Integer() = Me.GridListaView.GetSelectedRows

            If Operazione.Length = 0 Then
                record = CType(Me.GridListaView.GetFocusedRow(), System.Data.DataRowView)
                If record.Item("letto") = False Then
                    ' The database is updated before the grid row, so if Execute throws, the grid
                    ' keeps its old value.
                    Base.Execute(ConvSQL("UPDATE T_DATIGENERALI SET LETTO=1 WHERE NTESTATA=" & record.Item("NTESTATA") & "", True, False))
                    record.BeginEdit()
                    record.Item("letto") = True
                    record.EndEdit()
                End If

                Exit Sub
            End If

            ' The selection check comes after the focused-row path, so that path works with
            ' nothing selected.
            If records.Length = 0 Then
                MsgBox("Nessun dato selezionato", MsgBoxStyle.Information, "Controllo:")
                Exit Sub
            End If

            For intCount = 0 To records.Length - 1
                record = CType(Me.GridListaView.GetRow(records(intCount)), System.Data.DataRowView)
                Select Case Operazione
                    Case "Si"
                        Base.Execute(ConvSQL("UPDATE T_DATIGENERALI SET LETTO=1 WHERE NTESTATA=" & record.Item("NTESTATA") & "", True, False))
                        record.Row.BeginEdit()
                        record.Row.Item("letto") = True
                        record.Row.EndEdit()
                    Case "No"
                        Base.Execute(ConvSQL("UPDATE T_DATIGENERALI SET LETTO=0 WHERE NTESTATA=" & record.Item("NTESTATA") & "", True, False))
                        record.Row.BeginEdit()
                        record.Row.Item("letto") = False
                        record.Row.EndEdit()
                End Select
            Next

            ' The grid is refreshed once, after every selected row has been updated.
            Me.GridListaView.RefreshData()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "Letto", False)
        End Try

    End Sub
    ''' <summary>
    ''' Sets the default filters to received invoices that are not yet registered, and widens the
    ''' dates to the period just downloaded or imported (DataInizioListaAcq/DataFineListaAcq).
    ''' </summary>
    Private Sub SistemaFiltri()
        Try

            BarEditItemRE.EditValue = "Ricevute"

            BarEditItemRegistrate.EditValue = "Non registrate"
            ' The dates only ever widen the range: the 1980 check skips acquisition dates that
            ' were never set. If Da is the 10th and DataInizioListaAcq is the 5th of the same
            ' month, Da moves to the 5th; a start on the 12th leaves it. Any exception, such as
            ' CDate on an empty filter value, is discarded.
            If Year(DataInizioListaAcq) > 1980 AndAlso DataInizioListaAcq < CDate(BarEditItemDa.EditValue) Then BarEditItemDa.EditValue = DataInizioListaAcq
            If Year(DataFineListaAcq) > 1980 AndAlso DataFineListaAcq > CDate(BarEditItemA.EditValue) Then BarEditItemA.EditValue = DataFineListaAcq

        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmbRegistrate_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Registra buttons are switched only for ENTERPRISE: "No" enables them, "Si" or empty
        ' disables them, and any other value leaves them as they are.
        Select Case BarEditItemRE.EditValue
            Case "No"
                Select Case PROGRAMMADIORIGINE
                    Case "ENTERPRISE"

                        BarButtonRegistra.Enabled = True
                        BarButtonJalvevioRC.Enabled = True
                End Select
            Case "Si", ""

                Select Case PROGRAMMADIORIGINE
                    Case "ENTERPRISE"

                        BarButtonRegistra.Enabled = False
                        BarButtonJalvevioRC.Enabled = False
                End Select

        End Select


        ' Every DataSet table is emptied, from the last index to the first, so the loaded list
        ' must be rebuilt after the filter changes.
        For i = DS.Tables.Count - 1 To 0 Step -1
            DS.Tables.Item(i).Clear()
        Next

    End Sub
    ''' <summary>
    ''' Detraibile starts at 100 and is replaced only by a numeric value below 100: 40 stays 40,
    ''' while 150 or text gives 100. Nothing is written when IVA is Nothing or has zero length.
    ''' </summary>
    Private Sub SalvaContoDett(ByVal RW As DataRow, ByVal Nrigo As Short)

        Try

            Dim RsTesta As New ADODB.Recordset
            Dim Detraibile As Decimal = 100
            If Not IsNothing(RW.Item("DETRAIBILE")) Then
                If IsNumeric(RW.Item("DETRAIBILE")) Then
                    If CDec(RW.Item("DETRAIBILE")) < 100 Then
                        Detraibile = RW.Item("DETRAIBILE")
                    End If
                End If
            End If
            If IsNothing(RW.Item("IVA")) Then
                Exit Sub
            End If
            If Len(RW.Item("IVA")) = 0 Then
                Exit Sub
            End If

            RsTesta = New ADODB.Recordset
            ' The summary row is matched by company, NTESTATA, ALIQUOTAIVA equal to the row's IVA,
            ' and NRIGO equal to Nrigo + 1.
            RsTesta.Open("SELECT * FROM R_DATIRIEPILOGO WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND NTESTATA=" & RW.Item("NTESTATA") & " AND ALIQUOTAIVA='" & Replace(RW.Item("IVA").ToString(), "'", "''") & "' AND NRIGO=" & Nrigo + 1 & "", Base, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            If Not RsTesta.EOF Then
                ' The chosen code from CONTODETT is stored as CODICEIVA, together with the
                ' detraibile percentage worked out above.
                RsTesta.Fields("CODICEIVA").Value = RW.Item("CONTODETT")
                RsTesta.Fields("DETRAIBILE").Value = Detraibile
                RsTesta.Update()
            End If

            RsTesta.Close()
            RsTesta = Nothing

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "SalvaContoDett", False)

        End Try
    End Sub


    Private Sub GridViewLinee_CellValueChanging(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridViewLinee.CellValueChanging
    End Sub
    Private Sub GridViewRiepilogo_CellValueChanging(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridViewRiepilogo.CellValueChanging
    End Sub
    ''' <summary>
    ''' Only selected rows whose TIPORE is "Ricevute" are added to the collection and the others are
    ''' skipped silently, so the collection can reach the posting routine empty. Me is passed so the
    ''' routine can work with this control. Any error is logged with an empty routine name.
    ''' </summary>
    Private Sub RegistraInZallaFenGestionale()

        Try
            Dim Raggruppamento As New Collection
            Dim record As System.Data.DataRowView
            Dim records As Integer() = Me.GridListaView.GetSelectedRows

            Dim RecSupplier As New ADODB.Recordset

            If records.Length = 0 Then
                MsgBox("Nessun documento selezionato", MsgBoxStyle.Information, "Controllo:")
                Exit Sub
            End If

            ' records.Count on the index array gives the same value as records.Length.
            For intCount = 0 To records.Count - 1
                record = CType(Me.GridListaView.GetRow(records(intCount)), System.Data.DataRowView)
                '02/05/2025 - modifica per contabilizzazione massiva
                If record.Item("TIPORE") = "Ricevute" Then
                    Raggruppamento.Add(record.Item("NTESTATA"))  'elenco in "collection" delle tesate selezionate
                End If

            Next

            'contabilizzazione dei documenti nel gestionale
            Dim Registrazione As New clsRaccordoGestionali.RaccordoGestionali
            Registrazione.InizializzaDll(StrConnessione, StrConnessioneTMP, CodAnaAzienda)
            Registrazione.RegistraInZallaFenGestionale(Raggruppamento, Me)
            Registrazione = Nothing

            'aggiornamento lista documenti
            Base.Close()
            ' Base is closed and reopened after posting, before ElencaFatture reloads the list
            ' from it.
            Base.Open()

            Call ElencaFatture()

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "", False)

        End Try

    End Sub
    ''' <summary>
    ''' Same flow as RegistraInZallaFenGestionale, but it calls the Parcellazione posting routine.
    ''' </summary>
    Private Sub RegistraInZallaFenParcellazione()

        Try
            Dim Raggruppamento As New Collection
            Dim record As System.Data.DataRowView
            Dim records As Integer() = Me.GridListaView.GetSelectedRows

            Dim RecSupplier As New ADODB.Recordset

            If records.Length = 0 Then
                MsgBox("Nessun documento selezionato", MsgBoxStyle.Information, "Controllo:")
                Exit Sub
            End If

            ' As in the Gestionale version, only rows whose TIPORE is "Ricevute" are collected;
            ' the NTESTATA values are then passed to the Parcellazione posting routine.
            For intCount = 0 To records.Count - 1
                record = CType(Me.GridListaView.GetRow(records(intCount)), System.Data.DataRowView)
                '02/05/2025 - modifica per contabilizzazione massiva
                If record.Item("TIPORE") = "Ricevute" Then
                    Raggruppamento.Add(record.Item("NTESTATA"))  'elenco in "collection" delle tesate selezionate
                End If

            Next

            'contabilizzazione dei documenti nel gestionale
            Dim Registrazione As New clsRaccordoGestionali.RaccordoGestionali
            Registrazione.InizializzaDll(StrConnessione, StrConnessioneTMP, CodAnaAzienda)
            Registrazione.RegistraInZallaFenParcellazione(Raggruppamento, Me)
            Registrazione = Nothing

            'aggiornamento lista documenti
            Base.Close()
            Base.Open()

            Call ElencaFatture()

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "", False)

        End Try

    End Sub

End Class
