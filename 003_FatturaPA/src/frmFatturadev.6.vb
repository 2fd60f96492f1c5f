' Fills payment rows and rebuilds the VAT summary grid of the invoice form. ControlloPagamento
' copies bank and payee details into a payment row from the newest stored payment with the same
' office code, company and condition. It also fills an empty amount through
' CalcolaImportoPagamento. CalcolaImportoPagamento and CalcolaImportoTOTPagamento both take the
' document total, or the summary's taxable sum when cmbSP is "S", subtract withholdings, and
' compare the result with what the payment rows already hold. CaricaCastelletto rebuilds the
' summary from the stored lines plus grCassapView. The Caricamento and chkForzatura flags stop all
' of this, so rows edited by hand are not overwritten.
#Region "Option/Import"
Option Explicit On
Imports System.Drawing
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Repository

Imports cFrontOffice
Imports ADODB
Imports AssemblyInfo.clsAssembly.Targa
Imports System.Runtime.InteropServices
Imports System.ServiceModel
Imports System.ServiceModel.Configuration
Imports DevExpress.DataProcessing.InMemoryDataProcessor
Imports System.Security.Cryptography
Imports System.Windows.Forms.Design
Imports DevExpress.XtraRichEdit.API.Word
Imports DevExpress.XtraEditors
Imports DevExpress.Utils.Menu
Imports Licenza
#End Region
Partial Public Class frmFatturadev
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Works on the payment grid row at IndiceRiga. The key is the first word of CondizionePag, and
    ''' nothing happens unless the office code field is filled and the grid has rows.
    ''' </summary>
    Private Sub ControlloPagamento(ByVal CondizionePag As String, IndiceRiga As Integer)
        Dim Obody As String
        Dim ORs As ADODB.Recordset
        Dim sSQL As String = ""
        Dim ODr As DataRowView = Nothing
        Dim Dr As DataRow = Nothing
        Try
            ORs = New ADODB.Recordset
            If Len(txtCodiceUffAmm.Text) > 0 And gridPagamentoView.RowCount > 0 Then
                Dim CondPag As String = ""
                Dim PosCond As Short

                ODr = DirectCast(gridPagamentoView.GetRow(IndiceRiga), DataRowView)
                If ODr Is Nothing Then Exit Sub
                Dr = ODr.Row

                ' OrElse skips Len when the value is DBNull. Only an empty amount gets a computed
                ' value, so an amount typed by the user is kept.
                If IsDBNull(Dr.Item("IMPORTOPAG")) = True OrElse Len(Dr.Item("IMPORTOPAG")) = 0 Then
                    Dr.BeginEdit()
                    Dr.Item("IMPORTOPAG") = CalcolaImportoPagamento()
                    Dr.EndEdit()

                End If
                ''Se esiste la condizione dove viene inserito lo spazio 
                PosCond = InStr(1, CondizionePag, " ")
                If PosCond > 0 Then
                    CondPag = Trim$(Mid$(CondizionePag, 1, (PosCond - 1)))

                End If
                If Len(CondPag) = 0 Then Exit Sub

                ORs = New ADODB.Recordset
                ' TOP 1 with ORDER BY NTESTATA DESC picks the most recent header that matches
                ' office code, company and condition. Single quotes are doubled so values
                ' containing apostrophes do not break the SQL string.
                sSQL = "SELECT TOP 1 T_DatiPagamento.*, T_Cessionario.CODICEDESTINATARIOPA FROM T_Cessionario INNER JOIN T_DatiPagamento ON (T_Cessionario.CODICEAZ = T_DatiPagamento.CODICEAZ) AND (T_Cessionario.NTESTATA = T_DatiPagamento.NTESTATA) WHERE CODICEDESTINATARIOPA='" & Replace(txtCodiceUffAmm.Text, "'", "''") & "' AND T_DatiPagamento.CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND CONDIZIONIPAGAMENTO='" & Replace(CondPag, "'", "''") & "' ORDER BY T_DatiPagamento.NTESTATA DESC"
                ORs.Open(sSQL, Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)


                ' When no earlier payment matches, the row keeps its current details and only the
                ' amount fill above has taken effect.
                If Not ORs.EOF Then
                    Dr.BeginEdit()
                    Dr.Item("BENEFICIARIO") = ORs.Fields("BENEFICIARIO").Value
                    Dr.Item("MODALITAPAGAMENTO") = ORs.Fields("MODALITAPAGAMENTO").Value
                    Dr.Item("CODUFFPOSTALE") = ORs.Fields("CODUFFPOSTALE").Value
                    Dr.Item("COGNOMEQ") = ORs.Fields("COGNOMEQ").Value
                    Dr.Item("nomeq") = ORs.Fields("nomeq").Value
                    Dr.Item("CFQ") = ORs.Fields("CFQ").Value
                    Dr.Item("TITOLOQ") = ORs.Fields("TITOLOQ").Value
                    Dr.Item("ISTITUTOFINANZIARIO") = ORs.Fields("ISTITUTOFINANZIARIO").Value
                    Dr.Item("IBAN") = ORs.Fields("IBAN").Value
                    Dr.Item("ABI") = ORs.Fields("ABI").Value
                    Dr.Item("CAB") = ORs.Fields("CAB").Value
                    Dr.Item("BIC") = ORs.Fields("BIC").Value
                    Dr.Item("CODICEPAGAMENTO") = ORs.Fields("CODICEPAGAMENTO").Value
                    Dr.EndEdit()
                End If
                ORs.Close()
                ORs = Nothing
                ' The row was changed through its DataRow, so the grid is refreshed to show the
                ' copied values.
                GridPagamentoControl.RefreshDataSource()
            End If
        Catch ex As System.Exception
            ' Errors are reported through GestioneErroreNet and not rethrown, so the caller
            ' carries on with a partly filled row.
            GestioneErroreNet(0, ex.Message, "ControlloPagamento", False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the amount still to be paid as text with two decimals, or "" while loading, under
    ''' manual override, or when nothing remains. For example, total 1000, withholding 200, no line
    ''' withholding and 300 in existing rows gives 500, returned as "500.00".
    ''' </summary>
    Private Function CalcolaImportoPagamento() As String
        Dim Resto As Decimal
        Dim Ris As String = ""
        Dim ImportoTotDoc As Decimal

        Try
            If Caricamento Then GoTo End_Function
            If chkForzatura.Checked = True Then GoTo End_Function
            Dim RTotPag As Decimal = 0
            Dim AnticipoTotale As Boolean = False
            Dim drR As DataRowView
            ' Sums column 6 of every payment row, skipping null, empty or non-numeric cells.
            For i As Integer = 0 To gridPagamentoView.RowCount - 1
                drR = DirectCast(gridPagamentoView.GetRow(i), DataRowView)
                If IsDBNull(drR(6)) = False Then
                    If Len(drR(6)) > 0 Then
                        If IsNumeric(drR(6)) Then RTotPag = RTotPag + CDec(drR(6))
                    End If
                End If
            Next
            ' An empty or non-numeric total leaves ImportoTotDoc at 0, so the result is "".
            If Len(txtIMPORTOTOTALEDOCUMENTO.Text) > 0 Then
                If IsNumeric(txtIMPORTOTOTALEDOCUMENTO.Text) Then
                    ImportoTotDoc = CDec(txtIMPORTOTOTALEDOCUMENTO.Text)
                    ''19.02.2019

                    If cmbSP.EditValue = "S" Then
                        AnticipoTotale = True
                    End If
                    ' With cmbSP set to "S", the typed total is replaced by the sum of column 4 of
                    ' the summary grid, which is the taxable amount in the table CaricaCastelletto
                    ' builds.
                    If AnticipoTotale = True Then
                        ImportoTotDoc = 0
                        For i As Integer = 0 To grRiepilogobsView.RowCount - 1
                            drR = DirectCast(grRiepilogobsView.GetRow(i), DataRowView)
                            If IsDBNull(drR(4)) = False Then
                                If Len(drR(4)) > 0 Then
                                    If IsNumeric(drR(4)) Then ImportoTotDoc = ImportoTotDoc + CDec(drR(4))
                                End If
                            End If
                        Next

                    End If
                    If Len(txtIMPORTORITENUTA.Text) > 0 Then
                        If IsNumeric(txtIMPORTORITENUTA.Text) Then
                            ImportoTotDoc = ImportoTotDoc - CDec(txtIMPORTORITENUTA.Text)
                        End If
                    End If
                    ' Line-level withholding from ImportoRitenutaRighe is subtracted after the
                    ' header withholding.
                    ImportoTotDoc = ImportoTotDoc - ImportoRitenutaRighe() ''08.02.2021

                End If
            End If

            ' Existing payments are subtracted only from a positive total, and a zero or negative
            ' remainder yields "" instead of a negative amount.
            If ImportoTotDoc > 0 Then ImportoTotDoc = ImportoTotDoc - RTotPag
            If ImportoTotDoc > 0 Then Ris = FormatNumber(ImportoTotDoc, 2)

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "CalcolaImportoPagamento", False)
        End Try
End_Function:
        Return Ris
    End Function

    ''' <summary>
    ''' Returns the document total after withholdings minus the sum of column 17 of the payment
    ''' rows. Unlike CalcolaImportoPagamento, it ignores Caricamento and can return zero or a
    ''' negative number. For example, total 1000 with rows of 600 and 400 returns 0, while rows
    ''' totalling 1100 return -100.
    ''' </summary>
    Private Function CalcolaImportoTOTPagamento() As Decimal
        Dim ImportoTotDoc As Decimal
        Dim ImportoTotDocRes As Decimal = 0

        Try
            Dim AnticipoTotale As Boolean = False
            Dim RTotPagTot As Decimal = 0

            ' Under manual override the result is 0 without any calculation.
            If chkForzatura.Checked = True Then GoTo End_Function
            If Len(txtIMPORTOTOTALEDOCUMENTO.Text) > 0 Then
                Dim ODr As DataRowView
                Dim Dr As DataRow = Nothing
                If IsNumeric(txtIMPORTOTOTALEDOCUMENTO.Text) Then
                    ImportoTotDoc = CDec(txtIMPORTOTOTALEDOCUMENTO.Text)
                    If IsNumeric(txtIMPORTOTOTALEDOCUMENTO.Text) Then
                        ImportoTotDoc = CDec(txtIMPORTOTOTALEDOCUMENTO.Text)
                        ''19.02.2019

                        If cmbSP.EditValue = "S" Then
                            AnticipoTotale = True
                        End If
                        If AnticipoTotale = True Then
                            ImportoTotDoc = 0
                            For i As Integer = 0 To grRiepilogobsView.RowCount - 1
                                ODr = DirectCast(grRiepilogobsView.GetRow(i), DataRowView)
                                Dr = DirectCast(ODr.Row, DataRow)
                                If Len(Dr.Item(4)) > 0 Then
                                    If IsNumeric(Dr(4)) Then ImportoTotDoc = ImportoTotDoc + CDec(Dr(4))
                                End If
                            Next

                        End If
                        If Len(txtIMPORTORITENUTA.Text) > 0 Then
                            If IsNumeric(txtIMPORTORITENUTA.Text) Then
                                ImportoTotDoc = ImportoTotDoc - CDec(txtIMPORTORITENUTA.Text)
                            End If
                        End If
                        ImportoTotDoc = ImportoTotDoc - ImportoRitenutaRighe()  ''08.02.2021

                    End If
                End If

                ' Payment rows are summed only inside the non-empty-total branch, so an empty
                ' total field makes the result 0.
                For i As Integer = 0 To gridPagamentoView.RowCount - 1
                    ODr = DirectCast(gridPagamentoView.GetRow(i), DataRowView)
                    Dr = DirectCast(ODr.Row, DataRow)
                    If IsDBNull(Dr.Item(17)) = False Then
                        If Len(Dr.Item(17)) > 0 Then
                            If IsNumeric(Dr.Item(17)) Then RTotPagTot = RTotPagTot + CDec(Dr.Item(17))

                        End If
                    End If
                Next
            End If
            ' FormatNumber rounds to two decimals and returns a string, which is converted back to
            ' Decimal on assignment.
            ImportoTotDocRes = FormatNumber(ImportoTotDoc - RTotPagTot, 2)

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "CalcolaImportoTOTPagamento", False)
        End Try
End_Function:
        Return ImportoTotDocRes
    End Function
    ''' <summary>
    ''' Rebuilds the VAT summary table from the saved goods and service lines of the current header
    ''' and company. Lines are grouped by rate, or by NATURA when the rate is zero. Extra rows come
    ''' from grCassapView, and tax is then computed per row. The grid is bound to the new table at
    ''' the end.
    ''' </summary>
    Private Sub CaricaCastelletto()

        Dim ORs As ADODB.Recordset
        Dim nC As Integer
        Dim Percentuale As Decimal
        Dim ImportoIVA As Decimal
        Dim ImportoIVALIRE As Decimal
        Dim Arrotondamentolire As Decimal
        Dim TotaleRiepilogo As Decimal
        Dim RTotPag As Decimal
        Dim ImpTotaleImponibileANT As Decimal
        Dim TotaleImposta As Decimal
        Dim Aliquota As String
        Dim Pos As Short

        Try
            If Caricamento Then Exit Sub
            If chkForzatura.Checked = True Then Exit Sub
            ' When a value is set in PROGRAMMADIORIGINE, the rebuild runs only if
            ' ApriFormInvioTD16 is true.
            If Len(PROGRAMMADIORIGINE) > 0 Then
                If ApriFormInvioTD16 = False Then Exit Sub
            End If
            ' Unbinding first lets the grid drop the old DataSet before the new one is attached at
            ' the end.
            grRiepilogobsControl.DataSource = Nothing
            ORs = New ADODB.Recordset
            Dim sSQL As String
            RTotPag = 0
            Arrotondamentolire = 0
            TotaleRiepilogo = 0
            DataSetRiepilogo = New DataSet

            Dim OrsR As ADODB.Recordset
            OrsR = New ADODB.Recordset
            sSQL = "SELECT *  FROM R_DATIBENISERVIZI WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'"
            ORs.Open(sSQL, Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)

            ' This query is used only for its column list. The summary columns come in this order:
            ' 0 rate, 1 nature, 2 accessory costs, 3 rounding, 4 taxable, 5 tax, 6 VAT due-date
            ' type, 7 legal reference and 8 description. The numeric indices below depend on this
            ' order.
            sSQL = "SELECT ALIQUOTAIVA, NATURA, SPESEACCESSORIE, ARROTONDAMENTO, IMPONIBILEIMPORTO, IMPOSTA, ESIGIBILITAIVA, RIFERIMENTONORMATIVO, descrizione " & _
                         " FROM R_DATIRIEPILOGO WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'"
            OrsR.Open(sSQL, Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)

            Dim TRiepilogo As New DataTable("R_DATIBENISERVIZI")

            Dim iInt As Integer
            For nC = 0 To OrsR.Fields.Count - 1
                ' Every column is typed String, so amounts are stored as text and converted with
                ' CDec whenever they are summed.
                TRiepilogo.Columns.Add(OrsR.Fields(nC).Name, System.Type.GetType("System.String"))

            Next
            OrsR.Close()
            OrsR = Nothing

            Dim rowR() As DataRow
            Dim Dr As DataRow
            Dim DRC As DataRow
            Dim DRV As DataRowView
            While ORs.EOF = False
                ' A zero rate groups lines by NATURA, and any other rate groups them by rate. Two
                ' lines at rate 22 with 100 and 50 become one row with taxable 150.
                If CDec(ORs.Fields("ALIQUOTAIVA").Value) = 0 Then
                    rowR = TRiepilogo.Select("NATURA='" & ORs.Fields("NATURA").Value & "'")
                    If rowR.Length > 0 Then
                        DRC = CType(rowR(0), DataRow)
                    Else
                        DRC = Nothing
                    End If

                Else
                    rowR = TRiepilogo.Select("ALIQUOTAIVA='" & ORs.Fields("ALIQUOTAIVA").Value & "'")
                    If rowR.Length > 0 Then
                        DRC = CType(rowR(0), DataRow)
                    Else
                        DRC = Nothing
                    End If

                End If
                ' The first line of a group creates its row with zero costs and tax. Later lines
                ' of the group only add their PREZZOTOTALE to column 4.
                If DRC Is Nothing Then
                    DRC = TRiepilogo.Rows.Add()
                    DRC.BeginEdit()
                    DRC(0) = ORs.Fields("ALIQUOTAIVA").Value
                    DRC(1) = ORs.Fields("NATURA").Value
                    DRC(2) = "0"
                    DRC(3) = "0"
                    DRC(4) = CDec(ORs.Fields("PREZZOTOTALE").Value)
                    DRC(5) = "0"
                    DRC(6) = ""
                    DRC(7) = ""
                    ' Accessory costs and legal reference are copied from basModulo.DTriepilogo.
                    ' The lookup value is the rate and the nature joined into one string.
                    rowR = basModulo.DTriepilogo.Select("ALIQUOTAIVA='" & DRC(0) & ORs.Fields("NATURA").Value & "'")
                    If rowR.Length > 0 Then
                        Dr = CType(rowR(0), DataRow)
                        If Len(Dr("SPESEACCESSORIE")) > 0 Then DRC(2) = Dr("SPESEACCESSORIE")
                        DRC(7) = Dr("RIFERIMENTONORMATIVO")
                    End If
                    ' The nature is also written into the description column.
                    DRC(8) = ORs.Fields("NATURA").Value
                    DRC.EndEdit()
                Else
                    DRC.BeginEdit()
                    DRC(4) = CDec(DRC(4)) + CDec(ORs.Fields("PREZZOTOTALE").Value)
                    DRC.EndEdit()

                End If

                ORs.MoveNext()
            End While
            ORs.Close()
            ORs = Nothing
            grRiepilogobsControl.Update()
            grCassapControl.Update()

            ' For each grCassapView row, column 4 is rounded to two decimals in place. Column 6
            ' supplies the text used as nature for the summary row.
            For nC = 0 To grCassapView.RowCount - 1
                DRV = CType(grCassapView.GetRow(nC), DataRowView)
                Dr = DRV.Row
                Dr.BeginEdit()
                If IsDBNull(Dr(4)) = False Then
                    If IsNumeric(Dr(4)) Then
                        Dr(4) = FormatNumber(Dr(4), 2)
                    End If
                End If
                Dr.EndEdit()
                Aliquota = ""
                If IsDBNull(Dr(6)) = False Then
                    Aliquota = CStr(Dr(6))
                End If
                Dim DrN As DataRow = Nothing
                If IsDBNull(Dr(4)) = False Then
                    If DrN Is Nothing Then
                        If IsDBNull(Dr(2)) = False Then
                            If Len(Dr(2)) > 0 Then
                                If IsNumeric(Dr(2)) Then
                                    ' A summary row is added only when column 2 is numeric and
                                    ' column 3 is non-empty. Each qualifying row gets its own
                                    ' summary row, with rate from column 4 and taxable from column
                                    ' 2, and is not merged with goods rows of the same rate.
                                    If Len(Dr(3)) > 0 Then
                                        DrN = TRiepilogo.Rows.Add()
                                        DrN.BeginEdit()
                                        DrN(0) = Dr(4)
                                        DrN(1) = Aliquota
                                        DrN(2) = "0"
                                        DrN(3) = "0"
                                        DrN(4) = CDec(Dr(2))
                                        DrN(5) = "0"
                                        DrN(6) = ""
                                        DrN(7) = ""
                                        Dim Aliquota1 As String = ""
                                        If Len(Aliquota) > 0 Then
                                            ' Only the first word is kept: "AB rest" becomes "AB".
                                            ' The space is included by Mid and then removed by
                                            ' Trim.
                                            Pos = InStr(1, Aliquota, " ")
                                            If Pos > 0 Then
                                                Aliquota1 = Trim$(Mid$(Aliquota, 1, (Pos)))
                                            Else
                                                Aliquota1 = Aliquota
                                            End If
                                        End If
                                        DrN(1) = Aliquota1
                                        DrN(8) = Aliquota1

                                        DrN.EndEdit()

                                    End If
                                End If
                            End If
                        End If
                    Else
                        If IsDBNull(DrN(3)) = False Then
                            If Len(DrN(3)) > 0 Then
                                If IsNumeric(DrN(3)) Then

                                    DrN.BeginEdit()
                                    DrN(4) = CDec(DrN(4)) + CDec(Dr(2))
                                    DrN.EndEdit()
                                End If
                            End If
                        End If
                    End If
                End If
            Next


            ' Tax is taxable × rate / 100. For example, 150 × 22 / 100 gives 33, stored as
            ' "33.00". Rows with a non-numeric rate or taxable keep tax "0".
            For nC = 0 To TRiepilogo.Rows.Count - 1
                Dr = TRiepilogo.Rows(nC)
                If Len(Dr(4)) > 0 And Len(Dr(0)) > 0 Then
                    If IsNumeric(Dr(4)) Then
                        If IsNumeric(Dr(0)) Then
                            Percentuale = (CDec(Dr(4)) * CDec(Dr(0))) / 100
                            Dr.BeginEdit()
                            ' FormatNumber follows the current culture and adds group separators,
                            ' so large amounts are stored as text such as "1,234.50" in an English
                            ' culture.
                            Dr(5) = FormatNumber(Percentuale, 2)
                            Dr(4) = FormatNumber(Dr(4), 2)
                            Dr.EndEdit()
                        End If
                    End If
                End If

            Next

            DataSetRiepilogo.Tables.Add(TRiepilogo)

            ' The DataMember must match the table name given when TRiepilogo was created, or the
            ' grid shows nothing.
            grRiepilogobsControl.DataMember = "R_DATIBENISERVIZI"
            grRiepilogobsControl.DataSource = DataSetRiepilogo
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "CaricaCastelletto", False)
        End Try
    End Sub


    ''' <summary>
    ''' Checking the box hands the summary, the total and the withholding to the user, and the
    ''' calculation methods above then stop recomputing. Unchecking locks them again and rebuilds
    ''' everything.
    ''' </summary>
    Private Sub chkForzatura_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkForzatura.CheckedChanged
        If chkForzatura.Checked = True Then ''21.02.2024
            grRiepilogobsView.OptionsBehavior.Editable = True
            cmdInserisciDR.Enabled = True
            cmdEliminaDR.Enabled = True
            chkForzatura.BackColor = Color.OrangeRed
            txtIMPORTORITENUTA.Enabled = True
            txtIMPORTOTOTALEDOCUMENTO.Enabled = True
            grRiepilogobsView.Columns(2).Visible = True
        Else
            grRiepilogobsView.OptionsBehavior.Editable = False
            cmdInserisciDR.Enabled = False
            cmdEliminaDR.Enabled = False
            txtIMPORTORITENUTA.Enabled = False
            txtIMPORTOTOTALEDOCUMENTO.Enabled = False
            grRiepilogobsView.Columns(2).Visible = False
            chkForzatura.BackColor = Color.Transparent
            ' The rebuild binds a fresh table from the database, so summary rows edited or
            ' inserted by hand while the box was checked are discarded. The summary is rebuilt
            ' before the document total is recalculated.
            CaricaCastelletto()
            CalcolaImportoTotaleDocumento()

        End If
    End Sub

End Class
