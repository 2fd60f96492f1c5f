' Rebuilds the e-invoice tables for one sales VAT movement read from a second database, then asks
' for the XML file to be produced. ImportaDaMovIVAJalvevioEnterprise opens BaseMAG as the source
' connection and writes through Base. It first looks for an earlier import of the same movement
' and either stops, if that document is archived, or clears the earlier data. It then rewrites the
' customer, the general header, the linked-document reference, one detail line per MovIVA row and
' one VAT summary per row with a VAT code. The class-level connections and flags such as
' CodiceAzJalvevio, CodAnaAzienda and AggiungiAliquota0 are shared with the other methods of the
' partial class that are called here.
Imports ADODB
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum

Partial Public Class clsImportEsternoJalvevioEnterprise

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal: L'Aquila becomes
    ''' L''Aquila. Convert.ToString turns Nothing and DBNull into an empty string, so a null field
    ''' gives ''.
    ''' </summary>
    Private Shared Function TestoSQL(ByVal Valore As Object) As String
        Return Replace(Convert.ToString(Valore), "'", "''")
    End Function

    ''' <summary>
    ''' Returns the e-invoice header number (NTESTATA) that was built or reused. It returns 0 when
    ''' an error was caught, or when no earlier header exists and MovIVA has no rows for the key. An
    ''' archived earlier document returns its existing number unchanged. AnnoJalvevio is compared as
    ''' text in every query.
    ''' </summary>
    Public Function ImportaDaMovIVAJalvevioEnterprise(ByVal CodiceAzAE As String, ByVal NTestataJalvevio As Long, ByVal AnnoJalvevio As String) As Long

        Dim ProgressivoInvioRitorno As Long
        Dim NTestataFT As Long

        ' Stays 0 unless an earlier header is found or a new one is numbered, so 0 is the result
        ' for "nothing built".
        NTestataFT = 0

        Try

            RiapriDTB()

            ' Called before CodiceAzJalvevio is set from CodiceAzAE below.
            VerificaAziendaInJalvevioEnterprise(False)

            ' Source tables on BaseMAG filter by CodiceAzJalvevio, while the e-invoice tables on Base
            ' filter by CodAnaAzienda. Do not mix the two.
            CodiceAzJalvevio = CodiceAzAE

            ' TipoServer picks the provider. ACCESS reads the Jet file path from the registry
            ' (GetSetting). Any other value uses SQL Server with server and catalog names from the
            ' registry. It also blanks the saved PathDBAccess, so a later ACCESS run finds an
            ' empty path unless it is saved again.
            If TipoServer = "ACCESS" Then

                PathDBAccess = GetSetting("JalvevioUI", "Costanti", "PathDBAccess", "")
                NomeServerSQL = ""
                NomeDBSQL = ""

                BaseConnStr = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
                "Data Source=" & PathDBAccess & ";" & _
                "Mode=ReadWrite|Share Deny None;" & _
                "Persist Security Info=False;" & _
                "Jet OLEDB:Database Password=YOUR_DB_PASSWORD;"
                ' ServerSql is "" for Jet and "SI" for SQL Server. Shared code can branch on it.
                ServerSql = ""

            Else

                ServerSql = "SI"

                PathDBAccess = ""
                SaveSetting("JalvevioUI", "Costanti", "PathDBAccess", "")

                NomeServerSQL = GetSetting("JalvevioUI", "Costanti", "NomeServerSQL", "")
                NomeDBSQL = GetSetting("JalvevioUI", "Costanti", "NomeDBSQL", "")

                BaseConnStr = "Provider=sqloledb;" & _
                "Data Source=" & NomeServerSQL & ";" & _
                "Initial Catalog=" & NomeDBSQL & ";" & _
                "User Id=ABACOAZIENDALE;" & _
                "Password=YOUR_DB_PASSWORD"


            End If

            ' BaseMAG is the only connection opened in this method. Queries on Base at the lookup
            ' below rely on Base already being open.
            ConnessioneMAG = BaseConnStr

            BaseMAG.ConnectionString = ConnessioneMAG
            BaseMAG.Open()


            ' Shared flag reset at the start of every import. The summary loop writes it again for
            ' zero-rate rows.
            AggiungiAliquota0 = False

            Dim NRigaFT As Integer
            NRigaFT = 0

            Dim NTestataFT1 As Long
            ' -1 marks "no e-invoice header yet". A real number replaces it from the earlier
            ' import or from NumeraTestata.
            NTestataFT1 = -1

            Dim rstAppoggio As New ADODB.Recordset

            ' Finds an earlier import of this same movement through the source keys NTESTATAABACO
            ' and ANNOABACO, which this method writes into T_DatiGenerali further down. The match
            ' is limited to the company and to sales documents (TIPOAV 'V').
            rstAppoggio.Open("SELECT * FROM T_DatiGenerali WHERE NTESTATAABACO=" & NTestataJalvevio & " AND ANNOABACO='" & TestoSQL(AnnoJalvevio) & "'" & " AND CODICEAZ='" & TestoSQL(CodAnaAzienda) & "' AND TIPOAV='V'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not rstAppoggio.EOF Then
                NTestataFT1 = rstAppoggio.Fields("NTESTATA").Value
                ' ProgressivoInvioRitorno is an uninitialised Long, so it stays 0 when no earlier
                ' header exists and the regeneration checks below are skipped.
                ProgressivoInvioRitorno = rstAppoggio.Fields("ProgressivoInvio").Value
                NTestataFT = NTestataFT1
            End If
            rstAppoggio.Close()
            rstAppoggio = Nothing


            ' Only an earlier header with a positive ProgressivoInvio goes through the archive
            ' check. A header found with 0 is simply rebuilt in place.
            If ProgressivoInvioRitorno > 0 Then
                'ESISTE GENERATA UNA FT DA QS TESTATA, LA RIRIGENERIAMO CON ATTENZIONE:
                'MENTRE PER L'ACQUISTO PEMETTEVO LA RIGENERAZIONE (IN QUANTO LA NOSTRA AUTOFATTURA PUO' ESSERE MODIFICATA) NEL CASO
                'DI VENDITA MENTRE LA FT E' ALTERABILI DELLE CORREZIONI, PER CUI NON PUO' ACCADERE CHE ARRIVI DEL MOVIMENTO MODIFICATO
                'A MENO CHE CHI USA OGGI JALVEVIO AGGIORNI PROGRESSIVAMENTE MOVIMENTI GIA' COMUNICATI.

                'VERIFICO SE L'ARCHIVIO DOCUMENTALE 
                If DocumentoArchiviato(ProgressivoInvioRitorno) = True Then
                    ' An archived document is left untouched. Both connections are closed and set
                    ' to Nothing before returning the existing header number, and any error raised
                    ' while closing is ignored so the return still happens.
                    Try
                        BaseMAG.Close()
                        Base.Close()
                    Catch ex As Exception
                    End Try
                    Base = Nothing
                    BaseMAG = Nothing
                    Return NTestataFT

                Else
                    ' Removes the FILECREATI entry for the old progressive so the header can be
                    ' regenerated and a new file created.
                    Base.Execute(ConvSQL("DELETE * FROM FILECREATI WHERE ProgressivoInvio=" & ProgressivoInvioRitorno & " AND CODICEAZ='" & TestoSQL(CodAnaAzienda) & "'", True), , -1)
                End If
            End If

            'CONTROLLO TIPO CAUSALE

            Dim rstAzi As New ADODB.Recordset

            ' Reads the company's default causale and related settings from the source database,
            ' keyed by CodiceAzJalvevio rather than CodAnaAzienda.
            rstAzi.Open("SELECT * FROM Aziende WHERE CodiceAz='" & TestoSQL(CodiceAzJalvevio) & "'", BaseMAG, adOpenKeyset, adLockReadOnly)

            Dim CausaleXML As String
            CausaleXML = ""

            Dim CausaleXMLEcobonus As String
            CausaleXMLEcobonus = ""

            ' Defaults used when the Aziende row is missing or the column is null.
            Dim TipoAziendaAutofattura As String = "RT02"
            Dim CausalePagamentoAutofattura As String = "A"

            If Not rstAzi.EOF Then

                If Not IsDBNull(rstAzi.Fields("CausaleXML").Value) Then CausaleXML = rstAzi.Fields("CausaleXML").Value

                If Not IsDBNull(rstAzi.Fields("CausaleXMLEcobonus").Value) Then CausaleXMLEcobonus = rstAzi.Fields("CausaleXMLEcobonus").Value

                If Not IsDBNull(rstAzi.Fields("TipoAziendaRA").Value) Then TipoAziendaAutofattura = rstAzi.Fields("TipoAziendaRA").Value

                If Not IsDBNull(rstAzi.Fields("CausalePagamentoAziendaRA").Value) Then CausalePagamentoAutofattura = rstAzi.Fields("CausalePagamentoAziendaRA").Value

            End If
            rstAzi.Close()
            rstAzi = Nothing

            'VERIFICO SE CONTIENE UNA NORMALE AUTOFATTURA O SE CONTIENE NOTE DI CREDITO

            Dim IDSDI As String
            IDSDI = ""

            Dim rstMovIVA As New ADODB.Recordset

            ' Only the first row of this recordset feeds the header (IDSDI, dates, number, total).
            ' The per-line and summary loops reopen the same query in their own recordsets.
            rstMovIVA.Open("SELECT * FROM MovIVA WHERE NTESTATA=" & NTestataJalvevio & " AND CODICEAZ='" & TestoSQL(CodiceAzJalvevio) & "'" & " AND ANNO='" & TestoSQL(AnnoJalvevio) & "'" & " ORDER BY NRigo", BaseMAG, adOpenKeyset, adLockReadOnly)
            ' When the movement has no rows, nothing is written and CreaFileXML is not called. The
            ' method returns the earlier header number or 0.
            If Not rstMovIVA.EOF Then

                ' IDSDI comes from the first row only. When it is not blank, it becomes the
                ' linked-document reference and wins over the linked-movement lookup further down.
                If Not IsDBNull(rstMovIVA.Fields("IDSDI").Value) Then IDSDI = rstMovIVA.Fields("IDSDI").Value


                Dim strN1 As String

                ' strN1 and PEC are fixed here and not read from the customer records, so
                ' CODICEDESTINATARIOPA is written as "0000000" and PEC as blank.
                strN1 = "0000000"

                Dim PEC As String
                PEC = ""

                Dim HOPEC As Boolean
                HOPEC = False

                Dim CognomeCliente As String
                CognomeCliente = ""

                Dim NomeCliente As String
                NomeCliente = ""

                Dim RagSocCliente As String
                RagSocCliente = ""

                Dim PIvaCliente As String
                PIvaCliente = ""

                Dim CFCliente As String
                CFCliente = ""

                Dim IndirizzoCliente1 As String
                IndirizzoCliente1 = ""

                Dim NumCivicoCliente1 As String
                NumCivicoCliente1 = ""

                Dim ComuneCliente1 As String
                ComuneCliente1 = ""

                Dim CapCliente1 As String
                CapCliente1 = ""

                Dim ProvinciaCliente1 As String
                ProvinciaCliente1 = ""

                Dim HO_ESTERO As Boolean

                HO_ESTERO = False

                rstAppoggio = New ADODB.Recordset
                ' Opened with optimistic locking so the customer row can be updated or added. When
                ' NTestataFT1 is still -1 here, the query is keyed on -1, and the row gets the
                ' real number later when NTESTATA is assigned.
                rstAppoggio.Open("SELECT * FROM T_CESSIONARIO WHERE NTESTATA=" & NTestataFT1 & "", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

                Dim RSTana As New ADODB.Recordset
                ' Customer master data is looked up by the CodCF of the first MovIVA row.
                RSTana.Open("SELECT * FROM Anagrafiche WHERE CodiceAna='" & TestoSQL(rstMovIVA.Fields("CodCF").Value) & "'", BaseMAG, adOpenKeyset, adLockReadOnly)
                If Not RSTana.EOF Then

                    If Not IsDBNull(RSTana.Fields("RagioneSociale").Value) Then RagSocCliente = RSTana.Fields("RagioneSociale").Value

                    ' StatoPIVA is uppercased. A blank value or "IT" keeps the customer domestic,
                    ' and any other value marks it as foreign.
                    If Not IsDBNull(RSTana.Fields("StatoPIVA").Value) Then PIvaCliente = UCase(RSTana.Fields("StatoPIVA").Value)
                    If PIvaCliente <> "" Then
                        If PIvaCliente <> "IT" Then
                            'ESTERO
                            HO_ESTERO = True
                        End If
                    End If

                    ' The country code and the number are joined: StatoPIVA "DE" and PartitaIVA
                    ' "123456789" give "DE123456789", which the foreign branch later splits again.
                    ' With a blank StatoPIVA only the number remains.
                    If Not IsDBNull(RSTana.Fields("PartitaIVA").Value) Then PIvaCliente = PIvaCliente & RSTana.Fields("PartitaIVA").Value

                    If Not IsDBNull(RSTana.Fields("CodiceFiscale").Value) Then CFCliente = RSTana.Fields("CodiceFiscale").Value

                    If Not IsDBNull(RSTana.Fields("Indirizzo").Value) Then IndirizzoCliente1 = RSTana.Fields("Indirizzo").Value
                    If Not IsDBNull(RSTana.Fields("NumeroCivico").Value) Then NumCivicoCliente1 = RSTana.Fields("NumeroCivico").Value

                    If Not IsDBNull(RSTana.Fields("Comune").Value) Then ComuneCliente1 = RSTana.Fields("Comune").Value

                    If Not IsDBNull(RSTana.Fields("CAP").Value) Then CapCliente1 = RSTana.Fields("CAP").Value
                    If Not IsDBNull(RSTana.Fields("Provincia").Value) Then ProvinciaCliente1 = RSTana.Fields("Provincia").Value

                End If
                RSTana.Close()
                RSTana = Nothing

                RSTana = New ADODB.Recordset
                RSTana.Open("SELECT * FROM AnaPerFis WHERE CODICEANA='" & TestoSQL(rstMovIVA.Fields("CodCF").Value) & "'", BaseMAG, adOpenKeyset, adLockReadOnly)
                ' A matching AnaPerFis row marks the customer as a natural person. The name and
                ' surname are then written instead of the company name.
                If Not RSTana.EOF Then
                    HOPEC = True

                    If Not IsDBNull(RSTana.Fields("nome").Value) Then NomeCliente = RSTana.Fields("nome").Value
                    If Not IsDBNull(RSTana.Fields("Cognome").Value) Then CognomeCliente = RSTana.Fields("Cognome").Value

                End If
                RSTana.Close()
                RSTana = Nothing

                ' A new header number is taken only when no earlier import was found, so a
                ' regeneration keeps the same NTESTATA across all tables.
                If NTestataFT1 = -1 Then
                    NTestataFT1 = NumeraTestata()
                End If
                NTestataFT = NTestataFT1

                ' Withholding rows of the header are cleared before the rebuild, and nothing in
                ' this method writes them again.
                Base.Execute(ConvSQL("DELETE * FROM R_DatiRitenuta WHERE NTESTATA=" & NTestataFT1 & " AND CODICEAZ='" & TestoSQL(CodAnaAzienda) & "'", True), , -1)

                ' An existing customer row is overwritten field by field instead of being deleted.
                ' Every field that matters is therefore assigned below, including blanks.
                If rstAppoggio.EOF = True Then
                    rstAppoggio.AddNew()
                End If
                rstAppoggio.Fields("NTESTATA").Value = NTestataFT1
                rstAppoggio.Fields("CODICEAZ").Value = CodAnaAzienda
                ' Resetting PROGRESSIVOINVIO and INVIATO marks the customer data as not yet sent
                ' after a regeneration.
                rstAppoggio.Fields("PROGRESSIVOINVIO").Value = 0
                rstAppoggio.Fields("INVIATO").Value = False
                rstAppoggio.Fields("TITOLO").Value = ""
                rstAppoggio.Fields("RAGIONESOCIALE").Value = ""
                rstAppoggio.Fields("NOME").Value = ""
                rstAppoggio.Fields("COGNOME").Value = ""

                'ELLABORAZIONE DEL CLIENTE
                If Not HOPEC Then
                    'SICURAMENTE E' UNA AZIENDA
                    rstAppoggio.Fields("RAGIONESOCIALE").Value = Mid(RagSocCliente, 1, rstAppoggio.Fields("RAGIONESOCIALE").DefinedSize)
                Else
                    rstAppoggio.Fields("NOME").Value = NomeCliente
                    rstAppoggio.Fields("COGNOME").Value = CognomeCliente
                End If

                If HO_ESTERO = True Then
                    'PARTITA IVA DI TIPO ESTERO, PARTO DALLA DECODIFICA DELLA P.IVA
                    rstAppoggio.Fields("PARTITAIVA").Value = "99999999999"
                    If Trim(PIvaCliente) <> "" Then
                        'TROVO IL PAESE ALL'INTERNO DELLA PARTITA IVA
                        If IsNumeric(Mid(PIvaCliente, 1, 2)) = False Then
                            'HO UN PAESE PROBABILMENTE
                            rstAppoggio.Fields("NAZIONE").Value = Mid(PIvaCliente, 1, 2)
                            ' With "DE123456789", NAZIONE becomes "DE" and PARTITAIVA becomes
                            ' "123456789" before validation.
                            rstAppoggio.Fields("PARTITAIVA").Value = Mid(PIvaCliente, 3, Len(PIvaCliente))
                            If ControlloCodiceIVAEuropeo(rstAppoggio.Fields("NAZIONE").Value, rstAppoggio.Fields("PARTITAIVA").Value) = False Then rstAppoggio.Fields("PARTITAIVA").Value = "99999999999"
                            If Trim(rstAppoggio.Fields("PARTITAIVA").Value) = "" Then rstAppoggio.Fields("PARTITAIVA").Value = "99999999999"
                        End If
                    End If
                    ' Foreign customers get fixed CAP and PROVINCIA values and no tax code,
                    ' whatever the master record holds.
                    rstAppoggio.Fields("CAP").Value = "00000"
                    rstAppoggio.Fields("PROVINCIA").Value = "EE"
                    rstAppoggio.Fields("CODICEFISCALE").Value = ""
                Else
                    ' Replace strips "IT" from the combined value: "IT01234567890" becomes
                    ' "01234567890", which is then cut to the column width. NAZIONE is always "IT"
                    ' on this branch.
                    rstAppoggio.Fields("PARTITAIVA").Value = Mid(Replace(PIvaCliente, "IT", ""), 1, rstAppoggio.Fields("PARTITAIVA").DefinedSize)
                    rstAppoggio.Fields("NAZIONE").Value = "IT"
                    rstAppoggio.Fields("CODICEFISCALE").Value = Trim(CFCliente)
                    rstAppoggio.Fields("CAP").Value = Mid(CapCliente1, 1, rstAppoggio.Fields("CAP").DefinedSize)
                    rstAppoggio.Fields("PROVINCIA").Value = Mid(ProvinciaCliente1, 1, rstAppoggio.Fields("PROVINCIA").DefinedSize)
                End If

                rstAppoggio.Fields("CODEORI").Value = ""
                rstAppoggio.Fields("INDIRIZZO").Value = Mid(IndirizzoCliente1, 1, rstAppoggio.Fields("INDIRIZZO").DefinedSize)
                rstAppoggio.Fields("NUMEROCIVICO").Value = Mid(NumCivicoCliente1, 1, rstAppoggio.Fields("NUMEROCIVICO").DefinedSize)
                rstAppoggio.Fields("COMUNE").Value = Mid(ComuneCliente1, 1, rstAppoggio.Fields("COMUNE").DefinedSize)

                rstAppoggio.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = ""
                rstAppoggio.Fields("TITOLOSE").Value = ""
                rstAppoggio.Fields("RAGIONESOCIALESE").Value = ""
                rstAppoggio.Fields("NOMESE").Value = ""
                rstAppoggio.Fields("COGNOMESE").Value = ""
                rstAppoggio.Fields("PARTITAIVASE").Value = ""
                rstAppoggio.Fields("CODICEFISCALESE").Value = ""
                rstAppoggio.Fields("NAZIONESE").Value = ""
                rstAppoggio.Fields("CODEORISE").Value = ""

                rstAppoggio.Fields("CODICEDESTINATARIOPA").Value = strN1
                rstAppoggio.Fields("PEC").Value = PEC

                ' Falls back to seven zeros whenever strN1 is blank, whether or not a PEC address
                ' is present.
                If Trim(PEC) <> "" And Trim(strN1) = "" Then
                    rstAppoggio.Fields("CODICEDESTINATARIOPA").Value = "0000000"
                ElseIf Trim(PEC) = "" And Trim(strN1) = "" Then
                    rstAppoggio.Fields("CODICEDESTINATARIOPA").Value = "0000000"
                End If

                rstAppoggio.Fields("tiposogg").Value = ""


                rstAppoggio.Update()
                rstAppoggio.Close()
                rstAppoggio = Nothing

                '23/09/2021 CANCELLAZIONE ANCHE NELLE NUOVE TABELLE

                Base.Execute(ConvSQL("DELETE * FROM R_ScontiMaggiorazione WHERE NTESTATA=" & NTestataFT1 & " AND CODICEAZ='" & TestoSQL(CodAnaAzienda) & "'", True), , -1)
                Base.Execute(ConvSQL("DELETE * FROM R_SCONTI WHERE NTESTATA=" & NTestataFT1 & " AND CODICEAZ='" & TestoSQL(CodAnaAzienda) & "'", True), , -1)

                'OVAIMPOSTA DA ANNULLARE IN JALVEVIO
                Base.Execute(ConvSQL("DELETE * FROM R_Ordini WHERE CODICEAZ='" & TestoSQL(CodAnaAzienda) & "' AND NTESTATA=" & NTestataFT1 & "", True), , -1)
                Base.Execute(ConvSQL("DELETE * FROM R_Contratti WHERE CODICEAZ='" & TestoSQL(CodAnaAzienda) & "' AND NTESTATA=" & NTestataFT1 & "", True), , -1)
                Base.Execute(ConvSQL("DELETE * FROM R_Convenzioni WHERE CODICEAZ='" & TestoSQL(CodAnaAzienda) & "' AND NTESTATA=" & NTestataFT1 & "", True), , -1)
                Base.Execute(ConvSQL("DELETE * FROM R_Ricezioni WHERE CODICEAZ='" & TestoSQL(CodAnaAzienda) & "' AND NTESTATA=" & NTestataFT1 & "", True), , -1)
                Base.Execute(ConvSQL("DELETE * FROM R_Fatturecollegate WHERE CODICEAZ='" & TestoSQL(CodAnaAzienda) & "' AND NTESTATA=" & NTestataFT1 & "", True), , -1)

                rstAppoggio = New ADODB.Recordset
                ' Keyed on NTESTATA and company instead of the source keys used at the start, so
                ' it finds the row for the number just assigned or reused.
                rstAppoggio.Open("SELECT * FROM T_DatiGenerali WHERE NTESTATA=" & NTestataFT1 & " AND CodiceAz='" & TestoSQL(CodAnaAzienda) & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                ' Defaults are set only for a new row. On a regeneration, fields not reassigned
                ' below keep their earlier values, such as CAUSALE2 to CAUSALE9, the withholding
                ' fields, ART73 and the phase references.
                If rstAppoggio.EOF = True Then
                    rstAppoggio.AddNew()
                    rstAppoggio.Fields("NTESTATA").Value = NTestataFT1
                    rstAppoggio.Fields("CODICEAZ").Value = CodAnaAzienda
                    rstAppoggio.Fields("PROGRESSIVOINVIO").Value = 0

                    rstAppoggio.Fields("TIPORITENUTA").Value = ""
                    rstAppoggio.Fields("IMPORTORITENUTA").Value = ""
                    rstAppoggio.Fields("ALIQUOTARITENUTA").Value = ""
                    rstAppoggio.Fields("CAUSALEPAGAMENTO").Value = ""

                    rstAppoggio.Fields("NUMEROBOLLO").Value = ""
                    rstAppoggio.Fields("ARROTONDAMENTO").Value = ""

                    rstAppoggio.Fields("CAUSALE").Value = ""
                    rstAppoggio.Fields("CAUSALE1").Value = ""
                    rstAppoggio.Fields("CAUSALE2").Value = ""
                    rstAppoggio.Fields("CAUSALE3").Value = ""
                    rstAppoggio.Fields("CAUSALE4").Value = ""
                    rstAppoggio.Fields("CAUSALE5").Value = ""
                    rstAppoggio.Fields("CAUSALE6").Value = ""
                    rstAppoggio.Fields("CAUSALE7").Value = ""
                    rstAppoggio.Fields("CAUSALE8").Value = ""
                    rstAppoggio.Fields("CAUSALE9").Value = ""

                    rstAppoggio.Fields("ART73").Value = ""
                    rstAppoggio.Fields("NUMEROFATTURAPRINCIPALE").Value = ""
                    rstAppoggio.Fields("DATAFATTURAPRINCIPALE").Value = ""
                    rstAppoggio.Fields("NORMADIRIFERIMENTO").Value = ""


                    rstAppoggio.Fields("RIFERIMENTOFASE1").Value = ""
                    rstAppoggio.Fields("RIFERIMENTOFASE2").Value = ""
                    rstAppoggio.Fields("RIFERIMENTOFASE3").Value = ""

                    rstAppoggio.Fields("RIFERIMENTOFASE4").Value = ""
                    rstAppoggio.Fields("RIFERIMENTOFASE5").Value = ""
                    rstAppoggio.Fields("RIFERIMENTOFASE6").Value = ""

                    rstAppoggio.Fields("VEICOLODATA").Value = ""
                    rstAppoggio.Fields("VEICOLOTOTALEPERCORSO").Value = ""

                    rstAppoggio.Fields("IMPORTOBOLLO").Value = ""

                    rstAppoggio.Fields("LETTO").Value = True

                    rstAppoggio.Fields("FORZATURATOTDOC").Value = False
                End If

                ' The company's CausaleXML passes through ControlloCaratteri and is cut with Left
                ' to the column width. CAUSALE1 and the stamp fields are cleared on every run.
                rstAppoggio.Fields("CAUSALE").Value = Left(ControlloCaratteri(CausaleXML, False), rstAppoggio.Fields("CAUSALE").DefinedSize)
                rstAppoggio.Fields("CAUSALE1").Value = ""

                rstAppoggio.Fields("NUMEROBOLLO").Value = ""
                rstAppoggio.Fields("IMPORTOBOLLO").Value = ""

                rstAppoggio.Fields("TIPOAV").Value = "V"

                rstAppoggio.Fields("TIPODOC").Value = rstMovIVA.Fields("TipoDocFE").Value

                rstAppoggio.Fields("DIVISA").Value = "EUR"
                ' DATA holds the document date as short-date text in the current culture, while
                ' DATAREALE keeps it as a Date value.
                rstAppoggio.Fields("DATA").Value = FormatDateTime(rstMovIVA.Fields("DataDoc").Value, DateFormat.ShortDate)
                rstAppoggio.Fields("DATAREALE").Value = CDate(rstMovIVA.Fields("DataDoc").Value)

                rstAppoggio.Fields("DATARICEZIONE").Value = rstMovIVA.Fields("DataOperazione").Value

                Dim SiglaRegistro As String
                ' The register sigla comes from the year, the sales register type "VE" and
                ' NRegistro. It is appended after the document number, so NDoc 15 with sigla S
                ' gives "15S".
                SiglaRegistro = SiglaRegistroDaNRegistroIVA(rstMovIVA.Fields("Anno").Value, "VE", rstMovIVA.Fields("NRegistro").Value)
                rstAppoggio.Fields("NUMERO").Value = rstMovIVA.Fields("NDoc").Value & SiglaRegistro


                ' When SNC is true the sign is reversed: ImportoDoc 100 is stored as -100. The
                ' detail lines and the summaries follow the same rule.
                If rstMovIVA.Fields("SNC").Value Then
                    rstAppoggio.Fields("IMPORTOTOTALEDOCUMENTO").Value = rstMovIVA.Fields("ImportoDoc").Value * -1
                Else
                    rstAppoggio.Fields("IMPORTOTOTALEDOCUMENTO").Value = rstMovIVA.Fields("ImportoDoc").Value
                End If

                rstAppoggio.Fields("ERRORI").Value = 0

                ' These source keys let the lookup at the start of the method find this header
                ' again on the next import of the same movement.
                rstAppoggio.Fields("NTESTATAABACO").Value = NTestataJalvevio
                rstAppoggio.Fields("ANNOABACO").Value = AnnoJalvevio

                rstAppoggio.Update()
                rstAppoggio.Close()
                rstAppoggio = Nothing

                '23/09/2021 CANCELLAZIONE ANCHE NELLE NUOVE TABELLE

                Base.Execute(ConvSQL("DELETE * FROM R_DDT WHERE NTESTATA=" & NTestataFT1 & " AND CODICEAZ='" & TestoSQL(CodAnaAzienda) & "'", True), , -1)
                Base.Execute(ConvSQL("DELETE * FROM R_LINEADDT WHERE NTESTATA=" & NTestataFT1 & " AND CODICEAZ='" & TestoSQL(CodAnaAzienda) & "'", True), , -1)
                Base.Execute(ConvSQL("DELETE * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & NTestataFT1 & " AND CODICEAZ='" & TestoSQL(CodAnaAzienda) & "'", True), , -1)

                Base.Execute(ConvSQL("DELETE * FROM R_DATIRIEPILOGO WHERE NTESTATA=" & NTestataFT1 & " AND CODICEAZ='" & TestoSQL(CodAnaAzienda) & "'", True), , -1)

                ' Open without arguments reuses the ConnectionString already set on Base, so the
                ' inserts that follow run on a freshly opened connection after the deletes.
                Base.Close()

                Base.Open()
                If Trim(IDSDI) <> "" Then


                    rstAppoggio = New ADODB.Recordset
                    ' R_Fatturecollegate was emptied above, so this adds the only linked-document
                    ' row, numbered 1, with IDSDI as its document number and no date.
                    rstAppoggio.Open("SELECT * FROM R_Fatturecollegate WHERE NTESTATA=" & NTestataFT1 & " AND CODICEAZ='" & TestoSQL(CodAnaAzienda) & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                    rstAppoggio.AddNew()
                    rstAppoggio.Fields("CODICEAZ").Value = CodAnaAzienda
                    rstAppoggio.Fields("NTESTATA").Value = NTestataFT1
                    rstAppoggio.Fields("RIFERIMENTONUMEROLINEA").Value = ""
                    rstAppoggio.Fields("NRIGO").Value = 1
                    rstAppoggio.Fields("NUMEROORDINE").Value = IDSDI
                    rstAppoggio.Fields("DATAORDINE").Value = ""
                    rstAppoggio.Fields("NUMITEM").Value = ""
                    rstAppoggio.Fields("CODICECOMMESSACONVENZIONE").Value = ""
                    rstAppoggio.Fields("CODICECUP").Value = ""
                    rstAppoggio.Fields("CODICECIG").Value = ""
                    rstAppoggio.Update()
                    rstAppoggio.Close()
                    rstAppoggio = Nothing

                End If


                NRigaFT = 1

                Dim rstND As New ADODB.Recordset

                Dim NumOrdineAutoFT, DataOrdineAutoFT As String
                NumOrdineAutoFT = ""
                DataOrdineAutoFT = ""

                rstND.Open("SELECT * FROM MovIVA WHERE NTESTATA=" & NTestataJalvevio & " AND CODICEAZ='" & TestoSQL(CodiceAzJalvevio) & "'" & " AND ANNO='" & TestoSQL(AnnoJalvevio) & "'" & " ORDER BY NRigo", BaseMAG, adOpenKeyset, adLockReadOnly)
                If Not rstND.EOF Then

                    ' Looks up the movement referenced by NTESTATAUE, within the same company and
                    ' the same year only. A reference into another year finds nothing and leaves
                    ' the number and date blank.
                    If Not IsDBNull(rstND.Fields("NTESTATAUE").Value) Then
                        If rstND.Fields("NTESTATAUE").Value <> 0 Then
                            Dim rstTe As New ADODB.Recordset
                            rstTe.Open("SELECT * FROM MovIVA WHERE NTESTATA=" & rstND.Fields("NTESTATAUE").Value & " AND CODICEAZ='" & TestoSQL(CodiceAzJalvevio) & "'" & " AND ANNO='" & TestoSQL(AnnoJalvevio) & "'" & " ORDER BY NRigo", BaseMAG, adOpenKeyset, adLockReadOnly)
                            If Not rstTe.EOF Then
                                NumOrdineAutoFT = rstTe.Fields("NDoc").Value
                                DataOrdineAutoFT = FormatDateTime(rstTe.Fields("DataDoc").Value, DateFormat.ShortDate)
                            End If
                            rstTe.Close()
                        End If
                    End If

                    ' Runs after the NTESTATAUE lookup, so when both references resolve, the
                    ' NTESTATAAF document's number and date are the ones kept.
                    If Not IsDBNull(rstND.Fields("NTESTATAAF").Value) Then
                        If rstND.Fields("NTESTATAAF").Value <> 0 Then
                            Dim rstTe As New ADODB.Recordset
                            rstTe.Open("SELECT * FROM MovIVA WHERE NTESTATA=" & rstND.Fields("NTESTATAAF").Value & " AND CODICEAZ='" & TestoSQL(CodiceAzJalvevio) & "'" & " AND ANNO='" & TestoSQL(AnnoJalvevio) & "'" & " ORDER BY NRigo", BaseMAG, adOpenKeyset, adLockReadOnly)
                            If Not rstTe.EOF Then
                                NumOrdineAutoFT = rstTe.Fields("NDoc").Value
                                DataOrdineAutoFT = FormatDateTime(rstTe.Fields("DataDoc").Value, DateFormat.ShortDate)
                            End If
                            rstTe.Close()
                        End If
                    End If

                    ' The linked-movement reference is written only when there is no IDSDI and at
                    ' least one of number or date was found, so at most one R_Fatturecollegate row
                    ' exists per header.
                    If Trim(IDSDI) = "" Then
                        If Trim(NumOrdineAutoFT & DataOrdineAutoFT) <> "" Then

                            rstAppoggio = New ADODB.Recordset
                            rstAppoggio.Open("SELECT * FROM R_Fatturecollegate WHERE NTESTATA=" & NTestataFT1 & " AND CODICEAZ='" & TestoSQL(CodAnaAzienda) & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                            rstAppoggio.AddNew()
                            rstAppoggio.Fields("CODICEAZ").Value = CodAnaAzienda
                            rstAppoggio.Fields("NTESTATA").Value = NTestataFT1
                            rstAppoggio.Fields("RIFERIMENTONUMEROLINEA").Value = ""
                            rstAppoggio.Fields("NRIGO").Value = 1
                            rstAppoggio.Fields("NUMEROORDINE").Value = NumOrdineAutoFT
                            rstAppoggio.Fields("DATAORDINE").Value = DataOrdineAutoFT
                            rstAppoggio.Fields("NUMITEM").Value = ""
                            rstAppoggio.Fields("CODICECOMMESSACONVENZIONE").Value = ""
                            rstAppoggio.Fields("CODICECUP").Value = ""
                            rstAppoggio.Fields("CODICECIG").Value = ""
                            rstAppoggio.Update()
                            rstAppoggio.Close()
                            rstAppoggio = Nothing

                        End If
                    End If

                End If

                ' Each MovIVA row becomes one detail line with quantity 1, the taxable amount as
                ' unit and total price, and NUMEROLINEA numbered 1, 2, 3 in NRigo order.
                Do Until rstND.EOF

                    rstAppoggio = New ADODB.Recordset
                    rstAppoggio.Open("SELECT * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & NTestataFT1 & " AND CODICEAZ='" & TestoSQL(CodAnaAzienda) & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                    rstAppoggio.AddNew()
                    rstAppoggio.Fields("NTESTATA").Value = NTestataFT1
                    rstAppoggio.Fields("codiceaz").Value = CodAnaAzienda
                    rstAppoggio.Fields("TIPOCESSIONEPRESTAZIONE").Value = ""
                    rstAppoggio.Fields("RITENUTA").Value = ""
                    rstAppoggio.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = ""
                    rstAppoggio.Fields("DATAINIZIOPERIODO").Value = ""
                    rstAppoggio.Fields("DATAFINEPERIODO").Value = ""
                    rstAppoggio.Fields("TIPOCESSIONEPRESTAZIONE").Value = ""
                    rstAppoggio.Fields("NUMEROLINEA").Value = NRigaFT
                    ' Trim removes the spaces between empty name parts. A company with blank Nome
                    ' and Cognome gives "Autofattura generata per: " followed by the company name,
                    ' " N.", the linked number and " del " with its date. The text is cut to the
                    ' column width before ControlloCaratteri runs.
                    rstAppoggio.Fields("DESCRIZIONE").Value = ControlloCaratteri(Mid("Autofattura generata per: " & Trim(NomeCliente & " " & CognomeCliente) & RagSocCliente & " N." & NumOrdineAutoFT & " del " & DataOrdineAutoFT, 1, rstAppoggio.Fields("DESCRIZIONE").DefinedSize), False)
                    ' A blank result after cleaning is replaced by "---" so the line never has an
                    ' empty description.
                    If Trim(rstAppoggio.Fields("DESCRIZIONE").Value) = "" Then rstAppoggio.Fields("DESCRIZIONE").Value = "---"
                    If rstND.Fields("SNC").Value Then
                        rstAppoggio.Fields("PREZZOUNITARIO").Value = rstND.Fields("Imponibile").Value * -1
                        rstAppoggio.Fields("PREZZOTOTALE").Value = rstND.Fields("Imponibile").Value * -1

                    Else
                        rstAppoggio.Fields("PREZZOUNITARIO").Value = rstND.Fields("Imponibile").Value
                        rstAppoggio.Fields("PREZZOTOTALE").Value = rstND.Fields("Imponibile").Value
                    End If

                    rstAppoggio.Fields("ALIQUOTAIVA").Value = rstND.Fields("AliqIVA").Value

                    rstAppoggio.Fields("NATURA").Value = TrovaNatura(rstND.Fields("CodiceIVA").Value)
                    rstAppoggio.Fields("QTA").Value = 1
                    rstAppoggio.Fields("UM").Value = ""

                    ' A zero rate with no natura from TrovaNatura defaults to "N2.2". Rows that
                    ' have a natura keep it.
                    If CDec(rstAppoggio.Fields("ALIQUOTAIVA").Value) = 0 Then
                        If Len(rstAppoggio.Fields("NATURA").Value) = 0 Then
                            rstAppoggio.Fields("NATURA").Value = "N2.2"
                        End If
                    End If

                    rstAppoggio.Update()
                    rstAppoggio.Close()
                    rstAppoggio = Nothing

                    NRigaFT = NRigaFT + 1

                    rstND.MoveNext()

                Loop

                ' Runs once, after every detail line for the header has been inserted and before
                ' the summaries are built.
                SistemaDecimaliRigheImportate(NTestataFT1)
                rstND.Close()
                rstND = Nothing

                Dim rstTotaliIva As New ADODB.Recordset

                rstTotaliIva.Open("SELECT * FROM MovIVA WHERE NTESTATA=" & NTestataJalvevio & " AND CODICEAZ='" & TestoSQL(CodiceAzJalvevio) & "'" & " AND ANNO='" & TestoSQL(AnnoJalvevio) & "'" & " ORDER BY NRigo", BaseMAG, adOpenKeyset, adLockReadOnly)
                ' Summary rows get their own numbering from 1. NRigaFT grows only when a row is
                ' actually added, so MovIVA rows with a blank or null CodiceIVA leave no gap.
                NRigaFT = 1
                Do Until rstTotaliIva.EOF
                    rstAppoggio = New ADODB.Recordset
                    Dim DescrizioneNatura As String
                    DescrizioneNatura = ""
                    ' The recordset is opened on every pass, even for rows that add nothing, and
                    ' it is closed at the end of each pass.
                    rstAppoggio.Open("SELECT * FROM R_DATIRIEPILOGO WHERE NTESTATA=" & NTestataFT1 & " AND CODICEAZ='" & TestoSQL(CodAnaAzienda) & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

                    If Not IsDBNull(rstTotaliIva.Fields("CodiceIVA").Value) Then
                        If Trim(rstTotaliIva.Fields("CodiceIVA").Value) <> "" Then

                            rstAppoggio.AddNew()
                            rstAppoggio.Fields("NTESTATA").Value = NTestataFT1
                            rstAppoggio.Fields("CODICEAZ").Value = CodAnaAzienda
                            rstAppoggio.Fields("NRIGO").Value = NRigaFT
                            rstAppoggio.Fields("ALIQUOTAIVA").Value = rstTotaliIva.Fields("AliqIVA").Value

                            Dim rstDescrizioneIVA As New ADODB.Recordset
                            DescrizioneNatura = ""
                            ' The CODICIIVA description is read here but used only as
                            ' RIFERIMENTONORMATIVO, and only when the row ends up with a natura.
                            rstDescrizioneIVA.Open("SELECT * FROM CODICIIVA WHERE CodiceIVA='" & TestoSQL(rstTotaliIva.Fields("CodiceIVA").Value) & "'", BaseMAG, adOpenKeyset, adLockReadOnly)
                            If Not rstDescrizioneIVA.EOF Then
                                If Not IsDBNull(rstDescrizioneIVA.Fields("Descrizione").Value) Then DescrizioneNatura = rstDescrizioneIVA.Fields("Descrizione").Value
                            End If
                            rstDescrizioneIVA.Close()
                            rstDescrizioneIVA = Nothing

                            rstAppoggio.Fields("NATURA").Value = TrovaNatura(rstTotaliIva.Fields("CodiceIVA").Value)
                            rstAppoggio.Fields("SPESEACCESSORIE").Value = "0"

                            If rstTotaliIva.Fields("SNC").Value Then
                                ' The rounding is computed from the header number, the taxable
                                ' amount, the rate and the natura. It is called after the detail
                                ' lines exist, and its sign is reversed with the other amounts
                                ' when SNC is true.
                                rstAppoggio.Fields("ARROTONDAMENTO").Value = CalcolaArrotondamentoPerGestionali(NTestataFT1, CDec(rstTotaliIva.Fields("Imponibile").Value), rstAppoggio.Fields("ALIQUOTAIVA").Value, rstAppoggio.Fields("NATURA").Value) * -1
                                rstAppoggio.Fields("IMPONIBILEIMPORTO").Value = rstTotaliIva.Fields("Imponibile").Value * -1
                                rstAppoggio.Fields("IMPOSTA").Value = rstTotaliIva.Fields("Imposta").Value * -1
                            Else
                                rstAppoggio.Fields("ARROTONDAMENTO").Value = CalcolaArrotondamentoPerGestionali(NTestataFT1, CDec(rstTotaliIva.Fields("Imponibile").Value), rstAppoggio.Fields("ALIQUOTAIVA").Value, rstAppoggio.Fields("NATURA").Value)
                                rstAppoggio.Fields("IMPONIBILEIMPORTO").Value = rstTotaliIva.Fields("Imponibile").Value
                                rstAppoggio.Fields("IMPOSTA").Value = rstTotaliIva.Fields("Imposta").Value
                            End If

                            ' ESIGIBILITAIVA stays blank unless a flag applies and the rate is not
                            ' zero. SOS gives "D", and SplitP is checked afterwards, so a row with
                            ' both flags and a rate of 22 ends with "S", while a zero-rate row
                            ' stays blank.
                            rstAppoggio.Fields("ESIGIBILITAIVA").Value = ""
                            If Not IsDBNull(rstTotaliIva.Fields("SOS").Value) Then
                                If rstTotaliIva.Fields("SOS").Value = True Then
                                    If CDec(rstAppoggio.Fields("ALIQUOTAIVA").Value) <> 0 Then
                                        rstAppoggio.Fields("ESIGIBILITAIVA").Value = "D"
                                    End If
                                End If
                            End If

                            If Not IsDBNull(rstTotaliIva.Fields("SplitP").Value) Then
                                If rstTotaliIva.Fields("SplitP").Value = True Then
                                    If CDec(rstAppoggio.Fields("ALIQUOTAIVA").Value) <> 0 Then
                                        rstAppoggio.Fields("ESIGIBILITAIVA").Value = "S"
                                    End If
                                End If
                            End If

                            rstAppoggio.Fields("FORZATURA").Value = False
                            rstAppoggio.Fields("RIFERIMENTONORMATIVO").Value = ""

                            If rstAppoggio.Fields("NATURA").Value <> "" Then
                                rstAppoggio.Fields("RIFERIMENTONORMATIVO").Value = DescrizioneNatura
                            End If

                            rstAppoggio.Update()

                            ' Clears the shared flag whenever a zero-rate "N2.2" summary row is
                            ' written. No branch in this method sets it to True.
                            If CDec(rstAppoggio.Fields("ALIQUOTAIVA").Value) = 0 Then
                                If rstAppoggio.Fields("NATURA").Value = "N2.2" Then
                                    AggiungiAliquota0 = False
                                End If
                            End If

                            NRigaFT = NRigaFT + 1

                        End If
                    End If


                    rstAppoggio.Close()
                    rstAppoggio = Nothing

                    rstTotaliIva.MoveNext()
                Loop

                rstTotaliIva.Close()
                rstTotaliIva = Nothing

                rstMovIVA.Close()
                rstMovIVA = Nothing

                ' Called only when MovIVA had rows, after the customer, header, link, detail and
                ' summary tables have all been rewritten for NTestataFT1.
                CreaFileXML(NTestataFT1, 0, False, False, False)

            End If
            ' Only BaseMAG is closed on the normal path, and Base stays open.
            BaseMAG.Close()
            BaseMAG = Nothing

        Catch ex As Exception

            ' Errors are reported here and not rethrown. The caller receives 0 when an error
            ' occurred, so an incomplete import is never returned as a valid header. BaseMAG is
            ' closed here, which also closes the recordsets still open on it.
            GestioneErroreNet(0, ex.Message, "", False)
            NTestataFT = 0
            If BaseMAG IsNot Nothing Then
                If BaseMAG.State <> ObjectStateEnum.adStateClosed Then BaseMAG.Close()
            End If

        End Try

        Return NTestataFT

    End Function

End Class
