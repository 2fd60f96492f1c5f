' frmFatturadev: opening, saving and closing the invoice, the lines and the handlers of the
' controls that no other file of the form joins.
Imports DevExpress.XtraEditors.Controls

Partial Public Class frmFatturadev
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>True once the invoice has its T_DatiGenerali row (read at Load or written by Salva).</summary>
    Private Esistente As Boolean

    ' Header and party fields: column of the table, control of the form.
    Private Function CampiDatiGenerali() As Object(,)
        ' Column 0 of each row is the field name and column 1 the control that holds it.
        ' CaricaTestata reads this array through Imposta, and Salva writes it through SalvaCampi
        ' and Valore. A name that is missing from T_DATIGENERALI makes rs.Fields raise an error in
        ' both directions. The array is built anew on each call, from the controls as they stand.
        Return {{"TIPODOC", cmbTipoDoc}, {"DIVISA", cmbDivisa}, {"NUMERO", txtNUMERO}, {"TIPORITENUTA", cmbTipoRitenuta},
                {"IMPORTORITENUTA", txtIMPORTORITENUTA}, {"ALIQUOTARITENUTA", txtALIQUOTARITENUTA}, {"CAUSALEPAGAMENTO", cmbCAUSALEPAGAMENTO},
                {"NUMEROBOLLO", txtNUMEROBOLLO}, {"IMPORTOBOLLO", txtIMPORTOBOLLO}, {"IMPORTOTOTALEDOCUMENTO", txtIMPORTOTOTALEDOCUMENTO},
                {"ARROTONDAMENTO", txtARROTONDAMENTO}, {"NORMADIRIFERIMENTO", txtRIFERIMENTONORMATIVO},
                {"RIFERIMENTOFASE1", txtSal1}, {"RIFERIMENTOFASE2", txtSal2}, {"RIFERIMENTOFASE3", txtSal3},
                {"RIFERIMENTOFASE4", txtSal4}, {"RIFERIMENTOFASE5", txtSal5}, {"RIFERIMENTOFASE6", txtSal6},
                {"VEICOLODATA", txtVEICOLODATA}, {"VEICOLOTOTALEPERCORSO", txtVEICOLOTOTALEPERCORSO},
                {"NUMEROFATTURAPRINCIPALE", txtNUMEROFATTURAPRINCIPALE}, {"DATAFATTURAPRINCIPALE", txtDATAFATTURAPRINCIPALE},
                {"NUMEROFR", txtNfattRett}, {"DATAFR", txtDataFattRett}, {"ELEMENTIRETTIFICATI", txtElRett}}
    End Function

    Private Function CampiCessionario() As Object(,)
        ' Same two-column shape as CampiDatiGenerali, mapped onto T_CESSIONARIO. Each name must
        ' exist as a column of that table, or reading and saving fail on it.
        Return {{"RAGIONESOCIALE", txtRAGIONESOCIALE}, {"NOME", txtNome}, {"COGNOME", txtCognome}, {"PARTITAIVA", txtPARTITAIVA},
                {"CODICEFISCALE", txtCODICEFISCALE}, {"INDIRIZZO", txtINDIRIZZO}, {"NUMEROCIVICO", txtNUMEROCIVICO}, {"COMUNE", txtCOMUNE},
                {"CAP", txtCAP}, {"PROVINCIA", txtPROVINCIA}, {"NAZIONE", txtNAZIONE}, {"CODICEDESTINATARIOPA", txtCodiceUffAmm},
                {"CODEORI", txtCODEORI}, {"PEC", TXTPec}, {"RIFERIMENTOAMMINISTRAZIONE", txtRIFERIMENTOAMMINISTRAZIONE},
                {"TITOLOSE", txtTITOLOSE}, {"RAGIONESOCIALESE", txtRAGIONESOCIALESE}, {"NOMESE", txtNOMESE}, {"COGNOMESE", txtCOGNOMESE},
                {"PARTITAIVASE", txtPARTITAIVASE}, {"CODICEFISCALESE", txtCODICEFISCALESE}, {"NAZIONESE", txtNAZIONESE},
                {"CODEORISE", txtCODEORISE}, {"TIPOSOGG", cmbTipoSogg},
                {"INDIRIZZOSTABILE", txtINDIRIZZOSTABILE}, {"NUMEROCIVICOSTABILE", txtNUMEROCIVICOSTABILE}, {"CAPSTABILE", txtCAPSTABILE},
                {"COMUNESTABILE", txtCOMUNESTABILE}, {"PROVINCIASTABILE", txtPROVINCIASTABILE}, {"NAZIONESTABILE", txtNAZIONESTABILE},
                {"NAZIONERF", txtNAZIONERF}, {"PARTITAIVARF", txtPARTITAIVARF}, {"RAGIONESOCIALERF", txtRAGIONESOCIALERF},
                {"NOMERF", txtNOMERF}, {"COGNOMERF", txtCOGNOMERF}}
    End Function

    Private Function CampiTrasporto() As Object(,)
        ' Mapped onto T_TRASPORTO. Salva also scans these controls to decide whether the invoice
        ' has a transport row at all.
        Return {{"TITOLOVETTORE", txtTITOLOVettore}, {"RAGIONEOSCIALEVETTORE", txtRagioneSocialeVettore}, {"NOMEVETTORE", txtNOMEVettore},
                {"COGNOMEVETTORE", txtCOGNOMEVettore}, {"PARTITAIVAVETTORE", txtpartitaIVAVettore}, {"CODICEFISCALEVETTORE", txtCodiceFiscaleVettore},
                {"NAZIONEVETTORE", txtStatoVettore}, {"CODEORIVETTORE", txtEoriVettore}, {"NUMEROLICENZAGUIDA", txtNumeroLicenzaGuida},
                {"MEZZOTRASPORTO", txtMezzoTrasporto}, {"CAUSALETRASPORTO", txtCausaleTrasporto}, {"NUMEROCOLLI", txtNUMEROCOLLI},
                {"DESCRIZIONE", txtDescrizione}, {"UMP", txtUMP}, {"PESOLORDO", txtPesoLordo}, {"PESONETTO", txtPesoNetto},
                {"DATARITIRO", txtDATARITIRO}, {"ORARITIRO", txtOraRitiro}, {"DATAINIZIOTRASPORTO", txtDATAINIZIOTRASPORTO},
                {"TIPORESA", cmbTipoResa}, {"INDIRIZZORESA", txtIndirizzoResa}, {"NUMEROCIVICORESA", txtNumeroResa},
                {"COMUNERESA", txtComuneResa}, {"CAPRESA", txtCAPResa}, {"PROVINCIARESA", txtProvResa}, {"NAZIONERESA", txtStatoResa},
                {"DATACONSEGNA", txtDATACONSEGNA}, {"ORACONSEGNA", txtOraConsegna}}
    End Function

    ' Causale is kept in CAUSALE, CAUSALE1 ... CAUSALE9, 200 characters each.
    Private Shared ReadOnly ColonneCausale As String() = {"CAUSALE", "CAUSALE1", "CAUSALE2", "CAUSALE3", "CAUSALE4", "CAUSALE5", "CAUSALE6", "CAUSALE7", "CAUSALE8", "CAUSALE9"}

    Private Shared Function Valore(c As Object) As String
        ' A ResourcesComboBoxControl is read through its EditValue, with Nothing becoming "".
        ' Every other control is read through Text, resolved at run time because c is declared as
        ' Object.
        If TypeOf c Is DevExpress.XtraScheduler.UI.ResourcesComboBoxControl Then Return If(c.EditValue Is Nothing, "", CStr(c.EditValue))
        Return c.Text
    End Function

    Private Shared Sub Imposta(c As Object, v As Object)
        ' DBNull and Nothing both become "". A field that is null in the database therefore clears
        ' the control instead of leaving its previous content.
        Dim s As String = If(IsDBNull(v) OrElse v Is Nothing, "", CStr(v))
        If TypeOf c Is DevExpress.XtraScheduler.UI.ResourcesComboBoxControl Then
            c.EditValue = s
        Else
            c.Text = s
        End If
    End Sub

    ''' <summary>Opens table Tabella for this invoice and company (parameters), for reading or writing.</summary>
    Private Function ApriTabella(Tabella As String, Scrittura As Boolean) As ADODB.Recordset
        ' The table name is concatenated into the SQL, and the key goes in as positional "?"
        ' parameters. They must be appended in the same order as the placeholders: NTESTATA first,
        ' then CODICEAZ.
        Dim cmd As New ADODB.Command With {.ActiveConnection = Base, .CommandText = "SELECT * FROM " & Tabella & " WHERE NTESTATA=? AND CODICEAZ=?"}
        cmd.Parameters.Append(cmd.CreateParameter("NTESTATA", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, NTestata))
        cmd.Parameters.Append(cmd.CreateParameter("CODICEAZ", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 6, CodAnaAzienda))
        Dim rs As New ADODB.Recordset
        ' Writing opens with optimistic locking so that callers can AddNew and Update. Reading
        ' opens read-only.
        rs.Open(cmd, Base, ADODB.CursorTypeEnum.adOpenKeyset, If(Scrittura, ADODB.LockTypeEnum.adLockOptimistic, ADODB.LockTypeEnum.adLockReadOnly))
        Return rs
    End Function

    Private Sub frmFatturadev_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Caricamento stays True for the whole load so that handlers checking it, such as
        ' TrovaUltimoNrLibero, do nothing while fields are being filled.
        Try
            Caricamento = True
            DTriepilogo.Clear()
            ' Combos are filled before CaricaTestata, so the values it sets can find their items.
            ' The date defaults to today and is replaced by the stored one when the header exists.
            RiempiCombo()
            cmbDataFattura.Value = Today
            If NTestata > 0 Then CaricaTestata()
            ' Column lists fix the order the form reads by index. For example, R_SCONTI gives
            ' R(0)=TIPOSCONTO, R(1)=PERCENTUALESCONTO and R(2)=IMPORTOSCONTO, which
            ' CalcolaScontiScalare relies on.
            CaricaGriglia(grCassapControl, "R_CASSA_PREVIDENZIALE", "TIPOCASSA, ALIQUOTA, IMPORTOCASSA, IMPONIBILECASSA, ALIQUOTAIVA, RITENUTA, NATURA, RIFERIMENTOAMMINISTRAZIONE")
            CaricaGriglia(grScontiControl, "R_SCONTI", "TIPOSCONTO, PERCENTUALESCONTO, IMPORTOSCONTO")
            CaricaGriglia(grDDTControl, "R_DDT", "NUMERODDT, DATADDT, IDDDT")
            CaricaGriglia(GridPagamentoControl, "T_DATIPAGAMENTO", "CONDIZIONIPAGAMENTO, BENEFICIARIO, MODALITAPAGAMENTO, DATARIFPAGAMENTO, GGTERMINIPAG, DATASCADPAGAMENTO, IMPORTOPAG, CODUFFPOSTALE, COGNOMEQ, NOMEQ, CFQ, TITOLOQ, ISTITUTOFINANZIARIO, IBAN, ABI, CAB, BIC, SCONTOPAGAMENTOANTICIPATO, DATALIMITEPAGAMENTOANTICIPATO, PENALITA, DATADECORRENZAPENALE, CODICEPAGAMENTO")
            ' The summary table is named R_DATIBENISERVIZI inside its DataSet. TabellaGriglia
            ' finds it again through the grid's DataMember, not through the table's own name.
            Dim Riepilogo = CaricaGriglia(grRiepilogobsControl, "R_DATIRIEPILOGO", "ALIQUOTAIVA, NATURA, SPESEACCESSORIE, ARROTONDAMENTO, IMPONIBILEIMPORTO, IMPOSTA, ESIGIBILITAIVA, RIFERIMENTONORMATIVO, DESCRIZIONE, FORZATURA", "R_DATIBENISERVIZI")
            DataSetRiepilogo = Riepilogo.DataSet
            For Each r As DataRow In Riepilogo.Rows
                ' The first value joins rate and nature, with "& """ turning a null into "". A
                ' rate of 22 with a null nature gives "22"; a rate of 0 with nature N2 gives
                ' "0N2".
                DTriepilogo.Rows.Add(CStr(r("ALIQUOTAIVA") & "") & CStr(r("NATURA") & ""), CStr(r("SPESEACCESSORIE") & ""), CStr(r("RIFERIMENTONORMATIVO") & ""))
                ' One forced row is enough to check the box. Salva later writes the box's state
                ' back into every summary row.
                If Not IsDBNull(r("FORZATURA")) AndAlso CBool(r("FORZATURA")) Then chkForzatura.Checked = True
                ' Only the first row with a non-null chargeability fills cmbSP. Later rows cannot
                ' override it once it is set.
                If Len(cmbSP.EditValue & "") = 0 AndAlso Not IsDBNull(r("ESIGIBILITAIVA")) Then cmbSP.EditValue = r("ESIGIBILITAIVA")
            Next
            Caricaritenute()
            CarcaLinee()
            For Each L In {LCOrdini, LCContratto, LCConvenzione, LCRicezione, LCFattureCollegate}
                L.Carica(NTestata)
            Next
            AllegatiDoc.InizializzaOggetto(NTestata, UiTabPage21)
            ' Semplificata holds for document types TD07, TD08 and TD09. txtPARTITAIVA_TextChanged
            ' checks it to skip marking the fiscal code as required.
            Semplificata = {"TD07", "TD08", "TD09"}.Contains(cmbTipoDoc.EditValue & "")
            ControlloFatturaSempilifcata()
        Catch ex As Exception
            ' Errors are reported and not rethrown. The Finally clause still clears Caricamento,
            ' so the form stays usable after a failed load.
            GestioneErroreNet(0, ex.Message, "frmFatturadev_Load", False)
        Finally
            Caricamento = False
        End Try
        ' These steps run after Caricamento is cleared, because TrovaUltimoNrLibero exits while it
        ' is set. ControllaUscita is enabled last, so the save prompt on closing applies only once
        ' the load has finished.
        CalcoloAttivo = True
        If Not Esistente Then TrovaUltimoNrLibero()
        ControllaUscita = True
    End Sub

    ''' <summary>Reads the header, customer and transport of invoice NTestata into the fields.</summary>
    Private Sub CaricaTestata()
        Dim rs = ApriTabella("T_DATIGENERALI", False)
        If Not rs.EOF Then
            ' Esistente depends only on the header row. An invoice whose lines were written by the
            ' line form, but which was never saved, still counts as new.
            Esistente = True
            Dim c = CampiDatiGenerali()
            For i = 0 To c.GetUpperBound(0)
                Imposta(c(i, 1), rs.Fields(c(i, 0)).Value)
            Next
            ' Salva stores DATA as dd/MM/yyyy text. A null or unparsable value leaves the date at
            ' today.
            If Not IsDBNull(rs.Fields("DATA").Value) AndAlso IsDate(rs.Fields("DATA").Value) Then cmbDataFattura.Value = CDate(rs.Fields("DATA").Value)
            Dim Causale As String = ""
            ' Reverses the 200-character split done in Salva. Concatenating the ten columns in
            ' order, with nulls as "", restores the full text.
            For Each col In ColonneCausale
                Causale &= rs.Fields(col).Value & ""
            Next
            txtDescCAUSALE.Text = Causale
            ' ART73 is stored as "SI" or "". Any other value leaves the box unchecked.
            chkART73.Checked = (rs.Fields("ART73").Value & "") = "SI"
            ' The stamp checkbox has no column of its own; it is checked whenever a stamp number
            ' is stored.
            chkBollo.Checked = Len(rs.Fields("NUMEROBOLLO").Value & "") > 0
            ' The stamp number is set again after chkBollo changes, so the stored number is the
            ' value the field ends with.
            Imposta(txtNUMEROBOLLO, rs.Fields("NUMEROBOLLO").Value)
            ' A null value leaves the checkbox as it was.
            If Not IsDBNull(rs.Fields("FORZATURATOTDOC").Value) Then chkForzaturatotdoc.Checked = CBool(rs.Fields("FORZATURATOTDOC").Value)
        End If
        rs.Close()
        rs = ApriTabella("T_CESSIONARIO", False)
        If Not rs.EOF Then
            Dim c = CampiCessionario()
            For i = 0 To c.GetUpperBound(0)
                Imposta(c(i, 1), rs.Fields(c(i, 0)).Value)
            Next
        End If
        rs.Close()
        rs = ApriTabella("T_TRASPORTO", False)
        If Not rs.EOF Then
            Dim c = CampiTrasporto()
            For i = 0 To c.GetUpperBound(0)
                Imposta(c(i, 1), rs.Fields(c(i, 0)).Value)
            Next
            ' The box is checked when the carrier has a person's name. Changing it fires
            ' chkResa_CheckedChanged, which empties the carrier's company name.
            chkResa.Checked = Len(txtNOMEVettore.Text & txtCOGNOMEVettore.Text) > 0
        End If
        rs.Close()
    End Sub

    ''' <summary>
    ''' Binds Griglia to the rows of Tabella for this invoice, columns in the order the grid and the
    ''' code of the form read them by index. Returns the bound table (empty for a new invoice).
    ''' </summary>
    Private Function CaricaGriglia(Griglia As DevExpress.XtraGrid.GridControl, Tabella As String, Colonne As String, Optional NomeDati As String = Nothing) As DataTable
        ' Each call uses its own connection built from StrConnessione. Fill opens and closes that
        ' connection by itself.
        Dim cn As New ADODB.OleDb.OleDbConnection(StrConnessione)
        Dim cmd As New ADODB.OleDb.OleDbCommand With {.Connection = cn, .CommandText = "SELECT " & Colonne & " FROM " & Tabella & " WHERE NTESTATA=? AND CODICEAZ=? ORDER BY NRIGO"}
        ' OleDb parameters are positional. The names given here do not matter; only their order
        ' matching the two "?" placeholders does.
        cmd.Parameters.AddWithValue("NTESTATA", NTestata)
        cmd.Parameters.AddWithValue("CODICEAZ", CodAnaAzienda)
        Dim ds As New DataSet
        ' NomeDati lets the DataTable take a name other than the table's own. The summary uses
        ' this.
        Dim nome = If(NomeDati, Tabella)
        Dim da As New ADODB.OleDb.OleDbDataAdapter With {.SelectCommand = cmd}
        da.Fill(ds, nome)
        Griglia.DataMember = nome
        Griglia.DataSource = ds
        Return ds.Tables(nome)
    End Function

    ''' <summary>The table bound to a grid of the form (Nothing when none is bound).</summary>
    Private Shared Function TabellaGriglia(Griglia As DevExpress.XtraGrid.GridControl) As DataTable
        Dim ds = TryCast(Griglia.DataSource, DataSet)
        ' A grid with no DataSet bound returns Nothing. SalvaTabella then deletes the table's rows
        ' and writes none.
        If ds Is Nothing Then Return Nothing
        Return ds.Tables(Griglia.DataMember)
    End Function

    ''' <summary>Deletes the rows of Tabella for this invoice.</summary>
    Private Sub CancellaRighe(Tabella As String)
        ' The parameter values follow the order of the placeholders.
        EseguiConParametri("DELETE FROM " & Tabella & " WHERE NTESTATA=? AND CODICEAZ=?", CLng(NTestata), CodAnaAzienda)
    End Sub

    ''' <summary>
    ''' Writes the rows of a grid's table as the rows of Tabella for this invoice, numbered from 1 in
    ''' NRIGO; the columns in Codici keep only their code (the text before the first space).
    ''' Rows left with every cell empty are skipped.
    ''' </summary>
    Private Sub SalvaTabella(Tabella As String, Dati As DataTable, ParamArray Codici() As String)
        ' Saving replaces all of the invoice's rows rather than updating them. Every save
        ' therefore renumbers them and drops anything removed from the grid.
        CancellaRighe(Tabella)
        If Dati Is Nothing Then Exit Sub
        Dim rs = ApriTabella(Tabella, True)
        ' The table's columns are mapped case-insensitively to their ADO types. Grid columns that
        ' the table lacks are skipped, and the type decides how each value is written.
        Dim Campi As New Dictionary(Of String, ADODB.DataTypeEnum)(StringComparer.OrdinalIgnoreCase)
        For Each f As ADODB.Field In rs.Fields
            Campi(f.Name) = f.Type
        Next
        Dim n As Integer = 0
        For Each r As DataRow In Dati.Rows
            ' A deleted DataRow cannot be read, so it must be skipped before its ItemArray is
            ' touched.
            If r.RowState = DataRowState.Deleted OrElse r.RowState = DataRowState.Detached Then Continue For
            ' Skips rows such as a blank one added with AddNewRow and left empty. A row counts as
            ' empty when every cell is null, Nothing or an empty string.
            If r.ItemArray.All(Function(v) IsDBNull(v) OrElse v Is Nothing OrElse (TypeOf v Is String AndAlso Len(v) = 0)) Then Continue For
            n += 1
            rs.AddNew()
            rs.Fields("CODICEAZ").Value = CodAnaAzienda
            rs.Fields("NTESTATA").Value = NTestata
            ' n counts only the rows actually written, so NRIGO has no gaps. Grid rows 1, blank, 3
            ' are saved as NRIGO 1 and 2.
            If Campi.ContainsKey("NRIGO") Then rs.Fields("NRIGO").Value = n
            For Each col As DataColumn In Dati.Columns
                If Not Campi.ContainsKey(col.ColumnName) Then Continue For
                Select Case col.ColumnName.ToUpper
                    ' The key columns set above are never overwritten by values from the grid.
                    ' Continue For here moves on to the next column.
                    Case "CODICEAZ", "NTESTATA", "NRIGO" : Continue For
                End Select
                Dim v As Object = r(col)
                If Campi(col.ColumnName) = ADODB.DataTypeEnum.adBoolean Then
                    ' A null boolean is stored as False.
                    rs.Fields(col.ColumnName).Value = Not IsDBNull(v) AndAlso CBool(v)
                Else
                    Dim s As String = If(IsDBNull(v), "", CStr(v))
                    ' For the columns listed in Codici, a value such as "MP05 bonifico" is stored
                    ' as "MP05". A value with no space is stored unchanged.
                    If Codici.Contains(col.ColumnName.ToUpper) AndAlso InStr(s, " ") > 0 Then s = Trim(Mid(s, 1, InStr(s, " ") - 1))
                    ' Text columns store an empty value as "". Other columns store it as Null, so
                    ' an empty date or number is written as Null rather than as an empty string.
                    rs.Fields(col.ColumnName).Value = If(Campi(col.ColumnName) = ADODB.DataTypeEnum.adVarWChar OrElse Campi(col.ColumnName) = ADODB.DataTypeEnum.adLongVarWChar, CObj(s), If(Len(s) = 0, CObj(DBNull.Value), CObj(s)))
                End If
            Next
            rs.Update()
        Next
        rs.Close()
    End Sub

    ''' <summary>Writes one row of Tabella from the fields of the form (Campi), creating it if missing.</summary>
    Private Function SalvaCampi(Tabella As String, Campi As Object(,)) As ADODB.Recordset
        ' The recordset is returned open with its changes pending. The caller must call Update and
        ' Close. When more than one row matches, only the current (first) row is written.
        Dim rs = ApriTabella(Tabella, True)
        If rs.EOF Then
            rs.AddNew()
            rs.Fields("CODICEAZ").Value = CodAnaAzienda
            rs.Fields("NTESTATA").Value = NTestata
        End If
        For i = 0 To Campi.GetUpperBound(0)
            ' Every field is written as the control's string value, whatever the column's type.
            rs.Fields(Campi(i, 0)).Value = Valore(Campi(i, 1))
        Next
        Return rs
    End Function

    ''' <summary>
    ''' Saves the whole invoice: header, customer, transport, payments, cassa, discounts, summary,
    ''' DDT, withholdings, linked documents and attachments, then the invoice counter of a new
    ''' invoice. A new invoice takes its header number here if no line gave it one.
    ''' </summary>
    Private Sub Salva()
        ' A number already given by cmdInserisciL_Click is kept. Otherwise the invoice takes one
        ' here, before any row needs the key.
        If NTestata = 0 Then NTestata = NumeraTestata()
        For Each v In {grCassapView, grScontiView, grDDTView, gridPagamentoView, grRiepilogobsView, grRitenuteView}
            ' PostEditor commits the value in the open cell editor, and UpdateCurrentRow commits
            ' the focused row to its DataTable. Without them, the last edit typed into a grid
            ' would not be saved.
            v.PostEditor()
            v.UpdateCurrentRow()
        Next

        Dim rs = SalvaCampi("T_DATIGENERALI", CampiDatiGenerali())
        ' Only a null PROGRESSIVOINVIO is set to 0. An existing value is kept.
        If IsDBNull(rs.Fields("PROGRESSIVOINVIO").Value) Then rs.Fields("PROGRESSIVOINVIO").Value = 0
        ' The date is stored twice: as dd/MM/yyyy text in DATA, which CaricaTestata reads, and as
        ' a date value in DATAREALE.
        rs.Fields("DATA").Value = Format(cmbDataFattura.Value, "dd/MM/yyyy")
        rs.Fields("DATAREALE").Value = cmbDataFattura.Value.Date
        rs.Fields("TIPOAV").Value = "V"
        rs.Fields("ART73").Value = If(chkART73.Checked, "SI", "")
        rs.Fields("FORZATURATOTDOC").Value = chkForzaturatotdoc.Checked
        For i = 0 To ColonneCausale.Length - 1
            ' The causale is split into 200-character pieces. A 450-character text gives CAUSALE
            ' characters 1–200, CAUSALE1 201–400, CAUSALE2 401–450, and "" for the rest. Text past
            ' 2000 characters is not stored.
            rs.Fields(ColonneCausale(i)).Value = If(Len(txtDescCAUSALE.Text) > i * 200, Mid(txtDescCAUSALE.Text, i * 200 + 1, 200), "")
        Next
        ControlloBitNulli(rs)
        rs.Update()
        rs.Close()

        rs = SalvaCampi("T_CESSIONARIO", CampiCessionario())
        If IsDBNull(rs.Fields("PROGRESSIVOINVIO").Value) Then rs.Fields("PROGRESSIVOINVIO").Value = 0
        ControlloBitNulli(rs)
        rs.Update()
        rs.Close()

        Dim Trasporto = CampiTrasporto()
        Dim ConTrasporto = False
        For i = 0 To Trasporto.GetUpperBound(0)
            ' Any non-empty transport control keeps the row. For example, only a number of
            ' packages filled in is enough to save it.
            If Len(Valore(Trasporto(i, 1))) > 0 Then ConTrasporto = True
        Next
        If ConTrasporto Then
            rs = SalvaCampi("T_TRASPORTO", Trasporto)
            rs.Update()
            rs.Close()
        Else
            ' An invoice with every transport field empty keeps no T_TRASPORTO row.
            CancellaRighe("T_TRASPORTO")
        End If

        ' Payment condition and method keep only their code.
        SalvaTabella("T_DATIPAGAMENTO", TabellaGriglia(GridPagamentoControl), "CONDIZIONIPAGAMENTO", "MODALITAPAGAMENTO")
        SalvaTabella("R_CASSA_PREVIDENZIALE", TabellaGriglia(grCassapControl), "TIPOCASSA", "NATURA")
        SalvaTabella("R_SCONTI", TabellaGriglia(grScontiControl), "TIPOSCONTO")
        ' A new DDT takes the next IDDDT of the invoice, the key of its lines (R_LINEADDT).
        Dim DDT = TabellaGriglia(grDDTControl)
        If DDT IsNot Nothing Then
            ' Ultimo is the highest IDDDT of the rows still present, or 0 when there is none. With
            ' existing IDs 1 and 3, two new numbered rows get 4 and 5. Rows without a DDT number
            ' keep a null ID.
            Dim Ultimo = DDT.Rows.Cast(Of DataRow).Where(Function(r) r.RowState <> DataRowState.Deleted AndAlso Not IsDBNull(r("IDDDT"))).Select(Function(r) CLng(r("IDDDT"))).DefaultIfEmpty(0).Max()
            For Each r As DataRow In DDT.Rows
                If r.RowState <> DataRowState.Deleted AndAlso IsDBNull(r("IDDDT")) AndAlso Len(r("NUMERODDT") & "") > 0 Then
                    Ultimo += 1
                    r("IDDDT") = Ultimo
                End If
            Next
        End If
        SalvaTabella("R_DDT", DDT)

        ' The summary carries the chargeability chosen for the invoice and whether it was forced.
        Dim Riepilogo = TabellaGriglia(grRiepilogobsControl)
        If Riepilogo IsNot Nothing Then
            ' Makes sure the column exists before each row is written.
            If Not Riepilogo.Columns.Contains("FORZATURA") Then Riepilogo.Columns.Add("FORZATURA", GetType(Boolean))
            For Each r As DataRow In Riepilogo.Rows
                If r.RowState = DataRowState.Deleted Then Continue For
                ' Rows with no chargeability of their own take the one chosen in cmbSP. The forced
                ' flag is copied to every row, matching how Load reads it back.
                If Len(r("ESIGIBILITAIVA") & "") = 0 Then r("ESIGIBILITAIVA") = cmbSP.EditValue & ""
                r("FORZATURA") = chkForzatura.Checked
            Next
        End If
        ' NATURA keeps only its code.
        SalvaTabella("R_DATIRIEPILOGO", Riepilogo, "NATURA")

        SalvaRitenute()
        For Each L In {LCOrdini, LCContratto, LCConvenzione, LCRicezione, LCFattureCollegate}
            L.Salva(NTestata)
        Next
        AllegatiDoc.SalvaAllegati(NTestata)

        ' The counter moves forward only when a new invoice is first saved. NumeratoriAggiornati
        ' keeps it from moving twice. The year comes from the invoice date.
        If Not Esistente AndAlso Not NumeratoriAggiornati Then
            AggiornaContatori(CStr(Year(cmbDataFattura.Value)), CodAnaAzienda)
            NumeratoriAggiornati = True
        End If
        ' From now on, saving updates rows in place, and closing with "No" no longer deletes the
        ' invoice's lines.
        Esistente = True
    End Sub

    ''' <summary>
    ''' Proposes the next free number of a new invoice: the last number issued for the year of the
    ''' invoice date (one counter for all years with numbering type 1) plus one. Manual numbering
    ''' (type 2) proposes nothing.
    ''' </summary>
    Private Sub TrovaUltimoNrLibero()
        ' Exiting for an existing invoice keeps its stored number from being replaced by a
        ' proposal.
        If Caricamento OrElse Esistente Then Exit Sub
        Try
            Dim Tipo As String = TipoNumerazioneAz()
            If Tipo = "2" Then Exit Sub
            ' Type 1 reads the single counter kept under year "0000". Any other type reads the
            ' counter under the four-digit year of the invoice date.
            Dim Anno As String = If(Tipo = "1", "0000", CStr(Year(cmbDataFattura.Value)))
            Dim cmd As New ADODB.Command With {.ActiveConnection = Base, .CommandText = "SELECT ULTIMONREMESSO FROM NUMERATORI WHERE CODICEAZ=? AND ANNO=?"}
            cmd.Parameters.Append(cmd.CreateParameter("CODICEAZ", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 6, CodAnaAzienda))
            cmd.Parameters.Append(cmd.CreateParameter("ANNO", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 6, Anno))
            Dim rs As New ADODB.Recordset
            rs.Open(cmd, Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            Dim Ultimo As Long = 0
            ' With no counter row, or a null value, Ultimo stays 0 and the proposal is 1.
            If Not rs.EOF AndAlso Not IsDBNull(rs.Fields(0).Value) Then Ultimo = CLng(rs.Fields(0).Value)
            rs.Close()
            ' With ULTIMONREMESSO at 41, the proposal is "42".
            txtNUMERO.Text = CStr(Ultimo + 1)
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "TrovaUltimoNrLibero", False)
        End Try
    End Sub

    ''' <summary>Binds the lines grid to the lines of the invoice, in the order of NRIGO.</summary>
    Private Sub CarcaLinee()
        Try
            ' A new DataSet replaces the previous lines table on each call. NRIGO is selected
            ' because ModificaLinea and cmdEliminaL_Click read it from the grid rows.
            dsRighe = New DataSet
            Dim cn As New ADODB.OleDb.OleDbConnection(StrConnessione)
            Dim cmd As New ADODB.OleDb.OleDbCommand With {.Connection = cn, .CommandText = "SELECT NRIGO, NUMEROLINEA, DESCRIZIONE, QTA, UM, PREZZOUNITARIO, PREZZOTOTALE, ALIQUOTAIVA, NATURA FROM R_DATIBENISERVIZI WHERE NTESTATA=? AND CODICEAZ=? ORDER BY NRIGO"}
            cmd.Parameters.AddWithValue("NTESTATA", NTestata)
            cmd.Parameters.AddWithValue("CODICEAZ", CodAnaAzienda)
            Dim da As New ADODB.OleDb.OleDbDataAdapter With {.SelectCommand = cmd}
            da.Fill(dsRighe, "R_DATIBENISERVIZI")
            grLineeControl.DataMember = "R_DATIBENISERVIZI"
            grLineeControl.DataSource = dsRighe
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "CarcaLinee", False)
        End Try
    End Sub

    ''' <summary>After a line is added, changed or removed: lines, summary and total again.</summary>
    Private Sub AggiornaDopoLinee()
        ' Runs after every insert, edit or deletion of lines, so the summary, the withholding and
        ' the total follow the lines as stored.
        CarcaLinee()
        CaricaCastelletto()
        CalcolaRitenuta()
        CalcolaImportoTotaleDocumento()
    End Sub

    ''' <summary>
    ''' Applies the document discounts and surcharges in cascade on Imponibile: each row with a
    ''' non-zero percentage gets its amount from what the rows above left; SC lowers and MG raises
    ''' the base.
    ''' </summary>
    Private Sub CalcolaScontiScalare(ByVal Imponibile As Decimal)
        ' Resto is the base left after the rows above. With 1000: SC 10% gives 100 (Resto 900), SC
        ' 5% gives 45 (855), and MG with a fixed 20 gives 875.
        Dim Resto As Decimal = Imponibile
        For i As Integer = 0 To grScontiView.RowCount - 1
            Dim R As DataRowView = grScontiView.GetRow(i)
            If R Is Nothing Then Continue For
            Dim Importo As Decimal = 0
            ' A non-zero percentage overrides the amount typed by the user: the amount is computed
            ' and written back into column 2, rounded to two decimals.
            If IsNumeric(R(1) & "") AndAlso CDec(R(1)) <> 0 Then
                Importo = Math.Round(Resto * CDec(R(1)) / 100, 2)
                R.BeginEdit()
                R(2) = FormatNumber(Importo, 2)
                R.EndEdit()
            ElseIf IsNumeric(R(2) & "") Then
                Importo = CDec(R(2))
            End If
            ' Only types starting with "MG" raise the base; every other type lowers it.
            If Strings.Left(R(0) & "", 2) = "MG" Then Resto += Importo Else Resto -= Importo
        Next
    End Sub

    ''' <summary>Opens the focused line in the line form and refreshes the invoice after it.</summary>
    Private Sub ModificaLinea()
        Try
            ' GetFocusedRow returns Nothing when no row is focused, and the method then ends
            ' without opening anything.
            Dim R As DataRowView = grLineeView.GetFocusedRow()
            If R Is Nothing Then Exit Sub
            Dim FormLinea As New frmFTRigheDEV
            ' An existing line is opened by its NRIGO, while cmdInserisciL_Click passes 0 for a
            ' new one.
            FormLinea.CaricaRigo(NTestata, CLng(R("NRIGO")), chkForzatura.Checked, True, ModificaDaJalvevio, cmbTipoDoc.EditValue & "")
            FormLinea.ShowDialog(Me)
            ' The invoice refreshes after the modal form closes, whether or not the line was
            ' changed.
            AggiornaDopoLinee()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "ModificaLinea", False)
        End Try
    End Sub

    Private Sub EliminaRigoPag()
        Try
            ' DefaultButton2 makes "No" the default answer.
            If MsgBox("Confermi l'eliminazione?", MsgBoxStyle.Information Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Controllo:") = MsgBoxResult.No Then Exit Sub
            ' The rows leave the grid's table, and SalvaTabella does not write them on the next
            ' save.
            gridPagamentoView.DeleteSelectedRows()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "EliminaRigoPag", False)
        End Try
    End Sub

    Private Sub cmdInserisciDR_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdInserisciDR.Click
        Try
            ' The new row starts blank. It is not saved unless at least one cell is filled.
            grRiepilogobsView.AddNewRow()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdEliminaDR_Click(sender As Object, e As EventArgs) Handles cmdEliminaDR.Click
        Try
            If MsgBox("Confermi l'eliminazione?", MsgBoxStyle.Information Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Controllo:") = MsgBoxResult.No Then Exit Sub
            grRiepilogobsView.DeleteSelectedRows()
            ' The total is recomputed at once from the remaining summary rows.
            CalcolaImportoTotaleDocumento()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "cmdEliminaDR_Click", False)
        End Try
    End Sub

    ''' <summary>A new line: the invoice takes its header number on its first line.</summary>
    Private Sub cmdInserisciL_Click(sender As Object, e As EventArgs) Handles cmdInserisciL.Click
        Try
            ' The invoice needs a header number before the line form can write a line for it. The
            ' invoice still counts as new until Salva writes its header.
            If NTestata = 0 Then NTestata = NumeraTestata()
            Dim FormLinea As New frmFTRigheDEV
            ' NRIGO 0 asks the line form for a new line.
            FormLinea.CaricaRigo(NTestata, 0, chkForzatura.Checked, True, ModificaDaJalvevio, cmbTipoDoc.EditValue & "")
            FormLinea.ShowDialog(Me)
            AggiornaDopoLinee()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "cmdInserisciL_Click", False)
        End Try
    End Sub

    ''' <summary>Deletes the selected lines with their supplier codes, discounts and other data.</summary>
    Private Sub cmdEliminaL_Click(sender As Object, e As EventArgs) Handles cmdEliminaL.Click
        Try
            ' Row handles are read before any deletion. The grid is reloaded only afterwards, in
            ' AggiornaDopoLinee, so the handles stay valid throughout the loop.
            Dim Righe = grLineeView.GetSelectedRows()
            If Righe.Length = 0 Then Exit Sub
            If MsgBox("Confermi l'eliminazione?", MsgBoxStyle.Information Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Controllo:") = MsgBoxResult.No Then Exit Sub
            For Each h In Righe
                Dim NRigo As Long = CLng(CType(grLineeView.GetRow(h), DataRowView)("NRIGO"))
                EliminaLinea(NRigo)
            Next
            AggiornaDopoLinee()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "cmdEliminaL_Click", False)
        End Try
    End Sub

    Private Sub EliminaLinea(NRigo As Long)
        ' Every statement binds NTESTATA, then CODICEAZ, then the line number, in this order.
        Const Chiave As String = " WHERE NTESTATA=? AND CODICEAZ=? AND "
        EseguiConParametri("DELETE FROM R_DATIBENISERVIZI" & Chiave & "NRIGO=?", CLng(NTestata), CodAnaAzienda, NRigo)
        ' Rows tied to the line through NRIGOPRINCIPALE are deleted along with it.
        For Each t In {"R_ARTICOLIFORNITORE", "R_SCONTIMAGGIORAZIONE", "R_ALTRIDATIGESTIONALI"}
            EseguiConParametri("DELETE FROM " & t & Chiave & "NRIGOPRINCIPALE=?", CLng(NTestata), CodAnaAzienda, NRigo)
        Next
    End Sub

    ''' <summary>
    ''' Leaving with unsaved changes asks to save. A new invoice left unsaved loses the lines it
    ''' already wrote.
    ''' </summary>
    Private Sub frmFatturadev_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' ControllaUscita is set only at the end of Load and cleared after a completed close, so
        ' the question is asked at most once per closing.
        If Not ControllaUscita Then Exit Sub
        Select Case MsgBox("Salvare prima di uscire?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, Me.Text)
            Case MsgBoxResult.Yes
                Try
                    ' Data that fail the checks cancel the close and keep the form open for
                    ' correction.
                    If ControllaDati() = False Then
                        e.Cancel = True
                        Exit Sub
                    End If
                    Salva()
                Catch ex As Exception
                    GestioneErroreNet(0, ex.Message, "frmFatturadev_FormClosing", False)
                    ' A failed save also cancels the close, so the edits are not lost.
                    e.Cancel = True
                    Exit Sub
                End Try
            Case MsgBoxResult.No
                ' A new invoice may already hold lines written by the line form. Leaving without
                ' saving deletes them one by one.
                If Not Esistente AndAlso NTestata > 0 Then
                    Dim R = New ADODB.Recordset
                    Dim Cmd As New ADODB.Command With {.ActiveConnection = Base, .CommandText = "SELECT NRIGO FROM R_DATIBENISERVIZI WHERE NTESTATA=?"}
                    Cmd.Parameters.Append(Cmd.CreateParameter("NTESTATA", , , , CLng(NTestata)))
                    R.Open(Cmd, Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    Dim Righe As New List(Of Long)
                    ' The line numbers are collected and the recordset closed before any deletion
                    ' runs.
                    Do Until R.EOF
                        Righe.Add(CLng(R.Fields(0).Value))
                        R.MoveNext()
                    Loop
                    R.Close()
                    For Each n In Righe
                        EliminaLinea(n)
                    Next
                End If
            Case Else
                ' Cancel, or closing the message box, keeps the form open.
                e.Cancel = True
                Exit Sub
        End Select
        ' Cleared so that a further FormClosing does not ask again.
        ControllaUscita = False
    End Sub

    ' --- handlers of the controls ---

    Private Sub chkPFisicaRL_CheckedChanged(sender As Object, e As EventArgs) Handles chkPFisicaRL.CheckedChanged
        ' Name and company of this party exclude each other. The disabled group's fields are
        ' emptied, so only one of the two is saved.
        If chkPFisicaRL.Checked Then
            GBDenominazioneLR.Enabled = False
            GBNomeCognome.Enabled = True
            txtRAGIONESOCIALESE.Text = ""
        Else
            GBDenominazioneLR.Enabled = True
            GBNomeCognome.Enabled = False
            txtNOMESE.Text = ""
            txtCOGNOMESE.Text = ""
            txtTITOLOSE.Text = ""
        End If
    End Sub

    Private Sub chkResa_CheckedChanged(sender As Object, e As EventArgs) Handles chkResa.CheckedChanged
        ' For the carrier, checked means a person, so the company name is emptied. Unchecked means
        ' a company, so title, name and surname are emptied.
        If chkResa.Checked Then
            gbPersona.Enabled = True
            gbRagSoc.Enabled = False
            txtRagioneSocialeVettore.Text = ""
        Else
            gbPersona.Enabled = False
            gbRagSoc.Enabled = True
            txtTITOLOVettore.Text = ""
            txtNOMEVettore.Text = ""
            txtCOGNOMEVettore.Text = ""
        End If
    End Sub

    ''' <summary>With a causale chosen, type and rate of the withholding are required.</summary>
    Private Sub cmbCAUSALEPAGAMENTO_TextChanged(sender As Object, e As EventArgs) Handles cmbCAUSALEPAGAMENTO.TextChanged
        ' txtOBB's background colour marks a field as required. Clearing the causale returns both
        ' fields to white.
        Dim Colore = If(Len(cmbCAUSALEPAGAMENTO.Text) > 0, txtOBB.BackColor, Color.White)
        cmbTipoRitenuta.BackColor = Colore
        txtALIQUOTARITENUTA.BackColor = Colore
    End Sub

    Private Sub cmbTipoRitenuta_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbTipoRitenuta.SelectedIndexChanged
        CalcolaRitenuta()
    End Sub

    Private Sub cmdEliminaLinea_Click(sender As Object, e As EventArgs) Handles cmdEliminaLinea.Click
        EliminaRigoDDT()
    End Sub

    Private Sub cmdInserisciLinea_Click(sender As Object, e As EventArgs) Handles cmdInserisciLinea.Click
        Try
            ' A blank DDT row. On save it gets an IDDDT only once it has a DDT number.
            grDDTView.AddNewRow()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub grCassapControl_DoubleClick(sender As Object, e As EventArgs) Handles grCassapControl.DoubleClick
        Try
            ' Double-clicking the grid adds a blank row, which is not saved while all its cells
            ' are empty.
            grCassapView.AddNewRow()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>The name of a country from its two-letter code ("" when unknown).</summary>
    Private Shared Function DescrizioneStato(Sigla As String) As String
        ' An empty code gives "" and "IT" gives "ITALIA", both without querying the database.
        ' Every other code is looked up in STATIESTERI.
        If Len(Sigla) = 0 Then Return ""
        If Sigla = "IT" Then Return "ITALIA"
        Dim cmd As New ADODB.Command With {.ActiveConnection = Base, .CommandText = "SELECT DescrizioneStato FROM STATIESTERI WHERE SIGLASTATO=?"}
        cmd.Parameters.Append(cmd.CreateParameter("SIGLASTATO", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 2, Sigla))
        Dim RS As New ADODB.Recordset
        RS.Open(cmd, Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
        ' An unknown code gives "".
        DescrizioneStato = If(RS.EOF, "", RS.Fields(0).Value & "")
        RS.Close()
    End Function

    Private Sub txtNAZIONE_TextChanged(sender As Object, e As EventArgs) Handles txtNAZIONE.TextChanged
        Try
            ' Runs on every text change. A failed lookup is swallowed, leaving the previous
            ' description in place.
            txtDescNazione.Text = DescrizioneStato(txtNAZIONE.Text)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtNAZIONESE_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles txtNAZIONESE.ButtonClick
        ' The edit that raised the click is passed on, so the same search serves several fields.
        CercaStato(sender)
    End Sub

    Private Sub txtStatoVettore_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles txtStatoVettore.ButtonClick
        CercaStato(sender)
    End Sub

    Private Sub txtStatoVettore_TextChanged(sender As Object, e As EventArgs) Handles txtStatoVettore.TextChanged
        Try
            txtNazioneVettore.Text = DescrizioneStato(txtStatoVettore.Text)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Number and date of the main invoice go together.</summary>
    Private Sub txtNUMEROFATTURAPRINCIPALE_TextChanged(sender As Object, e As EventArgs) Handles txtNUMEROFATTURAPRINCIPALE.TextChanged
        ' Only the colour changes; nothing here prevents saving without the date.
        txtDATAFATTURAPRINCIPALE.BackColor = If(Len(txtNUMEROFATTURAPRINCIPALE.Text) > 0, txtOBB.BackColor, Color.White)
    End Sub

    Private Sub txtPARTITAIVA_LostFocus(sender As Object, e As EventArgs) Handles txtPARTITAIVA.LostFocus
        CaricaCessionario()
    End Sub

    ''' <summary>Either the VAT number or the fiscal code is required.</summary>
    Private Sub txtPARTITAIVA_TextChanged(sender As Object, e As EventArgs) Handles txtPARTITAIVA.TextChanged
        If Semplificata Then Exit Sub
        ' An empty VAT number marks the fiscal code as required. Once a VAT number is entered, the
        ' fiscal code turns white again.
        txtCODICEFISCALE.BackColor = If(Len(txtPARTITAIVA.Text) > 0, Color.White, txtOBB.BackColor)
    End Sub

    Private Sub txtRAGIONESOCIALE_KeyUp(sender As Object, e As KeyEventArgs) Handles txtRAGIONESOCIALE.KeyUp
        ControlloNCR()
    End Sub

    ''' <summary>Date and total distance of the vehicle go together.</summary>
    Private Sub txtVEICOLODATA_TextChanged(sender As Object, e As EventArgs) Handles txtVEICOLODATA.TextChanged, txtVEICOLOTOTALEPERCORSO.TextChanged
        ' Both fields share this handler. Each is marked required when the other is filled and it
        ' is empty. A date with no distance colours only the distance field.
        txtVEICOLOTOTALEPERCORSO.BackColor = If(Len(txtVEICOLODATA.Text) > 0 AndAlso Len(txtVEICOLOTOTALEPERCORSO.Text) = 0, txtOBB.BackColor, Color.White)
        txtVEICOLODATA.BackColor = If(Len(txtVEICOLOTOTALEPERCORSO.Text) > 0 AndAlso Len(txtVEICOLODATA.Text) = 0, txtOBB.BackColor, Color.White)
    End Sub

End Class
