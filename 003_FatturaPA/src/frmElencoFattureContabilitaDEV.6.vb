' Drives the electronic-invoice actions of the invoice list control. It starts background threads
' that fetch or count invoices from SDI, and timers that wait for them. It also prints, opens,
' deletes and extracts attachments from the invoice focused in GridListaView, and saves account
' and deductibility edits made in the detail grids. Most actions read the focused row as a
' DataRowView and exit quietly when no row is focused. The fetch path relies on shared state:
' EseguiLetturaFattureSDI resets DataInizioListaAcq to 1980 before its thread starts, and
' TimerListaDaSdi_Tick re-arms itself until FaseScaricamentoFatt is false and that date's year is
' past 1980. Errors mostly go to GestioneErroreNet instead of being rethrown.
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Threading
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports System.IO
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraEditors.Controls
Imports System.DirectoryServices.AccountManagement
Imports System.Threading.Thread
Imports DevExpress.XtraGrid

Partial Public Class frmElencoFattureContabilitaDEV
    Inherits DevExpress.XtraEditors.XtraUserControl


#Region "Gestione Fattura Elettronica"

    ''' <summary>
    ''' Starts the SDI fetch only after the demo and licence checks pass, then leaves it to
    ''' TimerListaDaSdi to reload the list once the fetch reports a new date.
    ''' </summary>
    Private Sub EseguiLetturaFattureSDI()

        If UtenteDemopaprika = True Then
            Exit Sub
        End If

        Try

            If VersioneDemo(False) Then
                Exit Sub
            End If
            ' Both dates go back to 1980 so the tick handler sees the list as not yet refreshed;
            ' it reloads only when the year of DataInizioListaAcq becomes greater than 1980.
            DataInizioListaAcq = "01/01/1980"
            DataFineListaAcq = "01/01/1980"

            ' With an unauthorised GUID the message depends on reachability: an offline server
            ' gets a retry message, a reachable one gets a licence message, and in both cases
            ' nothing is fetched.
            If GuidAutorizzato = False Then
                If ServerInLinea() = False Then
                    MsgBox("Server non in linea, riprovare più tardi", MsgBoxStyle.Information, "Controllo:")
                    Exit Sub
                Else
                    MsgBox("Licenza non abilitata all'invio, contattare l'assistenza a supporto@assistenza.example", MsgBoxStyle.Information, "Controllo:")
                    Exit Sub
                End If
            Else
                ' The VAT-number check result is kept in GuidAutorizzatoPIVA, which
                ' EseguiConteggioFattureSDI later reads without checking again; a failed check
                ' opens the privacy form instead of fetching.
                GuidAutorizzatoPIVA = VerificaGiudPartitaIVAAutorizzato()
                If GuidAutorizzatoPIVA = False Then

                    ApriMascheraPrivacy()

                    Exit Sub
                End If
            End If
            ' The fetch runs on a named single-threaded-apartment background thread so the form
            ' stays usable, and IsBackground lets the process close without waiting for it.
            Dim vthread As ThreadStart = New ThreadStart(AddressOf VerificaFattureSDI)
            Dim th As Thread = New Thread(vthread)
            th.SetApartmentState(System.Threading.ApartmentState.STA)
            th.IsBackground = True
            th.Name = "VerificaFattureSDI"
            th.Start()

            ' The timer polls for the end of the fetch; see TimerListaDaSdi_Tick.
            TimerListaDaSdi.Enabled = True

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "EseguiLetturaFattureSDI", False)
        End Try

    End Sub


    ''' <summary>
    ''' Silent counterpart of EseguiLetturaFattureSDI: it shows no messages and only counts. It
    ''' relies on GuidAutorizzato and on whatever value GuidAutorizzatoPIVA last received.
    ''' </summary>
    Private Sub EseguiConteggioFattureSDI()
        Try

            If UtenteDemopaprika = True Then
                Exit Sub
            End If

            If VersioneDemoSenzaMess() = False Then

                If GuidAutorizzato = False Then
                    Exit Sub
                Else
                    If GuidAutorizzatoPIVA = False Then
                        Exit Sub
                    End If
                End If
                ' The count is zeroed before the thread starts so TimerListaDaSdiConteggio reads a
                ' fresh total rather than a previous one.
                FattureDaScaricare = 0

                Dim vthread As ThreadStart = New ThreadStart(AddressOf ConteggioFattureSDI)
                Dim th As Thread = New Thread(vthread)
                th.SetApartmentState(System.Threading.ApartmentState.STA)
                th.IsBackground = True
                th.Name = "ConteggioFattureSDI"
                th.Start()

                TimerListaDaSdiConteggio.Enabled = True


            End If

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "EseguiLetturaFattureSDI", False)
        End Try

    End Sub

