' Loads one goods-and-services invoice line from R_DATIBENISERVIZI into the row editor and stores
' per-rate summary data in the in-memory DTriepilogo table. CaricaRigo records the caller's
' header, row and option flags in form-level fields and fills the combos. It then copies the
' stored row into the controls with Caricamento raised, proposes a line number for new rows, loads
' the row's related data and, if asked, locks the editors. MemorizzaDatiRiepilogo keys summary
' rows by the rate text joined with the selected nature code, so each rate and nature pair holds
' one entry.
Imports ADODB
Imports DevExpress.XtraEditors


Partial Public Class frmFTRigheDEV
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Both queries are filtered by header number and CodAnaAzienda, with any quotes in the company
    ''' code doubled; the first query also filters by row number.
    ''' </summary>
    Public Sub CaricaRigo(ByVal Ntestatap As Long, ByVal Nrigop As Long, ByVal ForzaturaRigo As Boolean, ByVal ControlloAliquotaNormativaP As Boolean, ByVal DaJalvevio As Boolean, ByVal VTipoDoc As String)
        Dim Rs As ADODB.Recordset
        TipoDoc = VTipoDoc
        DisabilitaDaJalvevio = DaJalvevio
        ControlloAliquotaNormativa = ControlloAliquotaNormativaP
        Ntestata = Ntestatap
        NrigoPrincipale = Nrigop
        RiempiCombo()
        ForzaTotaleRigo = ForzaturaRigo
        ' The flag only switches the total box on; the lock applied when DaJalvevio is true can
        ' still disable it again.
        If ForzaTotaleRigo = True Then
            txtPREZZOTOTALE.Enabled = True
        End If
        Try
            Rs = New ADODB.Recordset
            Rs.Open("SELECT * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND NRIGO=" & NrigoPrincipale & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)

            If Rs.EOF = False Then
                ' Caricamento is True while stored values are copied into the controls and is
                ' reset once loading and locking finish.
                Caricamento = True
                txtNumeroLinea.Text = Rs.Fields("NUMEROLINEA").Value
                cmbTIPOCESSIONEPRESTAZIONE.EditValue = Rs.Fields("TIPOCESSIONEPRESTAZIONE").Value
                txtDESCRIZIONE.Text = Rs.Fields("DESCRIZIONE").Value
                txtPREZZOUNITARIO.Text = Rs.Fields("PREZZOUNITARIO").Value
                txtPREZZOTOTALE.Text = Rs.Fields("PREZZOTOTALE").Value
                Try
                    ' If formatting fails, the unformatted total read from the database stays in
                    ' the box.
                    txtPREZZOTOTALE.Text = FormattaPrezzoTotale(txtPREZZOTOTALE.Text)

                Catch ex As Exception

                End Try

                cmbNATURA.EditValue = Rs.Fields("NATURA").Value

                ' A null rate leaves the box's current text untouched instead of assigning DBNull
                ' to it.
                If Not IsDBNull(Rs.Fields("ALIQUOTAIVA").Value) Then
                    txtALIQUOTAIVA.Text = Rs.Fields("ALIQUOTAIVA").Value
                End If

                chkRITENUTA.Checked = False
                ' Appending an empty string turns DBNull into "", so a null field counts as not
                ' withheld; only the exact value SI checks the box.
                If Rs.Fields("RITENUTA").Value & "" = "SI" Then
                    chkRITENUTA.Checked = True
                End If
                txtRIFERIMENTOAMMINISTRAZIONE.Text = Rs.Fields("RIFERIMENTOAMMINISTRAZIONE").Value & ""
                txtQta.Text = Rs.Fields("QTA").Value & ""
                txtUM.Text = Rs.Fields("UM").Value & ""

                txtInizioPeriodo.Text = Rs.Fields("DATAINIZIOPERIODO").Value & ""
                txtFinePeriodo.Text = Rs.Fields("DATAFINEPERIODO").Value & ""
            End If
            Rs.Close()
            Rs = Nothing
            ' An empty line number means no stored row supplied one, so a number is proposed.
            If Len(txtNumeroLinea.Text) = 0 Then
                Rs = New ADODB.Recordset
                ' Sorted by NRIGO descending, the first record is the header's highest row, and
                ' its NUMEROLINEA plus one is proposed; for example, 4 gives 5. An empty or
                ' non-numeric value leaves the box empty, and a header with no rows starts at 1.
                Rs.Open("SELECT * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' ORDER BY NRIGO DESC", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                If Rs.EOF = False Then
                    If Len(Rs.Fields("NUMEROLINEA").Value) > 0 Then
                        If IsNumeric(Rs.Fields("NUMEROLINEA").Value) = True Then
                            txtNumeroLinea.Text = CDec(Rs.Fields("NUMEROLINEA").Value) + 1
                        End If
                    End If
                Else
                    txtNumeroLinea.Text = "1"
                End If
                Rs.Close()
                Rs = Nothing
            End If

            CaricaR_Articolifornitore()
            CaricaR_ScontiMaggiorazione()
            CaricaR_altriDatiGestionali()
            ' The related data above is loaded either way; only the main fields and UiGroupBox3
            ' become read-only.
            If DisabilitaDaJalvevio = True Then
                txtNumeroLinea.Enabled = False
                cmbTIPOCESSIONEPRESTAZIONE.Enabled = False
                txtDESCRIZIONE.Enabled = False
                txtQta.Enabled = False
                txtUM.Enabled = False
                txtPREZZOUNITARIO.Enabled = False
                txtPREZZOTOTALE.Enabled = False
                txtALIQUOTAIVA.Enabled = False
                chkRITENUTA.Enabled = False
                cmbNATURA.Enabled = False
                txtSpeseAccessorieDR.Enabled = False
                UiGroupBox3.Enabled = False
            End If
            Caricamento = False
        Catch ex As Exception
            ' Depending on where the error occurred, the recordset may be Nothing or already
            ' closed, so it is closed only if it is still open.
            If Rs IsNot Nothing AndAlso Rs.State <> ObjectStateEnum.adStateClosed Then
                Rs.Close()
            End If
            Rs = Nothing
            GestioneErroreNet(0, ex.Message, "RIGO", False)
        End Try
    End Sub



    Private Sub MemorizzaDatiRiepilogo()
        Try
            Dim Stringa As String
            Stringa = ""
            ' The nature code is appended to the rate only when the nature combo shows text; for
            ' example, rate 10 with no nature gives the key 10.
            If Len(cmbNATURA.Text) > 0 Then
                Stringa = cmbNATURA.EditValue
            End If
            Dim rcx() As DataRow
            rcx = DTriepilogo.Select("ALIQUOTAIVA='" & txtALIQUOTAIVA.Text & Stringa & "'")
            Dim Rx As DataRow
            ' A row already holding this key is overwritten with the current accessory expenses
            ' and normative reference; otherwise a new row is added, so each key has a single row.
            If rcx.Length > 0 Then
                Rx = rcx(0)
                Rx.BeginEdit()
                Rx.Item("ALIQUOTAIVA") = txtALIQUOTAIVA.Text & Stringa
                Rx.Item("SPESEACCESSORIE") = txtSpeseAccessorieDR.Text
                Rx.Item("RIFERIMENTONORMATIVO") = txtRiferimentoNormativoDR.Text
                Rx.EndEdit()
            Else
                Rx = DTriepilogo.NewRow
                Rx.BeginEdit()
                Rx.Item("ALIQUOTAIVA") = txtALIQUOTAIVA.Text & Stringa
                Rx.Item("SPESEACCESSORIE") = txtSpeseAccessorieDR.Text
                Rx.Item("RIFERIMENTONORMATIVO") = txtRiferimentoNormativoDR.Text
                Rx.EndEdit()
                DTriepilogo.Rows.Add(Rx)
            End If
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "MemorizzaDatiRiepilogo", False)
        End Try
    End Sub
End Class
