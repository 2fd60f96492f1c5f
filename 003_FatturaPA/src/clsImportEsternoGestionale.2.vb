' Copies one document from the management database, reached through BaseMAG, into the e-invoice
' tables on Base, and can then open the editing form, build the XML, run the formal check and show
' the bulk-send form. ImportaDaJalvevioGestionale reads the source header from TESTATEDOC and
' TESTATEDOC1, along with its lines and due dates. It finds the target NTestata or numbers a new
' one, then rewrites the counterparty, general data, withholdings, lines with discounts and extra
' data, VAT summary, payments, delivery notes and attachment. The per-document child tables are
' emptied for that NTestata before they are refilled, and the T_CESSIONARIO and T_DatiGenerali
' rows are updated in place. The method sets or uses state held outside it (Base, BaseMAG,
' CodiceAzG, CodAnaAzienda, GuidWB), so its steps depend on the order in which they are written.
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum

Partial Public Class clsImportEsternoGestionale

    ''' <summary>
    ''' Returns the target NTestata, or 0 when there is no earlier import and the source header is
    ''' missing. CodiceAzAE picks the company and NTestataJalvevio picks the source document.
    ''' CreazioneFileXml, Stampa, ApriCIGGUP, EseguiControlloFormale and ApriformMassivo switch the
    ''' steps that run after the import. NomeFileAllegato is copied in as the attachment. The two
    ''' 110 values are handed to SalvaScontiMaggiorazioneSUTotDoc unchanged. GuiDGestionale ends up
    ''' in GuidWB.
    ''' </summary>
    Public Function ImportaDaJalvevioGestionale(ByVal CodiceAzAE As Long, ByVal NTestataJalvevio As Long, ByVal CreazioneFileXml As Boolean, ByVal Invia As Boolean, ByVal Stampa As Boolean, ByVal ApriformMassivo As Boolean, ByVal EseguiControlloFormale As Boolean, ByVal GuiDGestionale As String, ByVal NomeFileAllegato As String, ByVal ApriCIGGUP As Boolean, ByVal PERCENTUALESCONTO110 As Decimal, ByVal IMPORTOSCONTO110 As Decimal) As Long
        Dim NTestata As Long

        ' Starting at 0 makes an exception raised before any target number is known come back as
        ' 0, through the Catch and the final Return.
        ImportaDaJalvevioGestionale = 0

        Try

            ' Both values go into state outside this method and are set before RiapriDTB or any
            ' other call in the import runs.
            GuidWB = GuiDGestionale
            PROGRAMMADIORIGINE = "GESTIONALE"

            Call RiapriDTB()

            Dim CambioLetto As Decimal
            CambioLetto = 0

            Dim CodiceValutaLetta As String
            CodiceValutaLetta = ""

            Dim CausaleAB As String
            CausaleAB = ""

            ' Stays 0 unless the currency code read from TESTATEDOC1 is found in VALUTE. It is the
            ' decimals argument of every CalcolaCambio call.
            Dim NumeroDecimaliValuta As Integer

            Dim RsTestate As New ADODB.Recordset
            Dim RsTestate1 As New ADODB.Recordset
            Dim RsRighe As New ADODB.Recordset
            Dim RsRigheNetti As New ADODB.Recordset
            Dim RsTemp As New ADODB.Recordset
            Dim RsScadenze As New ADODB.Recordset
            Dim RsScadDoc As New ADODB.Recordset
            Dim Tabella As String
            Dim Esigibilita As String = ""
            Dim CODICEDESTINATARIO As String = ""
            ' Holds the NRIGO of the R_DATIBENISERVIZI row saved last. Article code, discount and
            ' other-data rows use it as NRIGOPRINCIPALE to attach themselves to that line.
            Dim ricRigheNetti As Integer
            ' Numbers child rows across the whole document and also steps once per exported line.
            ' It is reset and reused later to number the VAT summary rows, then the payment rows.
            Dim Rigo As Integer
            Dim tmpint As Short
            Dim EMail As String = ""
            ' Turned on by any line with a zero rate and nature N2.2. It is turned off again if a
            ' VAT summary slot carries that same zero-rate N2.2 pair. If it is still on after the
            ' five slots, an empty N2.2 summary row is added.
            Dim VerificaFatturaArt17159 As Boolean = False
            Dim ProgressivoInvio As Long
            ' NUMEROLINEA of the goods lines. It steps for every exported or blank source line and
            ' for the bank-charge line. It is reset to 1 to number R_DDT rows in the delivery-note
            ' fallback.
            Dim rigo1 As Integer
            Dim AziendaAlimentare As Boolean = False
            Dim AziendaMinimi As Boolean = False
            Dim AziendaVantaggio As Boolean = False
            Dim AziendaForfettari As Boolean = False
            Dim IVAEsenzione110 As String = ""
            Dim DescrizioneIVAEsenzione110 As String = ""
            Dim Azienda110Esente As Boolean = False
            Dim Causaleaiutante As String = ""
            Dim AziendaPrezziIvati As Boolean = False
            Dim ImportoScontoRigaLetto As Decimal
            Dim CodiceSezionale As String = ""
            Dim PersonaFisica As Boolean = False
            Dim NomeCliente As String = ""
            Dim CognomeCliente As String = ""
            Dim VerificareIVA As Boolean = False
            Dim AziendaScissione As Boolean = False
            ' Reset for every line. It is true only when that line has a zero rate and nature
            ' N3.5, and only then does the line get an INTENTO row.
            Dim ExportParzialeJalvevio As Boolean = False
            Dim IntentoCessionarioCommittente As String = ""
            Dim DataIntentoCessionarioCommittente As Date

            ' CodiceAzG is the numeric company key, written unquoted into every BaseMAG query.
            ' CodAnaAzienda is written quoted into every Base query. Each must stay with its own
            ' connection.
            CodiceAzG = CodiceAzAE
            Call VerificaAziendaMAGestionale(CodiceAzG, False)

            ' BaseMAG is the source connection opened here. Base holds the target tables and is
            ' used throughout next to it.
            ConnessioneMAG = CostruisciConnessioneZallaFenGestionale()
            BaseMAG = New ADODB.Connection
            BaseMAG.ConnectionString = ConnessioneMAG
            BaseMAG.Open()

            ' Starts from the company setting and can only be turned on later: by a line that has
            ' a RIGHINETTI row, or by a line with a positive IMPORTOIVATO. The final value is
            ' passed to CalcolaArrotondamentoPerGestionali for every summary row.
            AziendaPrezziIvati = VerificaAziendaPrezziIvati()

            Dim CodiceTipoRitenuta As String = TipoRitenutaGestionale(CodiceAzG, BaseMAG)
            ' An empty type falls back to RT02. The type is only written when the header carries a
            ' non-zero IMPRITENUTA.
            If Len(CodiceTipoRitenuta) = 0 Then CodiceTipoRitenuta = "RT02"

            RsTestate = New ADODB.Recordset
            RsTestate1 = New ADODB.Recordset
            RsRighe = New ADODB.Recordset
            RsScadenze = New ADODB.Recordset

            ' The four source recordsets are read-only keyset cursors. RIGHIDOC is sorted by RIGO
            ' so the target lines keep the source order. TESTATEDOC1 is filtered by NTESTATA
            ' alone, with no company condition.
            RsTestate.Open("SELECT * FROM TESTATEDOC WHERE NTESTATA=" & NTestataJalvevio & " AND CODICEAZ=" & CodiceAzG & "", BaseMAG, adOpenKeyset, adLockReadOnly)
            RsTestate1.Open("SELECT * FROM TESTATEDOC1 WHERE NTESTATA=" & NTestataJalvevio & "", BaseMAG, adOpenKeyset, adLockReadOnly)
            RsRighe.Open("SELECT * FROM RIGHIDOC WHERE NTESTATA=" & NTestataJalvevio & " AND CODICEAZ=" & CodiceAzG & " ORDER BY RIGO", BaseMAG, adOpenKeyset, adLockReadOnly)
            RsScadenze.Open("SELECT * FROM SCADENZEDOC WHERE NTESTATA=" & NTestataJalvevio & " AND CODICEAZ=" & CodiceAzG & "", BaseMAG, adOpenKeyset, adLockReadOnly)

            ' -1 means no earlier import exists. The lookup below finds a previous import through
            ' NTESTATAABACO, the source number saved into T_DatiGenerali, restricted to TIPOAV 'V'
            ' and this company.
            NTestata = -1
            RsTemp = New ADODB.Recordset
            RsTemp.Open("SELECT * FROM T_DatiGenerali WHERE NTESTATAABACO=" & NTestataJalvevio & " AND TIPOAV='V' AND CODICEAZ='" & CodAnaAzienda & "'", Base, adOpenKeyset, adLockReadOnly)

            If RsTemp.EOF = False Then
                NTestata = RsTemp.Fields("NTESTATA").Value
                ProgressivoInvio = RsTemp.Fields("ProgressivoInvio").Value
                ' Setting the result this early means the archived exit below still returns the
                ' existing target number.
                ImportaDaJalvevioGestionale = NTestata
            End If

            RsTemp.Close()
            RsTemp = Nothing

            'SE IL DOCUMENTO NON E' ARCHIVIATO DEVO FARE UNA DELETE, POICHE IL PROGRAMMA NECESSITA DELLA DELETE PER RICARICARE IL DOCUMENTO


            If ProgressivoInvio > 0 Then

                ' ProgressivoInvio is above 0 only for a document that already has a send number.
                ' If that send is archived, nothing is changed: both connections are closed,
                ' errors from closing are swallowed, and the function leaves with the existing
                ' NTestata.
                If DocumentoArchiviato(ProgressivoInvio) Then

                    Try
                        BaseMAG.Close()
                        Base.Close()
                    Catch ex As Exception

                    End Try

                    Base = Nothing
                    BaseMAG = Nothing

                    Exit Function

                Else

                    ' Only the FILECREATI rows for this send number and company go. The
                    ' T_DatiGenerali row keeps its NTestata and is rewritten further down.
                    Base.Execute(ConvSQL("DELETE * FROM FILECREATI WHERE ProgressivoInvio=" & ProgressivoInvio & " AND CODICEAZ='" & CodAnaAzienda & "'", True, False))

                End If


            End If

            ' A PEC on TESTATEDOC1 wins. The counterparty's PEC is used only when this one is
            ' empty or null.
            If RsTestate1.EOF = False Then

                If IsDBNull(RsTestate1.Fields("PEC").Value) = False Then EMail = RsTestate1.Fields("PEC").Value

            End If

            ' Every write to target tables sits inside this check. With no source header nothing
            ' is written, and the result stays as found above.
            If RsTestate.EOF = False Then

                RsScadDoc = New ADODB.Recordset
                ' A missing sezionale is put into the SQL as the literal NULL. An equality test
                ' against NULL matches no row, so CodiceSezionale stays empty.
                RsScadDoc.Open("SELECT * FROM SEZIONALI WHERE CodiceAz=" & CodiceAzG & " AND CodiceSezionale=" & If(IsDBNull(RsTestate.Fields("SEZIONALE").Value), "NULL", RsTestate.Fields("SEZIONALE").Value) & "", BaseMAG, adOpenKeyset, adLockReadOnly)


                ' A non-empty SIGLA is later appended to the invoice number. For example, number
                ' 15 with SIGLA /A gives NUMERO 15/A.
                If RsScadDoc.EOF = False Then
                    If IsDBNull(RsScadDoc.Fields("SIGLA").Value) = False Then
                        If Len(RsScadDoc.Fields("SIGLA").Value) > 0 Then
                            CodiceSezionale = RsScadDoc.Fields("SIGLA").Value
                        End If
                    End If
                End If

                RsScadDoc.Close()
                RsScadDoc = Nothing

                ' The destination code, exchange rate and currency code come from TESTATEDOC1. A
                ' non-empty currency code is what turns on every CalcolaCambio conversion further
                ' on.
                If RsTestate1.EOF = False Then

                    If IsDBNull(RsTestate1.Fields("CODICEPA").Value) = False Then
                        CODICEDESTINATARIO = RsTestate1.Fields("CODICEPA").Value
                    End If

                    If IsDBNull(RsTestate1.Fields("cambio").Value) = False Then
                        CambioLetto = RsTestate1.Fields("cambio").Value
                    End If

                    If IsDBNull(RsTestate1.Fields("CODICEVALUTA").Value) = False Then
                        CodiceValutaLetta = RsTestate1.Fields("CODICEVALUTA").Value
                    End If

                    RsScadDoc = New ADODB.Recordset
                    ' The currency code is put between quotes as read. If no VALUTE row matches,
                    ' the decimals stay 0.
                    RsScadDoc.Open("SELECT * FROM VALUTE WHERE CODICE='" & CodiceValutaLetta & "'", BaseMAG, adOpenKeyset, adLockReadOnly)

                    If RsScadDoc.EOF = False Then NumeroDecimaliValuta = RsScadDoc.Fields("NDECIMALE").Value

                    RsScadDoc.Close()
                    RsScadDoc = Nothing

                End If


                ' Decides which anagrafica table gives the counterparty data. Example: TIPODOCFE
                ' TD17 reads FORNITORI and sets VerificareIVA. TD21 reads nothing. TD01, an empty
                ' value or a null value keeps CLIENTI.
                Tabella = "CLIENTI"

                If RsTestate1.EOF = False Then

                    If IsDBNull(RsTestate1.Fields("TIPODOCFE").Value) = False Then

                        If Len(RsTestate1.Fields("TIPODOCFE").Value) > 0 Then

                            Select Case RsTestate1.Fields("TIPODOCFE").Value

                                Case "TD16", "TD17", "TD18", "TD19", "TD20", "TD22", "TD23", "TD28", "TD29"

                                    Tabella = "FORNITORI"

                                    VerificareIVA = True

                                Case "TD21"

                                    ' With no table, the person flags, the PEC fallback, the
                                    ' exemption data and the intent data all stay empty, and the
                                    ' seven-X destination code can never be assigned.
                                    Tabella = ""
                                    VerificareIVA = True

                            End Select

                        End If

                    End If

                End If

                RsTemp = New ADODB.Recordset
                RsRigheNetti = New ADODB.Recordset

                ' Opened before the target number is final. For a new document NTestata is still
                ' -1, so no row matches and the AddNew path further down is taken.
                RsTemp.Open("SELECT * FROM T_CESSIONARIO WHERE NTESTATA=" & NTestata & "", Base, adOpenKeyset, adLockOptimistic)

                If Tabella <> "" Then

                    ' Looks up the header's CODICEANA in the chosen table for this company. If no
                    ' row is found, every value read from it keeps its default.
                    RsRigheNetti.Open("SELECT * FROM " & Tabella & " WHERE CODICEAZ=" & CodiceAzG & " AND CODICEANA=" & RsTestate.Fields("CODICEANA").Value & "", BaseMAG, adOpenKeyset, adLockReadOnly)

                    If RsRigheNetti.EOF = False Then

                        If IsDBNull(RsRigheNetti.Fields("PF").Value) = False Then PersonaFisica = RsRigheNetti.Fields("PF").Value
                        If IsDBNull(RsRigheNetti.Fields("nome").Value) = False Then NomeCliente = RsRigheNetti.Fields("nome").Value
                        If IsDBNull(RsRigheNetti.Fields("Cognome").Value) = False Then CognomeCliente = RsRigheNetti.Fields("Cognome").Value

                        ' Only customers supply a fallback destination code and intent data. The
                        ' intent protocol and date are read only when the customer has a non-empty
                        ' CODICEIVAES.
                        If Tabella = "CLIENTI" Then

                            If Len(CODICEDESTINATARIO) = 0 Then

                                If IsDBNull(RsRigheNetti.Fields("CODICEPA").Value) = False Then CODICEDESTINATARIO = RsRigheNetti.Fields("CODICEPA").Value

                            End If

                            If IsDBNull(RsRigheNetti.Fields("CODICEIVAES").Value) = False Then

                                If Len(RsRigheNetti.Fields("CODICEIVAES").Value) > 0 Then

                                    If IsDBNull(RsRigheNetti.Fields("PROTOCOLLOINTENTO").Value) = False Then IntentoCessionarioCommittente = RsRigheNetti.Fields("PROTOCOLLOINTENTO").Value
                                    If IsDBNull(RsRigheNetti.Fields("DATARICINTENTO").Value) = False Then DataIntentoCessionarioCommittente = RsRigheNetti.Fields("DATARICINTENTO").Value

                                End If

                            End If

                        End If

                        ' The seven-X code is a last resort. It applies only when no code came
                        ' from the header or the customer, the country code is present and not IT,
                        ' and the type is not one of those that set VerificareIVA. Example: a
                        ' German customer on TD01 with no code gets XXXXXXX.
                        If Len(CODICEDESTINATARIO) = 0 Then

                            If RsTestate1.EOF = False Then

                                If IsDBNull(RsTestate1.Fields("SIGLAESTERO").Value) = False Then

                                    If Len(RsTestate1.Fields("SIGLAESTERO").Value) > 0 Then

                                        If RsTestate1.Fields("SIGLAESTERO").Value <> "IT" Then

                                            If VerificareIVA = False Then

                                                CODICEDESTINATARIO = "XXXXXXX"

                                            End If


                                        End If

                                    End If

                                End If

                            End If

                        End If

                        If Len(EMail) = 0 Then

                            If IsDBNull(RsRigheNetti.Fields("PEC").Value) = False Then EMail = RsRigheNetti.Fields("PEC").Value

                        End If

                        ' The customer's exemption code is compared with each line's CODICEIVA
                        ' later. Its description later fills CAUSALE7 and CAUSALE8.
                        If Tabella = "CLIENTI" Then

                            If IsDBNull(RsRigheNetti.Fields("CODICEIVAES").Value) = False Then IVAEsenzione110 = RsRigheNetti.Fields("CODICEIVAES").Value
                            If IsDBNull(RsRigheNetti.Fields("DESCIVAES").Value) = False Then DescrizioneIVAEsenzione110 = RsRigheNetti.Fields("DESCIVAES").Value

                        End If

                    End If

                    RsRigheNetti.Close()
                    RsRigheNetti = Nothing

                End If

                ' A new number is taken only when no earlier import exists. A re-import keeps
                ' writing to the same NTestata.
                If NTestata = -1 Then
                    NTestata = NumeraTestata()
                End If

                ImportaDaJalvevioGestionale = NTestata

                ' A new counterparty row starts with the name and representative fields empty, so
                ' none of them is left null.
                If RsTemp.EOF = True Then

                    RsTemp.AddNew()
                    RsTemp.Fields("NOME").Value = ""
                    RsTemp.Fields("COGNOME").Value = ""
                    RsTemp.Fields("CODEORI").Value = ""
                    RsTemp.Fields("TITOLOSE").Value = ""
                    RsTemp.Fields("RAGIONESOCIALESE").Value = ""
                    RsTemp.Fields("NOMESE").Value = ""
                    RsTemp.Fields("COGNOMESE").Value = ""
                    RsTemp.Fields("PARTITAIVASE").Value = ""
                    RsTemp.Fields("CODICEFISCALESE").Value = ""
                    RsTemp.Fields("NAZIONESE").Value = ""
                    RsTemp.Fields("CODEORISE").Value = ""
                    RsTemp.Fields("tiposogg").Value = ""

                End If

                ' PROGRESSIVOINVIO 0 and INVIATO False are written on every import, including a
                ' re-import of a document that already has a send number.
                RsTemp.Fields("NTESTATA").Value = NTestata
                RsTemp.Fields("CODICEAZ").Value = CodAnaAzienda
                RsTemp.Fields("PROGRESSIVOINVIO").Value = 0
                RsTemp.Fields("INVIATO").Value = False

                ' The person and company name fields are cleared first. Switching a counterparty
                ' between company and natural person on re-import then leaves no stale values
                ' behind.
                RsTemp.Fields("TITOLO").Value = RsTestate.Fields("TITOLO").Value
                RsTemp.Fields("NOME").Value = ""
                RsTemp.Fields("COGNOME").Value = ""
                RsTemp.Fields("RAGIONESOCIALE").Value = ""

                If PersonaFisica = False Then

                    ' Cut to the column's DefinedSize so that Update does not fail on a company
                    ' name longer than the target column.
                    RsTemp.Fields("RAGIONESOCIALE").Value = Mid(RsTestate.Fields("RAGIONESOCIALE").Value, 1, RsTemp.Fields("RAGIONESOCIALE").DefinedSize)

                Else

                    RsTemp.Fields("NOME").Value = NomeCliente
                    RsTemp.Fields("COGNOME").Value = CognomeCliente

                End If

                RsTemp.Fields("PARTITAIVA").Value = Trim(RsTestate.Fields("PARTITAIVA").Value)

                ' With the seven-X code and an empty VAT number, the number is filled with eleven
                ' nines so the field is never empty.
                If CODICEDESTINATARIO = "XXXXXXX" Then

                    If Len(RsTemp.Fields("PARTITAIVA").Value) = 0 Then RsTemp.Fields("PARTITAIVA").Value = "99999999999"


                End If

                RsTemp.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = ""
                If Not RsTestate1.EOF Then

                    If Not IsDBNull(RsTestate1.Fields("RIFERIMENTOAMMINISTRAZIONE").Value) Then RsTemp.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = RsTestate1.Fields("RIFERIMENTOAMMINISTRAZIONE").Value


                End If

                RsTemp.Fields("CODICEFISCALE").Value = Trim(RsTestate.Fields("CODICEFISCALE").Value)
                RsTemp.Fields("INDIRIZZO").Value = RsTestate.Fields("INDIRIZZO").Value

                RsTemp.Fields("NUMEROCIVICO").Value = RsTestate.Fields("NUMEROCIVICO").Value
                RsTemp.Fields("COMUNE").Value = RsTestate.Fields("COMUNE").Value
                RsTemp.Fields("CAP").Value = RsTestate.Fields("CAP").Value
                RsTemp.Fields("PROVINCIA").Value = RsTestate.Fields("PROVINCIA").Value

                ' IT is the default. A non-empty SIGLAESTERO replaces it.
                RsTemp.Fields("NAZIONE").Value = "IT"
                If Not RsTestate1.EOF Then

                    If IsDBNull(RsTestate1.Fields("SIGLAESTERO").Value) = False Then

                        If Len(RsTestate1.Fields("SIGLAESTERO").Value) > 0 Then RsTemp.Fields("NAZIONE").Value = RsTestate1.Fields("SIGLAESTERO").Value

                    End If

                End If

                RsTemp.Fields("CODICEDESTINATARIOPA").Value = CODICEDESTINATARIO
                RsTemp.Fields("PEC").Value = EMail

                ' Both branches write 0000000 whenever the code is still empty, with or without a
                ' PEC. A non-empty code is kept as is. Example: PEC set and code empty gives
                ' 0000000 plus the PEC, and code ABC1234 stays ABC1234.
                If Len(EMail) > 0 And Len(CODICEDESTINATARIO) = 0 Then

                    RsTemp.Fields("CODICEDESTINATARIOPA").Value = "0000000"

                Else

                    If Len(EMail) = 0 And Len(CODICEDESTINATARIO) = 0 Then

                        RsTemp.Fields("CODICEDESTINATARIOPA").Value = "0000000"

                    End If

                End If

                RsTemp.Update()
                RsTemp.Close()
                RsTemp = Nothing

                RsTemp = New ADODB.Recordset
                ' The company's CausaleFE goes into CAUSALE further down. It stays empty when
                ' AZIENDE has no row or the value is null.
                RsTemp.Open("SELECT * FROM AZIENDE WHERE CodiceAna=" & CodiceAzG & "", BaseMAG, adOpenKeyset, adLockReadOnly)

                If RsTemp.EOF = False Then
                    If IsDBNull(RsTemp.Fields("CausaleFE").Value) = False Then CausaleAB = RsTemp.Fields("CausaleFE").Value
                End If

                RsTemp.Close()
                RsTemp = Nothing

                RsTemp = New ADODB.Recordset
                ' Reopened on the final NTestata. The earlier lookup went through NTESTATAABACO,
                ' while this one uses the target key itself.
                RsTemp.Open("SELECT * FROM T_DatiGenerali WHERE NTESTATA=" & NTestata & " AND CodiceAz='" & CodAnaAzienda & "'", Base, adOpenKeyset, adLockOptimistic)

                ' A new general-data row gets empty strings in its text columns and LETTO set to
                ' True.
                If RsTemp.EOF Then

                    RsTemp.AddNew()
                    RsTemp.Fields("FORZATURATOTDOC").Value = 0
                    RsTemp.Fields("NTESTATA").Value = NTestata
                    RsTemp.Fields("CODICEAZ").Value = CodAnaAzienda
                    RsTemp.Fields("PROGRESSIVOINVIO").Value = 0

                    RsTemp.Fields("TIPORITENUTA").Value = ""
                    RsTemp.Fields("IMPORTORITENUTA").Value = ""
                    RsTemp.Fields("ALIQUOTARITENUTA").Value = ""
                    RsTemp.Fields("CAUSALEPAGAMENTO").Value = ""

                    RsTemp.Fields("NUMEROBOLLO").Value = ""
                    RsTemp.Fields("ARROTONDAMENTO").Value = ""
                    RsTemp.Fields("CAUSALE").Value = ""
                    RsTemp.Fields("CAUSALE1").Value = ""
                    RsTemp.Fields("CAUSALE2").Value = ""
                    RsTemp.Fields("CAUSALE3").Value = ""
                    RsTemp.Fields("CAUSALE4").Value = ""
                    RsTemp.Fields("CAUSALE5").Value = ""
                    RsTemp.Fields("CAUSALE6").Value = ""
                    RsTemp.Fields("CAUSALE7").Value = ""
                    RsTemp.Fields("CAUSALE8").Value = ""
                    RsTemp.Fields("CAUSALE9").Value = ""

                    RsTemp.Fields("ART73").Value = ""
                    RsTemp.Fields("NUMEROFATTURAPRINCIPALE").Value = ""
                    RsTemp.Fields("DATAFATTURAPRINCIPALE").Value = ""
                    RsTemp.Fields("NORMADIRIFERIMENTO").Value = ""
                    RsTemp.Fields("RIFERIMENTOFASE1").Value = ""
                    RsTemp.Fields("RIFERIMENTOFASE2").Value = ""
                    RsTemp.Fields("RIFERIMENTOFASE3").Value = ""
                    RsTemp.Fields("RIFERIMENTOFASE4").Value = ""
                    RsTemp.Fields("RIFERIMENTOFASE5").Value = ""
                    RsTemp.Fields("RIFERIMENTOFASE6").Value = ""

                    RsTemp.Fields("VEICOLODATA").Value = ""
                    RsTemp.Fields("VEICOLOTOTALEPERCORSO").Value = ""
                    RsTemp.Fields("LETTO").Value = True

                End If

                ' The withholding fields and CAUSALE2 are cleared on every import, so a re-import
                ' whose header no longer has a withholding does not keep the old one.
                RsTemp.Fields("CAUSALE2").Value = ""
                RsTemp.Fields("TIPORITENUTA").Value = ""
                RsTemp.Fields("IMPORTORITENUTA").Value = ""
                RsTemp.Fields("ALIQUOTARITENUTA").Value = ""
                RsTemp.Fields("CAUSALEPAGAMENTO").Value = ""

                RsTemp.Fields("CAUSALE").Value = CausaleAB

                ' The currency note goes into CAUSALE1 only when a currency code is present.
                If Len(CodiceValutaLetta) > 0 Then

                    RsTemp.Fields("CAUSALE1").Value = "Gli importi dell'imponibile e dell'IVA delle singole righe e dei dati di riepilogo sono in Euro e solo l'importo totale della fattura si intende in valuta estera (AdE Faq n.64 del 19/07/2019)"

                End If

                ' Both withholding tables are emptied before they are refilled, so repeated
                ' imports do not pile up ENASARCO rows.
                Base.Execute(ConvSQL("DELETE * FROM R_Cassa_previdenziale WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'", True, False))
                Base.Execute(ConvSQL("DELETE * FROM R_DatiRitenuta WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'", True, False))

                ' The main withholding lives in T_DatiGenerali. Its type comes from
                ' TipoRitenutaGestionale or RT02. A missing payment reason only raises a modal
                ' warning, and the import goes on with an empty reason.
                If IsDBNull(RsTestate.Fields("IMPRITENUTA").Value) = False Then

                    If CDec(RsTestate.Fields("IMPRITENUTA").Value) <> 0 Then

                        RsTemp.Fields("TIPORITENUTA").Value = CodiceTipoRitenuta
                        RsTemp.Fields("IMPORTORITENUTA").Value = RsTestate.Fields("IMPRITENUTA").Value
                        RsTemp.Fields("ALIQUOTARITENUTA").Value = RsTestate.Fields("PERCRITACCONTO").Value
                        RsTemp.Fields("CAUSALEPAGAMENTO").Value = CAUSALERAGestionale

                        If Len(CAUSALERAGestionale) = 0 Then
                            MsgBox("Attenzione non è stata indicata nessuna causale di pagamento per ritenuta, prima di inviare il documento, accedere all'anagrafica azienda, indicare la causale e riconfermare il documento", MsgBoxStyle.Information, "Controllo")
                        End If

                    End If

                End If

                ' ENASARCO goes into R_DatiRitenuta as a single row numbered 1 with type RT04. Its
                ' own payment reason gets the same non-blocking warning when empty.
                If IsDBNull(RsTestate.Fields("IMPENASARCO").Value) = False Then

                    If CDec(RsTestate.Fields("IMPENASARCO").Value) <> 0 Then

                        RsRigheNetti = New ADODB.Recordset
                        RsRigheNetti.Open("SELECT * FROM R_DatiRitenuta WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, adOpenKeyset, adLockOptimistic)
                        RsRigheNetti.AddNew()
                        RsRigheNetti.Fields("NTESTATA").Value = NTestata
                        RsRigheNetti.Fields("CODICEAZ").Value = CodAnaAzienda

                        RsRigheNetti.Fields("NRIGO").Value = 1
                        RsRigheNetti.Fields("TIPORITENUTA").Value = "RT04"
                        RsRigheNetti.Fields("IMPORTORITENUTA").Value = RsTestate.Fields("IMPENASARCO").Value
                        RsRigheNetti.Fields("ALIQUOTARITENUTA").Value = RsTestate.Fields("PERCENASARCO").Value
                        RsRigheNetti.Fields("CAUSALEPAGAMENTO").Value = CAUSALERAGestionaleENA

                        If Len(CAUSALERAGestionaleENA) = 0 Then
                            MsgBox("Attenzione non è stata indicata nessuna causale di pagamento per ritenuta ENASARCO, prima di inviare il documento, accedere all'anagrafica azienda, indicare la causale e riconfermare il documento", MsgBoxStyle.Information, "Controllo")
                        End If


                        RsRigheNetti.Update()
                        RsRigheNetti.Close()
                        RsRigheNetti = Nothing

                    End If

                End If

                ' TD01 is the default, TIPODOC "2" in the source becomes TD04, and a non-empty
                ' TIPODOCFE replaces either. Example: TIPODOC 2 with TIPODOCFE TD24 ends up as
                ' TD24.
                RsTemp.Fields("TIPOAV").Value = "V"
                RsTemp.Fields("TIPODOC").Value = "TD01"
                If RsTestate.Fields("TIPODOC").Value = "2" Then RsTemp.Fields("TIPODOC").Value = "TD04"

                If RsTestate1.EOF = False Then

                    If IsDBNull(RsTestate1.Fields("TIPODOCFE").Value) = False Then

                        If Len(RsTestate1.Fields("TIPODOCFE").Value) > 0 Then RsTemp.Fields("TIPODOC").Value = RsTestate1.Fields("TIPODOCFE").Value

                    End If

                End If

                ' Stamp fields are cleared first and set only when BOLLO is positive. DIVISA is
                ' EUR unless a currency code is present, in which case its first three characters
                ' are used.
                RsTemp.Fields("IMPORTOBOLLO").Value = ""
                RsTemp.Fields("NUMEROBOLLO").Value = ""
                RsTemp.Fields("DIVISA").Value = "EUR"

                If RsTestate1.EOF = False Then

                    If IsDBNull(RsTestate1.Fields("CODICEVALUTA").Value) = False Then

                        If Len(RsTestate1.Fields("CODICEVALUTA").Value) > 0 Then

                            RsTemp.Fields("DIVISA").Value = Mid(RsTestate1.Fields("CODICEVALUTA").Value, 1, 3)

                        End If

                    End If

                    If IsDBNull(RsTestate1.Fields("BOLLO").Value) = False Then
                        If CDec(RsTestate1.Fields("BOLLO").Value) > 0 Then
                            RsTemp.Fields("IMPORTOBOLLO").Value = RsTestate1.Fields("BOLLO").Value
                            RsTemp.Fields("NUMEROBOLLO").Value = "DM-17-GIU-2014"
                        End If
                    End If


                End If

                ' DATA keeps the source value as read, while DATAREALE goes through CDate.
                ' DATARICEZIONE copies DATAREALE.
                RsTemp.Fields("DATA").Value = RsTestate.Fields("DATAFATTURA").Value
                RsTemp.Fields("DATAREALE").Value = CDate(RsTestate.Fields("DATAFATTURA").Value)
                RsTemp.Fields("DATARICEZIONE").Value = RsTemp.Fields("DATAREALE").Value
                RsTemp.Fields("NUMERO").Value = RsTestate.Fields("NUMEROFATTURA").Value & CodiceSezionale

                ' The total is copied without CalcolaCambio. Line prices, discounts and summary
                ' amounts, by contrast, are converted whenever a currency code is present.
                RsTemp.Fields("IMPORTOTOTALEDOCUMENTO").Value = RsTestate.Fields("TOTALEDOCUMENTO").Value

                RsTemp.Fields("ERRORI").Value = 0
                ' The source number saved here is what the lookup at the start of the method uses
                ' to recognise a re-import.
                RsTemp.Fields("NTESTATAABACO").Value = NTestataJalvevio
                RsTemp.Fields("ANNOABACO").Value = ""

                RsTemp.Update()
                RsTemp.Close()
                RsTemp = Nothing

                ' Lines, discounts and totals-level discounts for this NTestata are removed before
                ' the loop adds them again.
                Base.Execute(ConvSQL("DELETE * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'", True, False))
                Base.Execute(ConvSQL("DELETE * FROM R_ScontiMaggiorazione WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'", True, False))
                Base.Execute(ConvSQL("DELETE * FROM R_SCONTI WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'", True, False))

                Base.Close()
                Base.Open()

                ' Runs only after R_ScontiMaggiorazione and R_SCONTI have been emptied, so
                ' whatever it stores for this NTestata is not removed by those deletes.
                SalvaScontiMaggiorazioneSUTotDoc(NTestata, PERCENTUALESCONTO110, IMPORTOSCONTO110)

                Rigo = 1

                rigo1 = 1

                ' Walks the source lines in RIGO order. Each line exported to R_DATIBENISERVIZI
                ' may add child rows for article code, discounts, lot, size, colour and intent.
                Do While RsRighe.EOF = False

                    ' A null description skips the line without moving either counter. A blank one
                    ' advances both counters and exports nothing.
                    If IsDBNull(RsRighe.Fields("DescrizioneArt").Value) = False Then

                        If Len(Trim(RsRighe.Fields("DescrizioneArt").Value)) > 0 Then

                            ' The split-payment line is matched on its exact text. It is not
                            ' exported; it only turns on the flag that later puts the
                            ' split-payment wording into CAUSALE2 or CAUSALE4.
                            If RsRighe.Fields("DescrizioneArt").Value = "Scissione dei pagamenti art. 17ter DPR 633/72" Then

                                AziendaScissione = True

                            Else


                                ' Lines whose first 17 characters are three spaces followed by
                                ' 'Rif. ddt num. ' are dropped without moving the counters.
                                ' Delivery notes are handled separately at the end.
                                If Mid(RsRighe.Fields("DescrizioneArt").Value, 1, 17) <> "   Rif. ddt num. " Then

                                    RsTemp = New ADODB.Recordset
                                    ' A RIGHINETTI row for the same RIGO supplies alternative
                                    ' prices and discount amounts. Whether it exists decides
                                    ' several branches below, and it is closed at the end of the
                                    ' line.
                                    RsTemp.Open("SELECT * FROM RIGHINETTI WHERE NTESTATA=" & NTestataJalvevio & " AND CODICEAZ=" & CodiceAzG & " AND Rigo=" & RsRighe.Fields("RIGO").Value & "", BaseMAG, adOpenKeyset, adLockReadOnly)


                                    RsRigheNetti = New ADODB.Recordset

                                    ' Opened on the whole document only so that AddNew can be
                                    ' called. The new row's NRIGO is not set here.
                                    RsRigheNetti.Open("SELECT * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, adOpenKeyset, adLockOptimistic)

                                    RsRigheNetti.AddNew()
                                    RsRigheNetti.Fields("TIPOCESSIONEPRESTAZIONE").Value = ""
                                    RsRigheNetti.Fields("RITENUTA").Value = ""
                                    RsRigheNetti.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = ""
                                    RsRigheNetti.Fields("DATAINIZIOPERIODO").Value = ""
                                    RsRigheNetti.Fields("DATAFINEPERIODO").Value = ""
                                    RsRigheNetti.Fields("TIPOCESSIONEPRESTAZIONE").Value = ""
                                    RsRigheNetti.Fields("NTESTATA").Value = NTestata
                                    RsRigheNetti.Fields("codiceaz").Value = CodAnaAzienda
                                    ' rigo1 gives the line number. It is not the source RIGO, so
                                    ' the dropped lines leave no gaps in it.
                                    RsRigheNetti.Fields("NUMEROLINEA").Value = rigo1

                                    ' The description is cut to the column size before
                                    ' ControlloCaratteri processes it.
                                    RsRigheNetti.Fields("DESCRIZIONE").Value = ControlloCaratteri(Mid(RsRighe.Fields("DescrizioneArt").Value, 1, RsRigheNetti.Fields("DESCRIZIONE").DefinedSize), False)
                                    RsRigheNetti.Fields("PREZZOUNITARIO").Value = RsRighe.Fields("Prezzo").Value
                                    RsRigheNetti.Fields("PREZZOTOTALE").Value = RsRighe.Fields("ImportoNetto").Value
                                    RsRigheNetti.Fields("ALIQUOTAIVA").Value = RsRighe.Fields("Aliquota").Value

                                    RsRigheNetti.Fields("NATURA").Value = TrovaNatura(RsRighe.Fields("CodiceIVA").Value)

                                    ' The quantity is handled as text and cut to the size of the
                                    ' QTA column.
                                    RsRigheNetti.Fields("QTA").Value = Mid(RsRighe.Fields("qta").Value, 1, RsRigheNetti.Fields("qta").DefinedSize)
                                    RsRigheNetti.Fields("UM").Value = RsRighe.Fields("um").Value



                                    ' These three VAT codes only set flags, and each flag later
                                    ' adds its own text to the causali.
                                    If RsRighe.Fields("CODICEIVA").Value = "CMV" Then AziendaMinimi = True
                                    If RsRighe.Fields("CODICEIVA").Value = "CMX" Then AziendaVantaggio = True
                                    If RsRighe.Fields("CODICEIVA").Value = "FOR" Then AziendaForfettari = True

                                    ' The exemption flag is set only when the customer has an
                                    ' exemption code and this line uses the same code.
                                    If Len(IVAEsenzione110) > 0 Then

                                        If RsRighe.Fields("CODICEIVA").Value = IVAEsenzione110 Then

                                            Azienda110Esente = True

                                        End If

                                    End If

                                    ' A RIGHINETTI row replaces both prices and always marks the
                                    ' document as VAT-inclusive. Without one, a positive
                                    ' IMPORTOIVATO is enough to set the same flag.
                                    If RsTemp.EOF = False Then

                                        AziendaPrezziIvati = True

                                        RsRigheNetti.Fields("PREZZOUNITARIO").Value = RsTemp.Fields("Prezzo").Value
                                        RsRigheNetti.Fields("PREZZOTOTALE").Value = RsTemp.Fields("ImportoNetto").Value

                                    Else

                                        If IsDBNull(RsRighe.Fields("IMPORTOIVATO").Value) = False Then

                                            If CDec(RsRighe.Fields("IMPORTOIVATO").Value) > 0 Then AziendaPrezziIvati = True

                                        End If

                                    End If


                                    ' A zero rate with no nature from TrovaNatura gets N2.2. That
                                    ' pair also arms VerificaFatturaArt17159.
                                    If CDec(RsRigheNetti.Fields("ALIQUOTAIVA").Value) = 0 Then
                                        If Len(RsRigheNetti.Fields("NATURA").Value) = 0 Then
                                            RsRigheNetti.Fields("NATURA").Value = "N2.2"
                                        End If
                                    End If

                                    If CDec(RsRigheNetti.Fields("ALIQUOTAIVA").Value) = 0 Then

                                        If RsRigheNetti.Fields("NATURA").Value = "N2.2" Then

                                            VerificaFatturaArt17159 = True

                                        End If

                                    End If

                                    ' Conversion comes after the rate and nature checks and
                                    ' changes only the two prices.
                                    If Len(CodiceValutaLetta) > 0 Then

                                        RsRigheNetti.Fields("PREZZOUNITARIO").Value = CalcolaCambio(RsRigheNetti.Fields("PREZZOUNITARIO").Value, CambioLetto, NumeroDecimaliValuta)
                                        RsRigheNetti.Fields("PREZZOTOTALE").Value = CalcolaCambio(RsRigheNetti.Fields("PREZZOTOTALE").Value, CambioLetto, NumeroDecimaliValuta)

                                    End If

                                    ' NRIGO is read back only after Update has stored the row,
                                    ' since this code never sets it.
                                    RsRigheNetti.Update()

                                    ExportParzialeJalvevio = False

                                    If CDec(RsRigheNetti.Fields("ALIQUOTAIVA").Value) = 0 Then

                                        If RsRigheNetti.Fields("NATURA").Value = "N3.5" Then

                                            ExportParzialeJalvevio = True

                                        End If

                                    End If

                                    ricRigheNetti = RsRigheNetti.Fields("NRIGO").Value
                                    RsRigheNetti.Close()
                                    RsRigheNetti = Nothing

                                    ' The article code is upserted per line on NRIGOPRINCIPALE,
                                    ' typed CODICE and cut to 35 characters.
                                    If IsDBNull(RsRighe.Fields("CODICEART").Value) = False Then

                                        If Len(RsRighe.Fields("CODICEART").Value) > 0 Then

                                            RsRigheNetti = New ADODB.Recordset
                                            RsRigheNetti.Open("SELECT * FROM R_Articolifornitore WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'  AND NRIGOPRINCIPALE=" & ricRigheNetti & "", Base, adOpenKeyset, adLockOptimistic)

                                            If RsRigheNetti.EOF = True Then
                                                RsRigheNetti.AddNew()
                                                RsRigheNetti.Fields("CODICEAZ").Value = CodAnaAzienda
                                                RsRigheNetti.Fields("NTESTATA").Value = NTestata
                                                RsRigheNetti.Fields("NRIGOPRINCIPALE").Value = ricRigheNetti
                                            End If

                                            RsRigheNetti.Fields("NRIGO").Value = Rigo
                                            RsRigheNetti.Fields("CODICETIPO").Value = "CODICE"
                                            RsRigheNetti.Fields("CODICEVALORE").Value = Mid(RsRighe.Fields("CODICEART").Value, 1, 35)

                                            RsRigheNetti.Update()
                                            RsRigheNetti.Close()
                                            RsRigheNetti = Nothing

                                        End If

                                    End If

                                    ' ImportoScontoRigaLetto carries the running total of the
                                    ' per-unit discounts already written, before currency
                                    ' conversion, into the next cascade step, and starts at 0 on
                                    ' each line. With Prezzo 100, a first discount of 10 and a
                                    ' second of 9, PSc2 is applied to 90 and PSc3 to 81.
                                    ImportoScontoRigaLetto = 0 'AGGIUNTO IL 13/05/2017

                                    ' A non-zero PSc gives a percentage discount. Only when PSc is
                                    ' non-null and exactly zero is the amount discount ImportoSc
                                    ' tried; a null PSc skips both.
                                    If IsDBNull(RsRighe.Fields("PSc").Value) = False Then

                                        If CDec(RsRighe.Fields("PSc").Value) <> 0 Then

                                            RsRigheNetti = New ADODB.Recordset
                                            RsRigheNetti.Open("SELECT * FROM R_ScontiMaggiorazione WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'  AND NRIGOPRINCIPALE=" & ricRigheNetti & "", Base, adOpenKeyset, adLockOptimistic)

                                            RsRigheNetti.AddNew()
                                            RsRigheNetti.Fields("CODICEAZ").Value = CodAnaAzienda
                                            RsRigheNetti.Fields("NTESTATA").Value = NTestata
                                            RsRigheNetti.Fields("NRIGOPRINCIPALE").Value = ricRigheNetti
                                            RsRigheNetti.Fields("NRIGO").Value = Rigo
                                            RsRigheNetti.Fields("TIPOSCONTO").Value = "SC"
                                            RsRigheNetti.Fields("PERCENTUALESCONTO").Value = RsRighe.Fields("PSc").Value
                                            ' The per-unit amount comes from
                                            ' ConvertiScontoAPrezzoUnitario applied to the
                                            ' RIGHIDOC price. When a RIGHINETTI row exists, its
                                            ' price is used instead.
                                            RsRigheNetti.Fields("IMPORTOSCONTO").Value = ConvertiScontoAPrezzoUnitario(RsRighe.Fields("Prezzo").Value, RsRighe.Fields("PSc").Value)

                                            If RsTemp.EOF = False Then

                                                RsRigheNetti.Fields("IMPORTOSCONTO").Value = ConvertiScontoAPrezzoUnitario(RsTemp.Fields("Prezzo").Value, RsRighe.Fields("PSc").Value)

                                            End If

                                            ImportoScontoRigaLetto = ImportoScontoRigaLetto + CDec(RsRigheNetti.Fields("IMPORTOSCONTO").Value) 'AGGIUNTO IL 13/05/2017

                                            If Len(CodiceValutaLetta) > 0 Then

                                                RsRigheNetti.Fields("IMPORTOSCONTO").Value = CalcolaCambio(RsRigheNetti.Fields("IMPORTOSCONTO").Value, CambioLetto, NumeroDecimaliValuta)

                                            End If

                                            RsRigheNetti.Update()
                                            RsRigheNetti.Close()
                                            RsRigheNetti = Nothing

                                            ' Each discount or other-data row takes the current
                                            ' Rigo and then advances it, so the child rows of one
                                            ' document never share a number.
                                            Rigo = Rigo + 1

                                        Else

                                            If IsDBNull(RsRighe.Fields("ImportoSc").Value) = False Then

                                                If CDec(RsRighe.Fields("ImportoSc").Value) <> 0 Then

                                                    RsRigheNetti = New ADODB.Recordset

                                                    RsRigheNetti.Open("SELECT * FROM R_ScontiMaggiorazione WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'  AND NRIGOPRINCIPALE=" & ricRigheNetti & "", Base, adOpenKeyset, adLockOptimistic)

                                                    RsRigheNetti.AddNew()
                                                    RsRigheNetti.Fields("CODICEAZ").Value = CodAnaAzienda
                                                    RsRigheNetti.Fields("NTESTATA").Value = NTestata
                                                    RsRigheNetti.Fields("NRIGOPRINCIPALE").Value = ricRigheNetti
                                                    RsRigheNetti.Fields("NRIGO").Value = Rigo
                                                    RsRigheNetti.Fields("TIPOSCONTO").Value = "SC"

                                                    ' An amount discount is stored with the percentage
                                                    ' as the text 0,00.
                                                    RsRigheNetti.Fields("PERCENTUALESCONTO").Value = "0,00"

                                                    RsRigheNetti.Fields("IMPORTOSCONTO").Value = RsRighe.Fields("ImportoSc").Value


                                                    ' The total discount is split per unit when the
                                                    ' quantity is numeric and not zero. Example:
                                                    ' ImportoSc 12 with qta 5 gives FormatNumber(2.4,
                                                    ' 2), which is 2.40 in the current locale. A zero or
                                                    ' non-numeric quantity leaves the whole amount.
                                                    If Len(RsRighe.Fields("qta").Value) > 0 Then

                                                        If IsNumeric(RsRighe.Fields("qta").Value) = True Then

                                                            If CDec(RsRighe.Fields("qta").Value) <> 0 Then

                                                                RsRigheNetti.Fields("IMPORTOSCONTO").Value = FormatNumber(CDec(RsRighe.Fields("ImportoSc").Value) / CDec(RsRighe.Fields("qta").Value), 2)

                                                            End If

                                                        End If

                                                    End If

                                                    ' When RIGHINETTI exists, its ImportoSc replaces the
                                                    ' amount, and it is divided by the same RIGHIDOC
                                                    ' quantity.
                                                    If RsTemp.EOF = False Then

                                                        If IsDBNull(RsRighe.Fields("PSc").Value) = False Then

                                                            RsRigheNetti.Fields("IMPORTOSCONTO").Value = RsTemp.Fields("ImportoSc").Value

                                                            If Len(RsRighe.Fields("qta").Value) > 0 Then

                                                                If IsNumeric(RsRighe.Fields("qta").Value) = True Then

                                                                    If CDec(RsRighe.Fields("qta").Value) <> 0 Then

                                                                        RsRigheNetti.Fields("IMPORTOSCONTO").Value = FormatNumber(CDec(RsTemp.Fields("ImportoSc").Value) / CDec(RsRighe.Fields("qta").Value), 2)

                                                                    End If

                                                                End If

                                                            End If

                                                        End If

                                                    End If

                                                    ' Amount discounts also feed the running total.
                                                    ' Example: Prezzo 50, ImportoSc 10 and qta 2 give 5
                                                    ' per unit, so PSc2 is then applied to 45.
                                                    ImportoScontoRigaLetto = ImportoScontoRigaLetto + CDec(RsRigheNetti.Fields("IMPORTOSCONTO").Value) 'AGGIUNTO IL 13/05/2017

                                                    If Len(CodiceValutaLetta) > 0 Then

                                                        RsRigheNetti.Fields("IMPORTOSCONTO").Value = CalcolaCambio(RsRigheNetti.Fields("IMPORTOSCONTO").Value, CambioLetto, NumeroDecimaliValuta)

                                                    End If

                                                    RsRigheNetti.Update()
                                                    RsRigheNetti.Close()
                                                    RsRigheNetti = Nothing

                                                    Rigo = Rigo + 1

                                                End If

                                            End If

                                        End If

                                    End If

                                    ' The second and third percentages use the same cascade. Each
                                    ' reads the price net of every per-unit discount already
                                    ' written for this line, taken from RIGHINETTI when that row
                                    ' exists.
                                    If IsDBNull(RsRighe.Fields("PSc2").Value) = False Then

                                        If CDec(RsRighe.Fields("PSc2").Value) <> 0 Then

                                            RsRigheNetti = New ADODB.Recordset

                                            RsRigheNetti.Open("SELECT * FROM R_ScontiMaggiorazione WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'  AND NRIGOPRINCIPALE=" & ricRigheNetti & "", Base, adOpenKeyset, adLockOptimistic)

                                            RsRigheNetti.AddNew()
                                            RsRigheNetti.Fields("CODICEAZ").Value = CodAnaAzienda
                                            RsRigheNetti.Fields("NTESTATA").Value = NTestata
                                            RsRigheNetti.Fields("NRIGOPRINCIPALE").Value = ricRigheNetti
                                            RsRigheNetti.Fields("NRIGO").Value = Rigo
                                            RsRigheNetti.Fields("TIPOSCONTO").Value = "SC"
                                            RsRigheNetti.Fields("PERCENTUALESCONTO").Value = RsRighe.Fields("PSc2").Value
                                            RsRigheNetti.Fields("IMPORTOSCONTO").Value = ConvertiScontoAPrezzoUnitario(RsRighe.Fields("Prezzo").Value - ImportoScontoRigaLetto, RsRighe.Fields("PSc2").Value)

                                            If RsTemp.EOF = False Then

                                                RsRigheNetti.Fields("IMPORTOSCONTO").Value = ConvertiScontoAPrezzoUnitario(RsTemp.Fields("Prezzo").Value - ImportoScontoRigaLetto, RsRighe.Fields("PSc2").Value)

                                            End If

                                            ImportoScontoRigaLetto = ImportoScontoRigaLetto + CDec(RsRigheNetti.Fields("IMPORTOSCONTO").Value) 'AGGIUNTO IL 13/05/2017

                                            If Len(CodiceValutaLetta) > 0 Then

                                                RsRigheNetti.Fields("IMPORTOSCONTO").Value = CalcolaCambio(RsRigheNetti.Fields("IMPORTOSCONTO").Value, CambioLetto, NumeroDecimaliValuta)

                                            End If

                                            RsRigheNetti.Update()
                                            RsRigheNetti.Close()
                                            RsRigheNetti = Nothing

                                            Rigo = Rigo + 1

                                        End If

                                    End If

                                    If IsDBNull(RsRighe.Fields("PSc3").Value) = False Then

                                        If CDec(RsRighe.Fields("PSc3").Value) <> 0 Then

                                            RsRigheNetti = New ADODB.Recordset
                                            RsRigheNetti.Open("SELECT * FROM R_ScontiMaggiorazione WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'  AND NRIGOPRINCIPALE=" & ricRigheNetti & "", Base, adOpenKeyset, adLockOptimistic)

                                            RsRigheNetti.AddNew()
                                            RsRigheNetti.Fields("CODICEAZ").Value = CodAnaAzienda
                                            RsRigheNetti.Fields("NTESTATA").Value = NTestata
                                            RsRigheNetti.Fields("NRIGOPRINCIPALE").Value = ricRigheNetti
                                            RsRigheNetti.Fields("NRIGO").Value = Rigo
                                            RsRigheNetti.Fields("TIPOSCONTO").Value = "SC"
                                            RsRigheNetti.Fields("PERCENTUALESCONTO").Value = RsRighe.Fields("PSc3").Value
                                            RsRigheNetti.Fields("IMPORTOSCONTO").Value = ConvertiScontoAPrezzoUnitario(RsRighe.Fields("Prezzo").Value - ImportoScontoRigaLetto, RsRighe.Fields("PSc3").Value)

                                            If RsTemp.EOF = False Then

                                                RsRigheNetti.Fields("IMPORTOSCONTO").Value = ConvertiScontoAPrezzoUnitario(RsTemp.Fields("Prezzo").Value - ImportoScontoRigaLetto, RsRighe.Fields("PSc3").Value)

                                            End If

                                            ImportoScontoRigaLetto = ImportoScontoRigaLetto + CDec(RsRigheNetti.Fields("IMPORTOSCONTO").Value) 'AGGIUNTO IL 13/05/2017

                                            If Len(CodiceValutaLetta) > 0 Then

                                                RsRigheNetti.Fields("IMPORTOSCONTO").Value = CalcolaCambio(RsRigheNetti.Fields("IMPORTOSCONTO").Value, CambioLetto, NumeroDecimaliValuta)

                                            End If

                                            RsRigheNetti.Update()
                                            RsRigheNetti.Close()
                                            RsRigheNetti = Nothing

                                            Rigo = Rigo + 1

                                        End If

                                    End If

                                    ' Lot, size and colour each become an R_altriDatiGestionali
                                    ' row when non-empty. They are typed Lotto, Taglia and Colore,
                                    ' with empty number and date.
                                    If IsDBNull(RsRighe.Fields("DESCLOTTO").Value) = False Then

                                        If Len(RsRighe.Fields("DESCLOTTO").Value) > 0 Then

                                            RsRigheNetti = New ADODB.Recordset
                                            RsRigheNetti.Open("SELECT * FROM R_altriDatiGestionali WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'  AND NRIGOPRINCIPALE=" & ricRigheNetti & "", Base, adOpenKeyset, adLockOptimistic)

                                            RsRigheNetti.AddNew()
                                            RsRigheNetti.Fields("CODICEAZ").Value = CodAnaAzienda
                                            RsRigheNetti.Fields("NTESTATA").Value = NTestata
                                            RsRigheNetti.Fields("NRIGOPRINCIPALE").Value = ricRigheNetti
                                            RsRigheNetti.Fields("NRIGO").Value = Rigo
                                            RsRigheNetti.Fields("TIPODATO").Value = "Lotto"
                                            RsRigheNetti.Fields("RIFERIMENTOTESTO").Value = RsRighe.Fields("DESCLOTTO").Value
                                            RsRigheNetti.Fields("RIFERIMENTONUMERO").Value = ""
                                            RsRigheNetti.Fields("RIFERIMENTODATA").Value = ""
                                            RsRigheNetti.Update()
                                            RsRigheNetti.Close()
                                            RsRigheNetti = Nothing

                                            Rigo = Rigo + 1

                                        End If

                                    End If

                                    If IsDBNull(RsRighe.Fields("TAGLIA").Value) = False Then

                                        If Len(RsRighe.Fields("TAGLIA").Value) > 0 Then

                                            RsRigheNetti = New ADODB.Recordset
                                            RsRigheNetti.Open("SELECT * FROM R_altriDatiGestionali WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'  AND NRIGOPRINCIPALE=" & ricRigheNetti & "", Base, adOpenKeyset, adLockOptimistic)

                                            RsRigheNetti.AddNew()
                                            RsRigheNetti.Fields("CODICEAZ").Value = CodAnaAzienda
                                            RsRigheNetti.Fields("NTESTATA").Value = NTestata
                                            RsRigheNetti.Fields("NRIGOPRINCIPALE").Value = ricRigheNetti
                                            RsRigheNetti.Fields("NRIGO").Value = Rigo
                                            RsRigheNetti.Fields("TIPODATO").Value = "Taglia"
                                            RsRigheNetti.Fields("RIFERIMENTOTESTO").Value = RsRighe.Fields("TAGLIA").Value
                                            RsRigheNetti.Fields("RIFERIMENTONUMERO").Value = ""
                                            RsRigheNetti.Fields("RIFERIMENTODATA").Value = ""
                                            RsRigheNetti.Update()
                                            RsRigheNetti.Close()
                                            RsRigheNetti = Nothing

                                            Rigo = Rigo + 1

                                        End If

                                    End If

                                    If IsDBNull(RsRighe.Fields("COLORE").Value) = False Then

                                        If Len(RsRighe.Fields("COLORE").Value) > 0 Then

                                            RsRigheNetti = New ADODB.Recordset
                                            RsRigheNetti.Open("SELECT * FROM R_altriDatiGestionali WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'  AND NRIGOPRINCIPALE=" & ricRigheNetti & "", Base, adOpenKeyset, adLockOptimistic)

                                            RsRigheNetti.AddNew()
                                            RsRigheNetti.Fields("CODICEAZ").Value = CodAnaAzienda
                                            RsRigheNetti.Fields("NTESTATA").Value = NTestata
                                            RsRigheNetti.Fields("NRIGOPRINCIPALE").Value = ricRigheNetti
                                            RsRigheNetti.Fields("NRIGO").Value = Rigo
                                            RsRigheNetti.Fields("TIPODATO").Value = "Colore"
                                            RsRigheNetti.Fields("RIFERIMENTOTESTO").Value = RsRighe.Fields("COLORE").Value
                                            RsRigheNetti.Fields("RIFERIMENTONUMERO").Value = ""
                                            RsRigheNetti.Fields("RIFERIMENTODATA").Value = ""
                                            RsRigheNetti.Update()
                                            RsRigheNetti.Close()
                                            RsRigheNetti = Nothing

                                            Rigo = Rigo + 1

                                        End If

                                    End If


                                    ' The customer's intent protocol and date are attached only to
                                    ' lines flagged as N3.5 with a zero rate.
                                    If Len(IntentoCessionarioCommittente) > 0 And ExportParzialeJalvevio Then

                                        RsRigheNetti = New ADODB.Recordset
                                        RsRigheNetti.Open("SELECT * FROM R_altriDatiGestionali WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'  AND NRIGOPRINCIPALE=" & ricRigheNetti & "", Base, adOpenKeyset, adLockOptimistic)

                                        RsRigheNetti.AddNew()
                                        RsRigheNetti.Fields("CODICEAZ").Value = CodAnaAzienda
                                        RsRigheNetti.Fields("NTESTATA").Value = NTestata
                                        RsRigheNetti.Fields("NRIGOPRINCIPALE").Value = ricRigheNetti
                                        RsRigheNetti.Fields("NRIGO").Value = Rigo
                                        RsRigheNetti.Fields("TIPODATO").Value = "INTENTO"
                                        RsRigheNetti.Fields("RIFERIMENTOTESTO").Value = IntentoCessionarioCommittente
                                        RsRigheNetti.Fields("RIFERIMENTONUMERO").Value = ""
                                        RsRigheNetti.Fields("RIFERIMENTODATA").Value = DataIntentoCessionarioCommittente
                                        RsRigheNetti.Update()
                                        RsRigheNetti.Close()
                                        RsRigheNetti = Nothing

                                        Rigo = Rigo + 1

                                    End If

                                    ' The RIGHINETTI recordset is closed for each exported line.
                                    ' The blank-line branch never opens it.
                                    RsTemp.Close()
                                    RsTemp = Nothing

                                    ' After all child rows, each exported line moves rigo1 by one
                                    ' and Rigo by one more.
                                    rigo1 = rigo1 + 1

                                    Rigo = Rigo + 1

                                End If

                            End If

                        Else

                            rigo1 = rigo1 + 1

                            Rigo = Rigo + 1

                        End If

                    End If

                    RsRighe.MoveNext()

                Loop

                ' A null AZALIMENTARE leaves the food-company text out of the causali.
                If RsTestate1.EOF = False Then

                    If IsDBNull(RsTestate1.Fields("AZALIMENTARE").Value) = False Then

                        AziendaAlimentare = RsTestate1.Fields("AZALIMENTARE").Value

                    End If

                    ' Non-zero bank charges become one extra line with type AC. It takes the
                    ' highest positive rate among the lines already saved, together with that
                    ' line's nature. Example: lines at 10 and 22 give 22.
                    If IsDBNull(RsTestate1.Fields("SPESEBANCA").Value) = False Then

                        If CDec(RsTestate1.Fields("SPESEBANCA").Value) <> 0 Then

                            Dim AliquotaSpesebanca As Decimal = 0
                            Dim NaturaSpeseBanca As String = "N2.2"

                            RsRigheNetti = New ADODB.Recordset
                            RsRigheNetti.Open("SELECT ALIQUOTAIVA, NATURA FROM R_DATIBENISERVIZI WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, adOpenKeyset, adLockOptimistic)

                            Do While RsRigheNetti.EOF = False

                                If Len(RsRigheNetti.Fields("ALIQUOTAIVA").Value) > 0 Then

                                    If IsNumeric(RsRigheNetti.Fields("ALIQUOTAIVA").Value) = True Then

                                        If CDec(RsRigheNetti.Fields("ALIQUOTAIVA").Value) > AliquotaSpesebanca Then

                                            AliquotaSpesebanca = RsRigheNetti.Fields("ALIQUOTAIVA").Value
                                            NaturaSpeseBanca = RsRigheNetti.Fields("NATURA").Value

                                        End If

                                    End If

                                End If

                                RsRigheNetti.MoveNext()

                            Loop

                            RsRigheNetti.Close()
                            RsRigheNetti = Nothing

                            ' When no positive rate exists, the first numeric rate found is used,
                            ' which can only be 0 here, together with that row's nature. With no
                            ' lines at all, the line keeps 0 and N2.2.
                            If AliquotaSpesebanca = 0 Then

                                RsRigheNetti = New ADODB.Recordset
                                RsRigheNetti.Open("SELECT ALIQUOTAIVA, NATURA FROM R_DATIBENISERVIZI WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, adOpenKeyset, adLockOptimistic)

                                Do While RsRigheNetti.EOF = False

                                    If Len(RsRigheNetti.Fields("ALIQUOTAIVA").Value) > 0 Then

                                        If IsNumeric(RsRigheNetti.Fields("ALIQUOTAIVA").Value) = True Then

                                            AliquotaSpesebanca = RsRigheNetti.Fields("ALIQUOTAIVA").Value
                                            NaturaSpeseBanca = RsRigheNetti.Fields("NATURA").Value

                                            ' MoveLast followed by the loop's MoveNext leaves the
                                            ' cursor at EOF, so the scan stops at the first usable
                                            ' row.
                                            RsRigheNetti.MoveLast()

                                        End If

                                    End If

                                    RsRigheNetti.MoveNext()

                                Loop

                                RsRigheNetti.Close()
                                RsRigheNetti = Nothing


                            End If

                            RsRigheNetti = New ADODB.Recordset
                            RsRigheNetti.Open("SELECT * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, adOpenKeyset, adLockOptimistic)

                            RsRigheNetti.AddNew()
                            RsRigheNetti.Fields("TIPOCESSIONEPRESTAZIONE").Value = "AC"
                            RsRigheNetti.Fields("RITENUTA").Value = ""
                            RsRigheNetti.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = ""
                            RsRigheNetti.Fields("DATAINIZIOPERIODO").Value = ""
                            RsRigheNetti.Fields("DATAFINEPERIODO").Value = ""
                            RsRigheNetti.Fields("TIPOCESSIONEPRESTAZIONE").Value = "AC"
                            RsRigheNetti.Fields("NTESTATA").Value = NTestata
                            RsRigheNetti.Fields("codiceaz").Value = CodAnaAzienda
                            ' Numbered after the last goods line. The charge amount goes in
                            ' without CalcolaCambio.
                            RsRigheNetti.Fields("NUMEROLINEA").Value = rigo1

                            RsRigheNetti.Fields("DESCRIZIONE").Value = "Spese bancarie"
                            RsRigheNetti.Fields("PREZZOUNITARIO").Value = RsTestate1.Fields("SPESEBANCA").Value
                            RsRigheNetti.Fields("PREZZOTOTALE").Value = RsTestate1.Fields("SPESEBANCA").Value
                            RsRigheNetti.Fields("ALIQUOTAIVA").Value = AliquotaSpesebanca
                            RsRigheNetti.Fields("RITENUTA").Value = ""
                            RsRigheNetti.Fields("NATURA").Value = NaturaSpeseBanca
                            RsRigheNetti.Fields("QTA").Value = ""
                            RsRigheNetti.Fields("UM").Value = ""

                            RsRigheNetti.Update()
                            RsRigheNetti.Close()
                            RsRigheNetti = Nothing

                            Rigo = Rigo + 1

                            rigo1 = rigo1 + 1

                        End If


                    End If

                End If

                ' Runs after every line, the bank-charge line included, has been saved.
                Call SistemaDecimaliRigheImportate(NTestata)

                If RsTestate1.EOF = False Then

                    If IsDBNull(RsTestate1.Fields("ESIGIBILITA").Value) = False Then

                        Esigibilita = RsTestate1.Fields("ESIGIBILITA").Value

                    End If

                End If

                ' The summary rows are rebuilt from the five fixed header slots, numbered from 1.
                Base.Execute(ConvSQL("DELETE * FROM R_DATIRIEPILOGO WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'", True, False))

                Base.Close()
                Base.Open()

                Rigo = 1
                RsTemp = New ADODB.Recordset
                RsTemp.Open("SELECT * FROM R_DATIRIEPILOGO WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, adOpenKeyset, adLockOptimistic)


                ' A slot is used only when its CodIVA is non-empty. Its rate, taxable amount and
                ' tax come from the matching numbered header fields.
                If IsDBNull(RsTestate.Fields("CodIVA1").Value) = False Then

                    If Len(RsTestate.Fields("CodIVA1").Value) > 0 Then

                        RsTemp.AddNew()
                        RsTemp.Fields("NTESTATA").Value = NTestata
                        RsTemp.Fields("CODICEAZ").Value = CodAnaAzienda
                        RsTemp.Fields("NRIGO").Value = Rigo
                        RsTemp.Fields("ALIQUOTAIVA").Value = RsTestate.Fields("ALIQUOTA1").Value
                        RsTemp.Fields("NATURA").Value = TrovaNatura(RsTestate.Fields("CodIVA1").Value)
                        RsTemp.Fields("SPESEACCESSORIE").Value = "0"
                        ' The rounding is computed from the source taxable amount before the
                        ' currency handling below gets a chance to replace it.
                        RsTemp.Fields("ARROTONDAMENTO").Value = CalcolaArrotondamentoPerGestionali(NTestata, RsTestate.Fields("IMPONIBILE1").Value, RsTestate.Fields("ALIQUOTA1").Value, RsTemp.Fields("NATURA").Value, AziendaPrezziIvati)
                        RsTemp.Fields("IMPONIBILEIMPORTO").Value = RsTestate.Fields("IMPONIBILE1").Value
                        RsTemp.Fields("IMPOSTA").Value = RsTestate.Fields("IMPOSTA1").Value
                        RsTemp.Fields("ESIGIBILITAIVA").Value = ""
                        If RsTestate1.EOF = False AndAlso IsDBNull(RsTestate1.Fields("SP").Value) = False Then
                            If RsTestate1.Fields("SP").Value = True Then
                                RsTemp.Fields("ESIGIBILITAIVA").Value = "S"
                            End If
                        End If
                        If RsTemp.Fields("ESIGIBILITAIVA").Value = "" Then
                            RsTemp.Fields("ESIGIBILITAIVA").Value = Esigibilita
                        End If

                        RsTemp.Fields("RIFERIMENTONORMATIVO").Value = TrovaDescrizioneIVA(RsTestate.Fields("CodIVA1").Value)
                        RsTemp.Fields("FORZATURA").Value = False

                        ' With a currency code, the amounts are converted, and the rounding is
                        ' then recomputed on the converted taxable amount. That recomputed value
                        ' overwrites the converted one.
                        If Len(CodiceValutaLetta) > 0 Then

                            RsTemp.Fields("ARROTONDAMENTO").Value = CalcolaCambio(RsTemp.Fields("ARROTONDAMENTO").Value, CambioLetto, NumeroDecimaliValuta)
                            RsTemp.Fields("IMPONIBILEIMPORTO").Value = CalcolaCambio(RsTemp.Fields("IMPONIBILEIMPORTO").Value, CambioLetto, NumeroDecimaliValuta)
                            RsTemp.Fields("IMPOSTA").Value = CalcolaCambio(RsTemp.Fields("IMPOSTA").Value, CambioLetto, NumeroDecimaliValuta)
                            RsTemp.Fields("ARROTONDAMENTO").Value = CalcolaArrotondamentoPerGestionali(NTestata, CalcolaCambio(RsTestate.Fields("IMPONIBILE1").Value, CambioLetto, NumeroDecimaliValuta), RsTestate.Fields("ALIQUOTA1").Value, RsTemp.Fields("NATURA").Value, AziendaPrezziIvati)

                        End If

                        RsTemp.Update()

                        ' A summary slot that already carries a zero rate with N2.2 cancels the
                        ' extra N2.2 row added after the slots.
                        If CDec(RsTemp.Fields("ALIQUOTAIVA").Value) = 0 Then

                            If RsTemp.Fields("NATURA").Value = "N2.2" Then

                                VerificaFatturaArt17159 = False

                            End If

                        End If

                        Rigo = Rigo + 1

                    End If

                End If

                ' Same steps as the first slot, reading CodIVA2, ALIQUOTA2, IMPONIBILE2 and
                ' IMPOSTA2.
                If IsDBNull(RsTestate.Fields("CodIVA2").Value) = False Then

                    If Len(RsTestate.Fields("CodIVA2").Value) > 0 Then

                        RsTemp.AddNew()
                        RsTemp.Fields("NTESTATA").Value = NTestata
                        RsTemp.Fields("CODICEAZ").Value = CodAnaAzienda
                        RsTemp.Fields("NRIGO").Value = Rigo
                        RsTemp.Fields("ALIQUOTAIVA").Value = RsTestate.Fields("ALIQUOTA2").Value
                        RsTemp.Fields("NATURA").Value = TrovaNatura(RsTestate.Fields("CodIVA2").Value)
                        RsTemp.Fields("SPESEACCESSORIE").Value = "0"
                        RsTemp.Fields("ARROTONDAMENTO").Value = CalcolaArrotondamentoPerGestionali(NTestata, RsTestate.Fields("IMPONIBILE2").Value, RsTestate.Fields("ALIQUOTA2").Value, RsTemp.Fields("NATURA").Value, AziendaPrezziIvati)
                        RsTemp.Fields("IMPONIBILEIMPORTO").Value = RsTestate.Fields("IMPONIBILE2").Value
                        RsTemp.Fields("IMPOSTA").Value = RsTestate.Fields("IMPOSTA2").Value
                        RsTemp.Fields("ESIGIBILITAIVA").Value = ""
                        If RsTestate1.EOF = False AndAlso IsDBNull(RsTestate1.Fields("SP").Value) = False Then

                            If RsTestate1.Fields("SP").Value = True Then

                                RsTemp.Fields("ESIGIBILITAIVA").Value = "S"

                            End If

                        End If
                        If RsTemp.Fields("ESIGIBILITAIVA").Value = "" Then
                            RsTemp.Fields("ESIGIBILITAIVA").Value = Esigibilita
                        End If
                        RsTemp.Fields("RIFERIMENTONORMATIVO").Value = TrovaDescrizioneIVA(RsTestate.Fields("CodIVA2").Value)
                        RsTemp.Fields("FORZATURA").Value = False

                        If Len(CodiceValutaLetta) > 0 Then

                            RsTemp.Fields("ARROTONDAMENTO").Value = CalcolaCambio(RsTemp.Fields("ARROTONDAMENTO").Value, CambioLetto, NumeroDecimaliValuta)
                            RsTemp.Fields("IMPONIBILEIMPORTO").Value = CalcolaCambio(RsTemp.Fields("IMPONIBILEIMPORTO").Value, CambioLetto, NumeroDecimaliValuta)
                            RsTemp.Fields("IMPOSTA").Value = CalcolaCambio(RsTemp.Fields("IMPOSTA").Value, CambioLetto, NumeroDecimaliValuta)
                            RsTemp.Fields("ARROTONDAMENTO").Value = CalcolaArrotondamentoPerGestionali(NTestata, CalcolaCambio(RsTestate.Fields("IMPONIBILE2").Value, CambioLetto, NumeroDecimaliValuta), RsTestate.Fields("ALIQUOTA2").Value, RsTemp.Fields("NATURA").Value, AziendaPrezziIvati)

                        End If

                        RsTemp.Update()

                        If CDec(RsTemp.Fields("ALIQUOTAIVA").Value) = 0 Then

                            If RsTemp.Fields("NATURA").Value = "N2.2" Then

                                VerificaFatturaArt17159 = False

                            End If

                        End If

                        Rigo = Rigo + 1

                    End If

                End If

                ' Same steps as the first slot, on the third set of fields.
                If IsDBNull(RsTestate.Fields("CodIVA3").Value) = False Then

                    If Len(RsTestate.Fields("CodIVA3").Value) > 0 Then

                        RsTemp.AddNew()
                        RsTemp.Fields("NTESTATA").Value = NTestata
                        RsTemp.Fields("CODICEAZ").Value = CodAnaAzienda
                        RsTemp.Fields("NRIGO").Value = Rigo
                        RsTemp.Fields("ALIQUOTAIVA").Value = RsTestate.Fields("ALIQUOTA3").Value
                        RsTemp.Fields("NATURA").Value = TrovaNatura(RsTestate.Fields("CodIVA3").Value)
                        RsTemp.Fields("SPESEACCESSORIE").Value = "0"
                        RsTemp.Fields("ARROTONDAMENTO").Value = CalcolaArrotondamentoPerGestionali(NTestata, RsTestate.Fields("IMPONIBILE3").Value, RsTestate.Fields("ALIQUOTA3").Value, RsTemp.Fields("NATURA").Value, AziendaPrezziIvati)
                        RsTemp.Fields("IMPONIBILEIMPORTO").Value = RsTestate.Fields("IMPONIBILE3").Value
                        RsTemp.Fields("IMPOSTA").Value = RsTestate.Fields("IMPOSTA3").Value
                        RsTemp.Fields("ESIGIBILITAIVA").Value = ""
                        If RsTestate1.EOF = False AndAlso IsDBNull(RsTestate1.Fields("SP").Value) = False Then

                            If RsTestate1.Fields("SP").Value = True Then

                                RsTemp.Fields("ESIGIBILITAIVA").Value = "S"

                            End If

                        End If

                        If RsTemp.Fields("ESIGIBILITAIVA").Value = "" Then
                            RsTemp.Fields("ESIGIBILITAIVA").Value = Esigibilita
                        End If
                        RsTemp.Fields("RIFERIMENTONORMATIVO").Value = TrovaDescrizioneIVA(RsTestate.Fields("CodIVA3").Value)
                        RsTemp.Fields("FORZATURA").Value = False

                        If Len(CodiceValutaLetta) > 0 Then

                            RsTemp.Fields("ARROTONDAMENTO").Value = CalcolaCambio(RsTemp.Fields("ARROTONDAMENTO").Value, CambioLetto, NumeroDecimaliValuta)
                            RsTemp.Fields("IMPONIBILEIMPORTO").Value = CalcolaCambio(RsTemp.Fields("IMPONIBILEIMPORTO").Value, CambioLetto, NumeroDecimaliValuta)
                            RsTemp.Fields("IMPOSTA").Value = CalcolaCambio(RsTemp.Fields("IMPOSTA").Value, CambioLetto, NumeroDecimaliValuta)
                            RsTemp.Fields("ARROTONDAMENTO").Value = CalcolaArrotondamentoPerGestionali(NTestata, CalcolaCambio(RsTestate.Fields("IMPONIBILE3").Value, CambioLetto, NumeroDecimaliValuta), RsTestate.Fields("ALIQUOTA3").Value, RsTemp.Fields("NATURA").Value, AziendaPrezziIvati)

                        End If

                        RsTemp.Update()

                        If CDec(RsTemp.Fields("ALIQUOTAIVA").Value) = 0 Then

                            If RsTemp.Fields("NATURA").Value = "N2.2" Then

                                VerificaFatturaArt17159 = False

                            End If

                        End If

                        Rigo = Rigo + 1

                    End If

                End If

                ' Same steps as the first slot, on the fourth set of fields.
                If IsDBNull(RsTestate.Fields("CodIVA4").Value) = False Then

                    If Len(RsTestate.Fields("CodIVA4").Value) > 0 Then

                        RsTemp.AddNew()
                        RsTemp.Fields("NTESTATA").Value = NTestata
                        RsTemp.Fields("CODICEAZ").Value = CodAnaAzienda
                        RsTemp.Fields("NRIGO").Value = Rigo
                        RsTemp.Fields("ALIQUOTAIVA").Value = RsTestate.Fields("ALIQUOTA4").Value
                        RsTemp.Fields("NATURA").Value = TrovaNatura(RsTestate.Fields("CodIVA4").Value)
                        RsTemp.Fields("SPESEACCESSORIE").Value = "0"
                        RsTemp.Fields("ARROTONDAMENTO").Value = CalcolaArrotondamentoPerGestionali(NTestata, RsTestate.Fields("IMPONIBILE4").Value, RsTestate.Fields("ALIQUOTA4").Value, RsTemp.Fields("NATURA").Value, AziendaPrezziIvati)
                        RsTemp.Fields("IMPONIBILEIMPORTO").Value = RsTestate.Fields("IMPONIBILE4").Value
                        RsTemp.Fields("IMPOSTA").Value = RsTestate.Fields("IMPOSTA4").Value
                        RsTemp.Fields("ESIGIBILITAIVA").Value = ""
                        If RsTestate1.EOF = False AndAlso IsDBNull(RsTestate1.Fields("SP").Value) = False Then

                            If RsTestate1.Fields("SP").Value = True Then

                                RsTemp.Fields("ESIGIBILITAIVA").Value = "S"

                            End If

                        End If

                        If RsTemp.Fields("ESIGIBILITAIVA").Value = "" Then
                            RsTemp.Fields("ESIGIBILITAIVA").Value = Esigibilita
                        End If
                        RsTemp.Fields("RIFERIMENTONORMATIVO").Value = TrovaDescrizioneIVA(RsTestate.Fields("CodIVA4").Value)
                        RsTemp.Fields("FORZATURA").Value = False

                        If Len(CodiceValutaLetta) > 0 Then

                            RsTemp.Fields("ARROTONDAMENTO").Value = CalcolaCambio(RsTemp.Fields("ARROTONDAMENTO").Value, CambioLetto, NumeroDecimaliValuta)
                            RsTemp.Fields("IMPONIBILEIMPORTO").Value = CalcolaCambio(RsTemp.Fields("IMPONIBILEIMPORTO").Value, CambioLetto, NumeroDecimaliValuta)
                            RsTemp.Fields("IMPOSTA").Value = CalcolaCambio(RsTemp.Fields("IMPOSTA").Value, CambioLetto, NumeroDecimaliValuta)
                            RsTemp.Fields("ARROTONDAMENTO").Value = CalcolaArrotondamentoPerGestionali(NTestata, CalcolaCambio(RsTestate.Fields("IMPONIBILE4").Value, CambioLetto, NumeroDecimaliValuta), RsTestate.Fields("ALIQUOTA4").Value, RsTemp.Fields("NATURA").Value, AziendaPrezziIvati)

                        End If

                        RsTemp.Update()

                        If CDec(RsTemp.Fields("ALIQUOTAIVA").Value) = 0 Then

                            If RsTemp.Fields("NATURA").Value = "N2.2" Then

                                VerificaFatturaArt17159 = False

                            End If

                        End If

                        Rigo = Rigo + 1

                    End If

                End If

                ' Same steps as the first slot, on the fifth set of fields.
                If IsDBNull(RsTestate.Fields("CodIVA5").Value) = False Then

                    If Len(RsTestate.Fields("CodIVA5").Value) > 0 Then

                        RsTemp.AddNew()
                        RsTemp.Fields("NTESTATA").Value = NTestata
                        RsTemp.Fields("CODICEAZ").Value = CodAnaAzienda
                        RsTemp.Fields("NRIGO").Value = Rigo
                        RsTemp.Fields("ALIQUOTAIVA").Value = RsTestate.Fields("ALIQUOTA5").Value
                        RsTemp.Fields("NATURA").Value = TrovaNatura(RsTestate.Fields("CodIVA5").Value)
                        RsTemp.Fields("SPESEACCESSORIE").Value = "0"
                        RsTemp.Fields("ARROTONDAMENTO").Value = CalcolaArrotondamentoPerGestionali(NTestata, RsTestate.Fields("IMPONIBILE5").Value, RsTestate.Fields("ALIQUOTA5").Value, RsTemp.Fields("NATURA").Value, AziendaPrezziIvati)
                        RsTemp.Fields("IMPONIBILEIMPORTO").Value = RsTestate.Fields("IMPONIBILE5").Value
                        RsTemp.Fields("IMPOSTA").Value = RsTestate.Fields("IMPOSTA5").Value
                        RsTemp.Fields("ESIGIBILITAIVA").Value = ""
                        If RsTestate1.EOF = False AndAlso IsDBNull(RsTestate1.Fields("SP").Value) = False Then

                            If RsTestate1.Fields("SP").Value = True Then

                                RsTemp.Fields("ESIGIBILITAIVA").Value = "S"

                            End If

                        End If

                        If RsTemp.Fields("ESIGIBILITAIVA").Value = "" Then
                            RsTemp.Fields("ESIGIBILITAIVA").Value = Esigibilita
                        End If
                        RsTemp.Fields("RIFERIMENTONORMATIVO").Value = TrovaDescrizioneIVA(RsTestate.Fields("CodIVA5").Value)
                        RsTemp.Fields("FORZATURA").Value = False

                        If Len(CodiceValutaLetta) > 0 Then

                            RsTemp.Fields("ARROTONDAMENTO").Value = CalcolaCambio(RsTemp.Fields("ARROTONDAMENTO").Value, CambioLetto, NumeroDecimaliValuta)
                            RsTemp.Fields("IMPONIBILEIMPORTO").Value = CalcolaCambio(RsTemp.Fields("IMPONIBILEIMPORTO").Value, CambioLetto, NumeroDecimaliValuta)
                            RsTemp.Fields("IMPOSTA").Value = CalcolaCambio(RsTemp.Fields("IMPOSTA").Value, CambioLetto, NumeroDecimaliValuta)
                            RsTemp.Fields("ARROTONDAMENTO").Value = CalcolaArrotondamentoPerGestionali(NTestata, CalcolaCambio(RsTestate.Fields("IMPONIBILE5").Value, CambioLetto, NumeroDecimaliValuta), RsTestate.Fields("ALIQUOTA5").Value, RsTemp.Fields("NATURA").Value, AziendaPrezziIvati)

                        End If

                        RsTemp.Update()

                        If CDec(RsTemp.Fields("ALIQUOTAIVA").Value) = 0 Then

                            If RsTemp.Fields("NATURA").Value = "N2.2" Then

                                VerificaFatturaArt17159 = False

                            End If

                        End If

                        Rigo = Rigo + 1

                    End If

                End If

                ' Lines carried a zero-rate N2.2 pair but no slot did, so an all-zero N2.2 summary
                ' row is added to list that nature.
                If VerificaFatturaArt17159 Then

                    RsTemp.AddNew()
                    RsTemp.Fields("NTESTATA").Value = NTestata
                    RsTemp.Fields("CODICEAZ").Value = CodAnaAzienda
                    RsTemp.Fields("NRIGO").Value = Rigo
                    RsTemp.Fields("ALIQUOTAIVA").Value = 0
                    RsTemp.Fields("NATURA").Value = "N2.2"
                    RsTemp.Fields("SPESEACCESSORIE").Value = "0"
                    RsTemp.Fields("ARROTONDAMENTO").Value = "0"
                    RsTemp.Fields("IMPONIBILEIMPORTO").Value = "0"
                    RsTemp.Fields("IMPOSTA").Value = "0"
                    RsTemp.Fields("ESIGIBILITAIVA").Value = Esigibilita
                    RsTemp.Fields("RIFERIMENTONORMATIVO").Value = ""
                    RsTemp.Fields("FORZATURA").Value = False
                    RsTemp.Update()
                    Rigo = Rigo + 1

                End If

                RsTemp.Close()
                RsTemp = Nothing

                RsTemp = New ADODB.Recordset

                ' Reopened to fill the causali, whose values depend on flags gathered in the line
                ' loop.
                RsTemp.Open("SELECT * FROM T_DatiGenerali WHERE NTESTATA=" & NTestata & " AND CodiceAz='" & CodAnaAzienda & "'", Base, adOpenKeyset, adLockOptimistic)

                If RsTemp.EOF = False Then

                    ' CAUSALE3 to CAUSALE9 are cleared on every import before the flags decide
                    ' what to write.
                    RsTemp.Fields("CAUSALE3").Value = ""
                    RsTemp.Fields("CAUSALE4").Value = ""
                    RsTemp.Fields("CAUSALE5").Value = ""
                    RsTemp.Fields("CAUSALE6").Value = ""
                    RsTemp.Fields("CAUSALE7").Value = ""
                    RsTemp.Fields("CAUSALE8").Value = ""
                    RsTemp.Fields("CAUSALE9").Value = ""

                    ' The order matters: the flat-rate text written after this overwrites CAUSALE3
                    ' when both flags are on.
                    If AziendaAlimentare Then RsTemp.Fields("CAUSALE3").Value = Mid(ControlloCaratteri(TrovaDicituraAlimentare(), False), 1, 200)

                    If AziendaMinimi = True Then

                        RsTemp.Fields("CAUSALE4").Value = Mid(ControlloCaratteri("Operazione effettuata ai sensi dell articolo 1, comma 100, della legge finanziaria per il 2008", False), 1, 200)

                    End If

                    ' The advantage-regime text is split over CAUSALE5 and CAUSALE6. The first
                    ' part is cut to 255 characters.
                    If AziendaVantaggio Then

                        Causaleaiutante = "Prestazione svolta in regime fiscale di vantaggio ex art.1, commi 96-117, legge 244/2007, come modificata da articolo 27, Dl 98/2011 e pertanto non soggetta a Iva ne a ritenuta ai sensi"

                        RsTemp.Fields("CAUSALE5").Value = Mid(ControlloCaratteri(Causaleaiutante, False), 1, 255)

                        Causaleaiutante = "del provvedimento del direttore dell Agenzia delle Entrate n.185820"

                        RsTemp.Fields("CAUSALE6").Value = ControlloCaratteri(Causaleaiutante, False)

                    End If

                    If AziendaForfettari Then

                        RsTemp.Fields("CAUSALE3").Value = Mid(ControlloCaratteri("Operazione effettuata ai sensi dell’art. 1, commi da 54 a 89 della Legge n. 190/2014, così come modificato dalla Legge numero 208/2015 e dalla Legge 145/2018. – Regime forfetario", False), 1, 200)

                    End If

                    ' The exemption description is split into 200-character parts. Example: 250
                    ' characters put the first 200 in CAUSALE7 and the last 50 in CAUSALE8.
                    If Azienda110Esente Then

                        DescrizioneIVAEsenzione110 = ControlloCaratteri(DescrizioneIVAEsenzione110, False)

                        If Len(Trim(DescrizioneIVAEsenzione110)) > 0 Then

                            RsTemp.Fields("CAUSALE7").Value = Mid(ControlloCaratteri(DescrizioneIVAEsenzione110, False), 1, 200)
                            RsTemp.Fields("CAUSALE8").Value = ""

                            If Len(DescrizioneIVAEsenzione110) > 200 Then

                                RsTemp.Fields("CAUSALE8").Value = Trim(ControlloCaratteri(Mid(DescrizioneIVAEsenzione110, 201, 200), False))


                            End If

                        End If

                    End If

                    ' The header's NOTE1 goes into CAUSALE9, cut to 200 characters.
                    If IsDBNull(RsTestate.Fields("NOTE1").Value) = False Then

                        If Len(Trim(RsTestate.Fields("NOTE1").Value)) > 0 Then

                            RsTemp.Fields("CAUSALE9").Value = Mid(ControlloCaratteri(RsTestate.Fields("NOTE1").Value, False), 1, 200)

                        End If


                    End If

                    ' The split-payment wording goes into CAUSALE2 when that is empty. Otherwise
                    ' it goes into CAUSALE4, and only if CAUSALE4 is empty.
                    If AziendaScissione Then

                        If Len(RsTemp.Fields("CAUSALE2").Value) = 0 Then

                            RsTemp.Fields("CAUSALE2").Value = "Scissione dei pagamenti art. 17ter DPR 633/72"

                        Else

                            If Len(RsTemp.Fields("CAUSALE4").Value) = 0 Then

                                RsTemp.Fields("CAUSALE4").Value = "Scissione dei pagamenti art. 17ter DPR 633/72"

                            End If

                        End If


                    End If

                    RsTemp.Update()

                End If

                RsTemp.Close()
                RsTemp = Nothing

                ' Payment rows are rebuilt from the source due dates, numbered from 0.
                Base.Execute(ConvSQL("DELETE * FROM T_DATIPAGAMENTO WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'", True, False))

                Rigo = 0

                Do While RsScadenze.EOF = False

                    RsTemp = New ADODB.Recordset
                    RsTemp.Open("SELECT * FROM T_DATIPAGAMENTO WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "' AND NRIGO=" & Rigo & "", Base, adOpenKeyset, adLockOptimistic)

                    ' A new row starts with its text fields empty, so none of them is left null.
                    If RsTemp.EOF = True Then

                        RsTemp.AddNew()
                        RsTemp.Fields("BENEFICIARIO").Value = ""
                        RsTemp.Fields("DATARIFPAGAMENTO").Value = ""
                        RsTemp.Fields("CODUFFPOSTALE").Value = ""
                        RsTemp.Fields("COGNOMEQ").Value = ""
                        RsTemp.Fields("NOMEQ").Value = ""
                        RsTemp.Fields("CFQ").Value = ""
                        RsTemp.Fields("TITOLOQ").Value = ""
                        RsTemp.Fields("ISTITUTOFINANZIARIO").Value = ""
                        RsTemp.Fields("IBAN").Value = ""
                        RsTemp.Fields("ABI").Value = ""
                        RsTemp.Fields("CAB").Value = ""
                        RsTemp.Fields("DATALIMITEPAGAMENTOANTICIPATO").Value = ""
                        RsTemp.Fields("DATADECORRENZAPENALE").Value = ""
                        RsTemp.Fields("CODICEPAGAMENTO").Value = ""

                    End If

                    RsTemp.Fields("CODICEAZ").Value = CodAnaAzienda
                    RsTemp.Fields("NTESTATA").Value = NTestata
                    RsTemp.Fields("NRIGO").Value = Rigo

                    Dim ipaCondizioni As String = ""
                    Dim ipaModalita As String = ""
                    Dim RsPagamentoImporta As ADODB.Recordset

                    ' An empty payment code skips the lookup, and the condition and modality stay
                    ' empty.
                    If Len(RsScadenze.Fields("CODICE").Value) > 0 Then

                        RsPagamentoImporta = New ADODB.Recordset
                        RsPagamentoImporta.Open("SELECT * FROM CodiciPagamento WHERE Codice='" & RsScadenze.Fields("CODICE").Value & "' AND CodiceAz=" & CodiceAzG & "", BaseMAG, adOpenKeyset, adLockReadOnly)

                        If RsPagamentoImporta.EOF = False Then

                            If IsDBNull(RsPagamentoImporta.Fields("CONDIZIONIPA").Value) = False Then
                                ipaCondizioni = RsPagamentoImporta.Fields("CONDIZIONIPA").Value
                            End If

                            If IsDBNull(RsPagamentoImporta.Fields("MODALITAPA").Value) = False Then
                                ipaModalita = RsPagamentoImporta.Fields("MODALITAPA").Value
                            End If

                        End If

                        RsPagamentoImporta.Close()
                        RsPagamentoImporta = Nothing

                    End If

                    ' Only the first word is kept. Example: 'TP02 pagamento completo' gives InStr
                    ' 5, Mid of five characters 'TP02 ', and Trim leaves TP02. Text without a
                    ' space is kept whole.
                    If Len(ipaCondizioni) > 0 Then

                        tmpint = InStr(1, ipaCondizioni, " ")
                        If tmpint > 0 Then
                            ipaCondizioni = Trim(Mid(ipaCondizioni, 1, tmpint))
                        End If

                    End If

                    If Len(ipaModalita) > 0 Then

                        tmpint = InStr(1, ipaModalita, " ")
                        If tmpint > 0 Then
                            ipaModalita = Trim(Mid(ipaModalita, 1, tmpint))
                        End If

                    End If

                    RsTemp.Fields("CONDIZIONIPAGAMENTO").Value = ipaCondizioni
                    RsTemp.Fields("MODALITAPAGAMENTO").Value = ipaModalita
                    RsTemp.Fields("GGTERMINIPAG").Value = 0
                    RsTemp.Fields("DATASCADPAGAMENTO").Value = RsScadenze.Fields("DATASCAD").Value
                    RsTemp.Fields("IMPORTOPAG").Value = RsScadenze.Fields("IMPORTO").Value

                    RsScadDoc = New ADODB.Recordset
                    ' The bank data is looked up by the source header number and type, so every
                    ' installment gets the same bank.
                    RsScadDoc.Open("SELECT * FROM TESTATEDOCBANCA WHERE NTESTATA=" & RsTestate.Fields("NTESTATA").Value & " AND TIPODOC='" & RsTestate.Fields("TIPODOC").Value & "' AND CODICEAZ=" & CodiceAzG & "", BaseMAG, adOpenKeyset, adLockReadOnly)

                    If RsScadDoc.EOF = False Then

                        ' The ABI and CAB descriptions are joined with a space and cut to the
                        ' column size.
                        RsTemp.Fields("ISTITUTOFINANZIARIO").Value = Mid(Trim(RsScadDoc.Fields("DESCABI").Value) & " " & Trim(RsScadDoc.Fields("DESCCAB").Value), 1, RsTemp.Fields("ISTITUTOFINANZIARIO").DefinedSize)
                        RsTemp.Fields("IBAN").Value = Mid(RsScadDoc.Fields("IBANAZIENDA").Value, 1, RsTemp.Fields("IBAN").DefinedSize)
                        RsTemp.Fields("ABI").Value = Mid(RsScadDoc.Fields("ABI").Value, 1, RsTemp.Fields("ABI").DefinedSize)
                        RsTemp.Fields("CAB").Value = Mid(RsScadDoc.Fields("CAB").Value, 1, RsTemp.Fields("CAB").DefinedSize)

                    End If

                    RsScadDoc.Close()
                    RsScadDoc = Nothing

                    RsTemp.Fields("BIC").Value = ""

                    ' Questa query partendo da abi e cab cerca di risalire al bic
                    RsScadDoc = New ADODB.Recordset
                    ' The BIC is looked up with the ABI and CAB just stored, after they were cut
                    ' to their column sizes. BIC stays empty when nothing is found.
                    RsScadDoc.Open("SELECT * FROM FilialiBanche WHERE ABI = '" & RsTemp.Fields("ABI").Value & "' AND CAB = '" & RsTemp.Fields("CAB").Value & "'", BaseMAG, adOpenKeyset, adLockReadOnly)

                    If RsScadDoc.EOF = False Then

                        If IsDBNull(RsScadDoc.Fields("BIC").Value) = False Then
                            RsTemp.Fields("BIC").Value = Mid(RsScadDoc.Fields("BIC").Value, 1, RsTemp.Fields("BIC").DefinedSize)
                        End If

                    End If

                    RsScadDoc.Close()
                    RsScadDoc = Nothing



                    ' previsto che non ci sia sconto e mav da jalvevio
                    RsTemp.Fields("SCONTOPAGAMENTOANTICIPATO").Value = 0
                    RsTemp.Fields("PENALITA").Value = 0

                    RsTemp.Update()
                    RsTemp.Close()
                    RsTemp = Nothing

                    ' The row number moves once per due date.
                    Rigo = Rigo + 1

                    RsScadenze.MoveNext()

                Loop

                RsScadenze.Close()
                RsScadenze = Nothing

                ' Delivery-note rows are cleared. If InportaRighiBolle returns False, a fallback
                ' lists the linked delivery notes.
                Base.Execute(ConvSQL("DELETE * FROM R_DDT WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'", True, False))
                Base.Execute(ConvSQL("DELETE * FROM R_LINEADDT WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'", True, False))

                Base.Close()
                Base.Open()

                If InportaRighiBolle(NTestata, RsTestate.Fields("NTESTATA").Value) = False Then

                    rigo1 = 1

                    RsScadDoc = New ADODB.Recordset
                    RsTemp = New ADODB.Recordset

                    ' Delivery notes are matched on the invoice number, year and sezionale of the
                    ' source header. Each match becomes one R_DDT row with its number and date,
                    ' numbered from 1.
                    RsScadDoc.Open("SELECT * FROM TESTATEDOCDDT WHERE NUMEROFATTURACOL=" & RsTestate.Fields("NUMEROFATTURA").Value & " AND CODICEAZ=" & CodiceAzG & " AND ANNO=" & RsTestate.Fields("ANNO").Value & " AND SEZIONALE=" & If(IsDBNull(RsTestate.Fields("SEZIONALE").Value), "NULL", RsTestate.Fields("SEZIONALE").Value) & "", BaseMAG, adOpenKeyset, adLockReadOnly)
                    RsTemp.Open("SELECT * FROM R_DDT WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, adOpenKeyset, adLockOptimistic)

                    Do While RsScadDoc.EOF = False

                        RsTemp.AddNew()
                        RsTemp.Fields("NTESTATA").Value = NTestata
                        RsTemp.Fields("CODICEAZ").Value = CodAnaAzienda
                        RsTemp.Fields("NRIGO").Value = rigo1
                        RsTemp.Fields("NUMERODDT").Value = RsScadDoc.Fields("NUMEROFATTURA").Value
                        RsTemp.Fields("DATADDT").Value = RsScadDoc.Fields("DATAFATTURA").Value
                        RsTemp.Update()

                        rigo1 = rigo1 + 1

                        RsScadDoc.MoveNext()

                    Loop


                    RsScadDoc.Close()
                    RsScadDoc = Nothing

                    RsTemp.Close()
                    RsTemp = Nothing

                End If

                ' Attachments are cleared by NTESTATA alone, with no company condition.
                Base.Execute(ConvSQL("DELETE * FROM ALLEGATIDOC WHERE NTESTATA=" & NTestata & "", True, False))

                Base.Close()
                Base.Open()

                If Len(NomeFileAllegato) > 0 Then

                    If IO.File.Exists(NomeFileAllegato) = True Then

                        Dim NomeAllegato As String = IO.Path.GetFileName(NomeFileAllegato)

                        ' A file with the same name is deleted first, because IO.File.Copy with
                        ' two arguments throws when the target already exists.
                        If IO.File.Exists(basModulo.PathAllegati & "\" & NomeAllegato) = True Then

                            Kill(basModulo.PathAllegati & "\" & NomeAllegato)

                        End If

                        IO.File.Copy(NomeFileAllegato, basModulo.PathAllegati & "\" & NomeAllegato)

                        RsTemp = New ADODB.Recordset
                        ' The CHIAVE=-1 filter only serves to open an updatable recordset for
                        ' AddNew.
                        RsTemp.Open("SELECT * FROM ALLEGATIDOC WHERE CHIAVE=-1", Base, adOpenKeyset, adLockOptimistic)

                        RsTemp.AddNew()
                        RsTemp.Fields("NTESTATA").Value = NTestata
                        RsTemp.Fields("NOMEFILE").Value = NomeAllegato
                        RsTemp.Update()
                        RsTemp.Close()
                        RsTemp = Nothing

                    End If

                End If

            End If


            RsTestate.Close()
            RsTestate = Nothing

            RsTestate1.Close()
            RsTestate1 = Nothing

            RsRighe.Close()
            RsRighe = Nothing

            ' The form opens modally on tab 2 with cmdControlla hidden, before the XML is built,
            ' so edits made there come first.
            If ApriCIGGUP Then

                Dim frmNew1 As New frmFatturadev
                frmNew1.NTestata = NTestata
                frmNew1.NumeratoriAggiornati = True
                frmNew1.tabFattura.SelectedIndex = 2
                frmNew1.cmdControlla.Visible = False
                frmNew1.ShowDialog()

            End If

            ' The XML is built while BaseMAG is still open. BaseMAG is closed only after that
            ' step.
            If CreazioneFileXml Then

                CreaFileXML(NTestata, 0, Stampa, False, False)

            End If

            BaseMAG.Close()
            BaseMAG = Nothing

            ' The formal check runs after the source connection is closed.
            If EseguiControlloFormale Then

                ControlloFormale(NTestata, False, True, False)

            End If

            ' PrimoControlloLicenza runs before the bulk-send form is shown. The form opens
            ' non-modally and gets the source number only when that number is positive.
            If ApriformMassivo Then

                Call PrimoControlloLicenza()

                Dim FormInvioMassivo As New frmInvioMassivoXMLDEV

                If NTestataJalvevio > 0 Then

                    FormInvioMassivo.NTestataJalvevio = NTestataJalvevio
                    FormInvioMassivo.AnnoJalvevio = ""

                End If

                FormInvioMassivo.Show()

            End If

        Catch ex As Exception

            ' Errors are logged with the method's name. The result keeps whatever value was set
            ' before the failure.
            Call GestioneErroreNet(0, ex.Message, "ImportaDaJalvevioGestionale", False)

        End Try

        Return ImportaDaJalvevioGestionale

    End Function

End Class