#End Region


    ''' <summary>
    ''' Prints the focused invoice only when its NOMEFILEXML is non-empty and the file exists. The
    ''' XML is converted by ConvertiFileStampa using the transmission format and the module chosen
    ''' in BarEditItemModulo, and StampaXml then gets both the converted file and the original path.
    ''' </summary>
    Private Sub StampaFacq()
        Dim NomeFileSt = ""

        Dim RsStampa As New ADODB.Recordset

        Dim r As DataRowView

        r = GridListaView.GetFocusedRow
        If r Is Nothing Then
            Exit Sub
        End If

        ' An empty file name asks the user to generate the XML first; a name whose file is missing
        ' gets a not-found message instead.
        If Len(r.Item("NOMEFILEXML")) > 0 Then

            If System.IO.File.Exists(r.Item("NOMEFILEXML")) Then
                NomeFileSt = ConvertiFileStampa(r.Item("NOMEFILEXML"), r.Item("FORMATOTRASMISSIONE"), BarEditItemModulo.EditValue)
                basModulo.StampaXml(NomeFileSt, BarEditItemModulo.EditValue, r.Item("NOMEFILEXML"))


            Else
                MsgBox("File " & r.Item("NOMEFILEXML") & " non trovato", MsgBoxStyle.Information, "Controllo:")
            End If


        Else
            MsgBox("Generare il file xml prima di stampare", MsgBoxStyle.Information, "Controllo:")
        End If

    End Sub

    ''' <summary>
    ''' Opens the invoice form for the focused row's NTESTATA as a modeless window owned by this
    ''' control, with NumeratoriAggiornati cleared before it is shown.
    ''' </summary>
    Private Sub GridListaControl_DoubleClick(sender As Object, e As EventArgs) Handles GridListaControl.DoubleClick

        Try

            Dim r As DataRowView
            r = GridListaView.GetFocusedRow
            If r Is Nothing Then
                Exit Sub
            End If

            Dim frmFat = New frmFatturadev
            frmFat.NTestata = r.Item("NTESTATA")
            frmFat.NumeratoriAggiornati = False
            frmFat.Show(Me)


        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "rptcLista_RowDoubleClick", False)
        End Try
    End Sub


    ''' <summary>
    ''' The timer is switched off first so the tick cannot re-enter while the list reloads. It is
    ''' re-enabled in each waiting branch, and an exception leaves it off.
    ''' </summary>
    Private Sub TimerListaDaSdi_Tick(sender As Object, e As EventArgs) Handles TimerListaDaSdi.Tick
        TimerListaDaSdi.Enabled = False
        Try

            If FaseScaricamentoFatt = False Then

                ' Example: while DataInizioListaAcq is still 01/01/1980 the year is 1980, which is
                ' not greater than 1980, so the timer is re-armed. A date in 2019 triggers
                ' SistemaFiltri and then ElencaFatture.
                If Year(DataInizioListaAcq) > 1980 Then
                    SistemaFiltri()
                    ElencaFatture()
                Else
                    TimerListaDaSdi.Enabled = True

                End If
            Else
                TimerListaDaSdi.Enabled = True
            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' After a confirmation whose default button is No, removes the focused invoice's rows from
    ''' every R_ detail table and then the T_ header tables. Each delete matches both the company
    ''' code and NTESTATA.
    ''' </summary>
    Private Sub EliminaFatt()
        Try
            Dim r As DataRowView

            r = GridListaView.GetFocusedRow
            If r Is Nothing Then
                Exit Sub
            End If


            ' The key is read as a Long before the dialog, so it is fixed even if focus changes
            ' while the message box is open.
            Dim ntestata As Long = r.Item("NTESTATA")

            If MsgBox("Confermi l'eliminazione del documento selezionato?", MsgBoxStyle.YesNo + MsgBoxStyle.Information + MsgBoxStyle.DefaultButton2, "Controllo:") = MsgBoxResult.Yes Then

                ' Apostrophes in the company code are doubled, so a code containing one stays
                ' inside the quoted SQL literal.
                Dim CodAzSql As String = Replace(CodAnaAzienda, "'", "''")

                Base.Execute(ConvSQL("DELETE * FROM R_altriDatiGestionali WHERE CODICEAZ='" & CodAzSql & "' AND NTESTATA=" & ntestata & "", True, False))
                Base.Execute(ConvSQL("DELETE * FROM R_ArticoliFornitore WHERE CODICEAZ='" & CodAzSql & "' AND NTESTATA=" & ntestata & "", True, False))
                Base.Execute(ConvSQL("DELETE * FROM R_Cassa_previdenziale WHERE CODICEAZ='" & CodAzSql & "' AND NTESTATA=" & ntestata & "", True, False))
                Base.Execute(ConvSQL("DELETE * FROM R_Contratti WHERE CODICEAZ='" & CodAzSql & "' AND NTESTATA=" & ntestata & "", True, False))
                Base.Execute(ConvSQL("DELETE * FROM R_Convenzioni WHERE CODICEAZ='" & CodAzSql & "' AND NTESTATA=" & ntestata & "", True, False))
                Base.Execute(ConvSQL("DELETE * FROM R_DatiBeniServizi WHERE CODICEAZ='" & CodAzSql & "' AND NTESTATA=" & ntestata & "", True, False))
                Base.Execute(ConvSQL("DELETE * FROM R_DATIRIEPILOGO WHERE CODICEAZ='" & CodAzSql & "' AND NTESTATA=" & ntestata & "", True, False))
                Base.Execute(ConvSQL("DELETE * FROM R_DDT WHERE CODICEAZ='" & CodAzSql & "' AND NTESTATA=" & ntestata & "", True, False))
                Base.Execute(ConvSQL("DELETE * FROM R_Fatturecollegate WHERE CODICEAZ='" & CodAzSql & "' AND NTESTATA=" & ntestata & "", True, False))

                Base.Execute(ConvSQL("DELETE * FROM R_LineaDDT WHERE CODICEAZ='" & CodAzSql & "' AND NTESTATA=" & ntestata & "", True, False))
                Base.Execute(ConvSQL("DELETE * FROM R_Ordini WHERE CODICEAZ='" & CodAzSql & "' AND NTESTATA=" & ntestata & "", True, False))
                Base.Execute(ConvSQL("DELETE * FROM R_Ricezioni WHERE CODICEAZ='" & CodAzSql & "' AND NTESTATA=" & ntestata & "", True, False))
                Base.Execute(ConvSQL("DELETE * FROM R_Sconti WHERE CODICEAZ='" & CodAzSql & "' AND NTESTATA=" & ntestata & "", True, False))
                Base.Execute(ConvSQL("DELETE * FROM R_ScontiMaggiorazione WHERE CODICEAZ='" & CodAzSql & "' AND NTESTATA=" & ntestata & "", True, False))

                Base.Execute(ConvSQL("DELETE * FROM T_Cessionario WHERE CODICEAZ='" & CodAzSql & "' AND NTESTATA=" & ntestata & "", True, False))
                Base.Execute(ConvSQL("DELETE * FROM T_DatiGenerali WHERE CODICEAZ='" & CodAzSql & "' AND NTESTATA=" & ntestata & "", True, False))
                Base.Execute(ConvSQL("DELETE * FROM T_DatiPagamento WHERE CODICEAZ='" & CodAzSql & "' AND NTESTATA=" & ntestata & "", True, False))
                Base.Execute(ConvSQL("DELETE * FROM T_TRASPORTO WHERE CODICEAZ='" & CodAzSql & "' AND NTESTATA=" & ntestata & "", True, False))


                ' Only received invoices have a FILECREATIACQ entry to remove.
                If r.Item("TIPORE") = "Ricevute" Then
                    Base.Execute(ConvSQL("DELETE * FROM FILECREATIACQ WHERE CODICEAZ='" & CodAzSql & "' AND NTESTATA=" & ntestata & "", True, False))

                End If


                Base.Close()
                Base.Open()

                ' Deleting the DataRowView drops the invoice from the bound grid. A failure here
                ' is ignored because the database rows have already been removed.
                Try
                    r.Delete()
                Catch ex As Exception

                End Try

            End If


        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "EliminaFatt", False)

        End Try


    End Sub

    ''' <summary>
    ''' Clicking the list calls StampaRiga(-1, False), except while StoSelezionando is true, which
    ''' suppresses it during selection.
    ''' </summary>
    Private Sub GridListaControl_Click(sender As Object, e As EventArgs) Handles GridListaControl.Click
        If StoSelezionando Then Exit Sub


        StampaRiga(-1, False)

    End Sub


    ''' <summary>
    ''' Clears NomeFileStampato whenever the module drop-down closes, so a file name recorded under
    ''' the previous module choice is dropped.
    ''' </summary>
    Private Sub cmbModulo_CloseUp(sender As Object, e As CloseUpEventArgs) Handles cmbModulo.CloseUp
        NomeFileStampato = ""

    End Sub

    ''' <summary>
    ''' Finds the attachment name in the first DS.Tables(4) row with the focused NTESTATA (column
    ''' 1), deserialises the invoice XML, and writes each matching attachment into the TEMP folder
    ''' before opening it.
    ''' </summary>
    Private Sub lblAllegatoLista_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAllegatoLista.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim Path As String
            Path = Environment.GetEnvironmentVariable("TEMP")
            Dim NomeAllegato As String = ""

            Dim r As DataRowView

            r = GridListaView.GetFocusedRow
            If r Is Nothing Then
                Me.Cursor = Cursors.Default
                Exit Sub
            End If

            Dim RigaIter() As DataRow
            ' Only the first matching row is used. With no match nothing is written and the cursor
            ' is simply reset.
            RigaIter = DS.Tables(4).Select("NTESTATA=" & r.Item("NTESTATA"))
            Dim NRow As DataRow
            If RigaIter.Length > 0 Then
                NRow = RigaIter(0)
                NomeAllegato = NRow.Item(1)
                Dim FileXml As String
                If System.IO.File.Exists(r.Item("NOMEFILEXML")) Then

                    Dim PercorsoFileXml As String = r.Item("NOMEFILEXML").ToString
                    Dim objStreamReader As New StreamReader(PercorsoFileXml)
                    Dim FatturaElX As FatturaElettronicaType
                    ' Finally closes the reader even when deserialisation throws; the exception
                    ' then reaches the outer Catch, which restores the cursor.
                    Try
                        Dim x As New System.Xml.Serialization.XmlSerializer(GetType(FatturaElettronicaType))

                        FatturaElX = x.Deserialize(objStreamReader)
                    Finally
                        objStreamReader.Close()
                    End Try

                    ' Only the first invoice body is searched for attachments.
                    Dim myBody As FatturaElettronicaBodyType = FatturaElX.FatturaElettronicaBody(0)
                    Dim MyAllegato As AllegatiType

                    Dim MyAllegati() As AllegatiType = myBody.Allegati
                    If Not MyAllegati Is Nothing Then
                        If MyAllegati.Count > 0 Then
                            Dim k As Integer
                            For k = 0 To MyAllegati.Count - 1
                                MyAllegato = MyAllegati(k)

                                If MyAllegato.NomeAttachment = NomeAllegato Then
                                    FileXml = MyAllegato.NomeAttachment
                                    ' After ControlloCaratteri, slashes, colons, backslashes and
                                    ' spaces are stripped so the name is a single file inside
                                    ' TEMP. If ControlloCaratteri left it unchanged, "doc 1/a.pdf"
                                    ' would become "doc1a.pdf".
                                    FileXml = ControlloCaratteri(FileXml, False)
                                    FileXml = Replace(FileXml, "/", "")
                                    FileXml = Replace(FileXml, ":", "")
                                    FileXml = Replace(FileXml, "\", "")

                                    FileXml = Replace(FileXml, " ", "")

                                    ' WriteAllBytes replaces any existing TEMP file of the same
                                    ' name, so reopening an attachment always shows the bytes
                                    ' stored in the XML.
                                    System.IO.File.WriteAllBytes(Path & "\" & FileXml, MyAllegato.Attachment)

                                    If File.Exists(Path & "\" & FileXml) Then
                                        ApriFile(Path & "\" & FileXml)
                                    End If


                                End If
                            Next
                        End If
                    End If

                Else
                    ' The cursor is reset before the message box so the wait cursor does not stay
                    ' on while the user reads it.
                    Me.Cursor = Cursors.Default

                    MsgBox("Il file " & r.Item("NOMEFILEXML") & " è stato rimosso", MsgBoxStyle.Information, "Controllo:")

                End If
            End If

            Me.Cursor = Cursors.Default


        Catch ex As Exception
            Me.Cursor = Cursors.Default
            GestioneErroreNet(0, ex.Message, "LBLALLEGATOLISTA", False)
        End Try
    End Sub


    ''' <summary>
    ''' This label and lblDetLista do the same thing: they expand the detail views of the focused
    ''' master row, and any error is ignored.
    ''' </summary>
    Private Sub lblContoLista_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblContoLista.Click
        Try

            GridListaView.ExpandMasterRow(GridListaView.FocusedRowHandle)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub lblDetLista_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDetLista.Click
        Try

            GridListaView.ExpandMasterRow(GridListaView.FocusedRowHandle)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only edits to the CONTO column of a line are handled. The row comes from RigoFocus, and an
    ''' absent row stops the handler before anything is saved.
    ''' </summary>
    Private Sub GridViewLinee_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles GridViewLinee.CellValueChanged
        Try
            Dim NomeColonna As String

            NomeColonna = e.Column.FieldName
            Select Case NomeColonna
                Case "CONTO"
                    Dim ContoArt As String = ""

                    Dim Descr As String = ""
                    Dim NRLinea As String = ""
                    Dim RigoCorrente = RigoFocus
                    If RigoCorrente Is Nothing Then
                        Exit Sub
                    End If

                    If Not IsNothing(RigoCorrente.Item("CONTO")) Then
                        ContoArt = RigoCorrente.Item("CONTO")
                    End If

                    If Not IsNothing(RigoCorrente.Item("NRLINEA")) Then
                        NRLinea = RigoCorrente.Item("NRLINEA")
                    End If


                    ' An empty account skips the lookup. Only the ENTERPRISE origin validates the
                    ' account; other origins save it unchecked.
                    If Len(ContoArt) > 0 Then
                        Dim ConFormatt As String = ""
                        Select Case PROGRAMMADIORIGINE
                            Case "ENTERPRISE"
                                ConFormatt = FormattaContoEnterprise(e.Value)

                                Dim MyDll As New clsRaccordoGestionali.RaccordoGestionali

                                ' The raccordo library is initialised with both connection strings
                                ' and the company code before the account description is
                                ' requested.
                                MyDll.InizializzaDll(basModulo.StrConnessione, basModulo.StrConnessioneTMP, CodAnaAzienda)
                                Descr = MyDll.DescrizioneContoEnterprise(ConFormatt)


                                MyDll = Nothing
                                ' An empty description means the account was not found. The user
                                ' is told, and CONTO is blanked in the bound row inside a
                                ' BeginEdit/EndEdit pair.
                                If Len(Descr) = 0 Then
                                    MsgBox("Conto inesistente", MsgBoxStyle.Information, "Controllo:")

                                    RigoCorrente.Row.BeginEdit()
                                    RigoCorrente.Row("CONTO") = ""

                                    RigoCorrente.Row.EndEdit()

                                End If


                        End Select


                    End If


                    ' The account captured in ContoArt is saved with the line number and row, and
                    ' the invoice number then goes to VerificaContoTestataDiversi.
                    Dim Ntestata As Long = RigoCorrente.Item("NTESTATA")
                    SalvaConto(Ntestata, ContoArt, NRLinea, RigoCorrente.Row)
                    VerificaContoTestataDiversi(Ntestata)


            End Select


        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "GridViewLinee_CellValueChanged", False)
        End Try
    End Sub

    ''' <summary>
    ''' Handles deductibility and account edits in the summary and detail grid. The invoice type
    ''' comes from the list's focused row, and the edited row comes from DettaglioFocus.
    ''' </summary>
    Private Sub GridViewRiepilogo_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles GridViewRiepilogo.CellValueChanged
        Try
            Dim DettaglioFocusa = DettaglioFocus

            Dim Rigafocusa As DataRowView

            Rigafocusa = GridListaView.GetFocusedRow
            If DettaglioFocusa Is Nothing Then
                Exit Sub
            End If
            Dim NomeColonna As String

            NomeColonna = e.Column.FieldName
            Select Case NomeColonna
                Case "DETRAIBILE"
                    ' Issued invoices always keep 100: if a user types 50 on an "Emesse" invoice,
                    ' the row is reset to 100 and nothing is saved.
                    If Rigafocusa.Item("TIPORE") = "Emesse" Then
                        DettaglioFocusa.Row.BeginEdit()
                        DettaglioFocusa.Row("DETRAIBILE") = 100
                        DettaglioFocusa.Row.EndEdit()
                        Exit Sub
                    End If

                    Try

                        ' A non-numeric entry such as "abc" is replaced by 100 without saving. An
                        ' empty value passes the check and is saved.
                        If Len(DettaglioFocusa.Item("DETRAIBILE")) > 0 Then
                            If Not IsNumeric(DettaglioFocusa.Item("DETRAIBILE")) Then
                                DettaglioFocusa.Row.BeginEdit()
                                DettaglioFocusa.Row("DETRAIBILE") = 100
                                DettaglioFocusa.Row.EndEdit()
                                Exit Sub

                            End If
                        End If
                    Catch ex As Exception

                    End Try


                    SalvaContoDett(DettaglioFocusa.Row, DettaglioFocusa.Item("RIGO"))
                    VerificaDetraibileTestataDiversi(DettaglioFocusa.Row)

            End Select

            NomeColonna = e.Column.FieldName
            Select Case NomeColonna
                ' CONTOARTICOLO is saved through SalvaConto with the detail row's invoice number
                ' and line number, the same routine the line grid uses.
                Case "CONTOARTICOLO"
                    Dim ContoArt As String = ""
                    Dim Descr As String = ""
                    Dim NRLinea As String = ""

                    If Not IsNothing(DettaglioFocusa.Item("CONTOARTICOLO")) Then
                        ContoArt = DettaglioFocusa.Item("CONTOARTICOLO")
                    End If

                    If Not IsNothing(DettaglioFocusa.Item("NRLINEA")) Then
                        NRLinea = DettaglioFocusa.Item("NRLINEA")
                    End If
                    SalvaConto(DettaglioFocusa.Item("NTESTATA"), ContoArt, NRLinea, DettaglioFocusa.Row)

                Case "CONTODETT", "DETRAIBILE"
                    SalvaContoDett(DettaglioFocusa.Row, DettaglioFocusa.Item("RIGO"))

                    VerificaDetraibileTestataDiversi(DettaglioFocusa.Row)

            End Select


        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "GridViewRiepilogo_CellValueChanged", False)
        End Try
    End Sub


End Class
