' Copies one issued sales document from the management database on BaseMAG into the electronic
' invoicing tables on Base: customer, general data, lines with their child rows, VAT summary,
' payment schedule and attachment. ImportaDaJalvevioEnterprise opens BaseMAG itself, finds or
' allocates the target NTESTATA, deletes each child table's rows for it and writes them again, so
' repeated imports of one source document land on the same header. It shares class-level state
' with the rest of the class: Base, BaseMAG, CodiceAzJalvevio, CodAnaAzienda, AggiungiAliquota0
' and ContaRighiVen. After the copy it can show a correction form, create the XML, run the formal
' check and open the mass-sending form, in that order.
Imports ADODB

Partial Public Class clsImportEsternoJalvevioEnterprise

    ''' <summary>
    ''' This method copies one issued invoice, found in BaseMAG by NTestataJalvevio, AnnoJalvevio and
    ''' CodiceAzAE, into the electronic invoicing tables on Base, and returns its NTESTATA. A
    ''' re-import reuses the existing NTESTATA and rebuilds its rows. A document whose sending
    ''' progressive is archived is not touched.
    ''' </summary>
    Public Function ImportaDaJalvevioEnterprise(ByVal CodiceAzAE As String, ByVal NTestataJalvevio As Long, ByVal AnnoJalvevio As String, ByVal nIndiceBolle As Long, ByVal CreazioneFileXml As Boolean, ByVal Invia As Boolean, ByVal Stampa As Boolean, ByVal ApriformMassivo As Boolean, ByVal EseguiControlloFormale As Boolean, ByVal NomeFileAllegato As String, ByVal ApriCIGGUP As Boolean, ByVal CodiceValuta As String, AnnoNIndiceBolle As String) As Long

        ' Stays 0 unless an earlier import of the same source document is found at the header
        ' lookup. Only a positive value leads to the archive check, so a document that was never
        ' given a sending progressive is always rebuilt.
        Dim ProgressivoInvio As Long

        ' RiapriDTB is the first call inside the Try, ahead of every query. A failure there also
        ' ends in the Catch, which makes the function return 0.
        Try
            '20090604 Attenzione è già attiva la RiapriDTB
            RiapriDTB()

            ' Highest VAT rate among the imported lines. It is used only for the
            ' additional-expenses line, and Natura holds the nature taken from the same line.
            Dim IncPerc As Decimal
            Dim Natura As String
            ' Target NTESTATA on Base. The value -1 means no earlier import was found and a new
            ' number must still come from NumeraTestata.
            Dim NewNTestata As Long
            ' rs holds the source header and stays open almost to the end. RS2 is reused for the
            ' client and AnaPerFis lookups, rsRigo for nearly every write on Base, rsIva for rate
            ' lookups in CODICIIVA, and rsRigoV for the source lines.
            Dim rs As Recordset = New Recordset
            Dim RS2 As Recordset = New Recordset
            Dim rsRigo As Recordset = New Recordset
            Dim rsIva As Recordset = New Recordset
            Dim rsRigoV As Recordset = New Recordset
            ' Recipient code. It is taken from the document header first and from the client
            ' record only when the header leaves it blank.
            Dim vbCodDest As String = ""
            ' NRIGO that R_DATIBENISERVIZI gives to the line just written, read back after Update.
            ' Child rows point to their line through NRIGOPRINCIPALE with this value.
            Dim NRigoCostr As Integer
            ' Running NRIGO for child rows of the whole document: contracts, article codes,
            ' discounts, other management data and related documents. The VAT summary later reuses
            ' it, restarting at 1.
            Dim nRigoVen As Integer
            ' Payment schedule rows read from MOVPARTITE, or from ValMOVPARTITE for a foreign
            ' currency. The recordset stays open from the header read until the payment rows are
            ' written.
            Dim rsTip As Recordset = New Recordset
            ' Payment condition and payment mode looked up in CodiciPagamento for each schedule
            ' row. Only their first word is stored.
            Dim CondizionePagamentoPA As String
            Dim ModalitaPagamentoPA As String
            Dim rsCodiciP As Recordset = New Recordset
            ' Position of the first space that InStr returns, or 0 when there is none. It is used
            ' to cut the payment condition and mode down to their first word.
            Dim ConStr As Short
            ' Copy of nIndiceBolle. It decides whether the source lines are opened at the start
            ' and closed at the end, and both checks must stay in step.
            Dim IndiceBolle As Long
            Dim AnnoIndiceBolle As String
            Dim PEC As String = ""
            ' Per-unit discount already applied to the current line. Each further percentage
            ' discount is computed on the price minus this amount.
            Dim ScontoIp As Decimal = 0
            ' Withholding type and payment reason for the first withholding. They start from the
            ' defaults set below and are replaced by the Aziende values when these are present.
            Dim TipoRitAcc As String
            Dim CausalePagamentoRA As String
            ' CAUSALE text from Aziende.CausaleXML. CausaleEcobonus feeds CAUSALE7, which is
            ' written only when the document has an ecobonus percentage.
            Dim CausaleSI As String = ""
            ' Stays empty for EUR, so CAUSALE6 is cleared on a EUR import and filled with the
            ' fixed text only for other currencies.
            Dim vbValutaEsteraCausale As String = ""
            Dim CausaleEcobonus As String = ""
            ' Set when AnaPerFis has a row for the customer code. It makes the customer record
            ' carry first and last name instead of the company name.
            Dim bPersonaFisica As Boolean = False
            Dim NomePersona As String = ""
            Dim CognomePersona As String = ""

            ' Runs before CodiceAzJalvevio is overwritten with CodiceAzAE on the next step.
            VerificaAziendaInJalvevioEnterprise(False)

            ' CodiceAzJalvevio selects rows in BaseMAG, while CodAnaAzienda keys every table on
            ' Base. The two must not be swapped in the queries below.
            CodiceAzJalvevio = CodiceAzAE

            ' Copies of the three text keys with each single quote doubled, for use inside SQL
            ' literals: a code O'B becomes O''B. They are built after CodiceAzJalvevio is set, so
            ' SqlCodiceAzJalvevio reflects CodiceAzAE.
            Dim SqlAnnoJalvevio As String = Replace(AnnoJalvevio, "'", "''")
            Dim SqlCodiceAzJalvevio As String = Replace(CodiceAzJalvevio, "'", "''")
            Dim SqlCodAnaAzienda As String = Replace(CodAnaAzienda, "'", "''")

            'Carica BaseMag
            If TipoServer = "ACCESS" Then
                ' Access branch: the database path comes from the JalvevioUI/Costanti registry
                ' settings, and the SQL Server names are cleared.
                PathDBAccess = GetSetting("JalvevioUI", "Costanti", "PathDBAccess", "")
                NomeServerSQL = ""
                NomeDBSQL = ""

                ' Share Deny None in the Jet connection string lets other programs keep the same
                ' file open while this import reads it.
                BaseConnStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & PathDBAccess & _
                                ";Mode=ReadWrite|Share Deny None" & _
                                ";Persist Security Info=False" & _
                                ";Jet OLEDB:Database Password=" & "DB_PASSWORD_PLACEHOLDER" & ";"

                ' ServerSql is a class-level flag: empty for Access and "SI" for SQL Server. Other
                ' code can read it after this method has run.
                ServerSql = ""

            Else
                ServerSql = "SI"
                PathDBAccess = ""
                ' Clears the stored Access path, so a later GetSetting of PathDBAccess returns an
                ' empty string once SQL Server is in use.
                SaveSetting("JalvevioUI", "Costanti", "PathDBAccess", "")
                NomeServerSQL = GetSetting("JalvevioUI", "Costanti", "NomeServerSQL", "")
                NomeDBSQL = GetSetting("JalvevioUI", "Costanti", "NomeDBSQL", "")
                ' SQL Server connection through the sqloledb provider. The server and database
                ' names come from the registry settings read just above.
                BaseConnStr = "Provider=sqloledb;Data Source=" & NomeServerSQL & _
                                ";Initial Catalog=" & NomeDBSQL & _
                                ";User Id=" & "ABACOAZIENDALE" & _
                                ";Password=" & "DB_PASSWORD_PLACEHOLDER"
            End If

            ' BaseConnStr and ConnessioneMAG are class-level, so the connection string built here
            ' stays visible after the call. BaseMAG is opened here and closed on the archived
            ' exit, after XML creation, or in the Catch.
            ConnessioneMAG = BaseConnStr
            BaseMAG.ConnectionString = ConnessioneMAG
            BaseMAG.Open()

            ' Class-level state left over from a previous call is reset. Zero-rate lines set
            ' AggiungiAliquota0 and summary slots clear it. ContaRighiVen numbers the lines from
            ' 1.
            AggiungiAliquota0 = False
            nRigoVen = 0
            vbCodDest = ""
            PEC = ""

            IndiceBolle = nIndiceBolle
            AnnoIndiceBolle = AnnoNIndiceBolle
            ContaRighiVen = 1

            ' Sentinel meaning "no existing header". It is replaced either by the NTESTATA found
            ' in T_DatiGenerali or by NumeraTestata.
            NewNTestata = -1
            rsRigo = New Recordset
            ' Looks for an earlier import through NTESTATAABACO and ANNOABACO, which this method
            ' itself writes into T_DatiGenerali. It is limited to sales documents (TIPOAV 'V') of
            ' the Base company, and only the first matching row is used.
            rsRigo.Open("SELECT * FROM T_DatiGenerali WHERE NTESTATAABACO=" & NTestataJalvevio & " AND ANNOABACO='" & SqlAnnoJalvevio & "' AND CODICEAZ='" & SqlCodAnaAzienda & "' AND TIPOAV='V'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If Not rsRigo.EOF Then
                NewNTestata = rsRigo.Fields("NTESTATA").Value
                ProgressivoInvio = rsRigo.Fields("ProgressivoInvio").Value
                ' The result is set already here, so the archived early exit still returns the
                ' existing NTESTATA to the caller.
                ImportaDaJalvevioEnterprise = NewNTestata
            End If
            rsRigo.Close()
            rsRigo = Nothing

            Dim rsAzienda As Recordset

            ' Nothing is checked when ProgressivoInvio is 0 or less. Only a header that already
            ' has a sending progressive goes through DocumentoArchiviato.
            If Not ProgressivoInvio > 0 Then
            Else
                'Se ha già il protocollo non si può aggiornare
                If DocumentoArchiviato(ProgressivoInvio) Then
                    ' An archived progressive ends the import without writing anything. Both
                    ' connections are closed, errors while closing are ignored, and the caller
                    ' receives the NTESTATA found above.
                    Try
                        BaseMAG.Close()
                        Base.Close()
                    Catch exChiusura As Exception
                    End Try
                    ' Both connection objects are released before leaving, so code that runs after
                    ' this exit cannot reuse them without creating them again.
                    Base = Nothing
                    BaseMAG = Nothing
                    Exit Function
                Else
                    ' When the progressive is not archived, its FILECREATI rows are removed before
                    ' the data is rebuilt. T_CESSIONARIO.PROGRESSIVOINVIO is reset to 0 further
                    ' down.
                    Base.Execute(ConvSQL("DELETE * FROM FILECREATI WHERE ProgressivoInvio=" & ProgressivoInvio & " AND CODICEAZ='" & SqlCodAnaAzienda & "'", True, False))
                End If
            End If

            rsAzienda = New Recordset
            ' Company settings come from BaseMAG with the source company code. A missing row
            ' leaves every default below in place.
            rsAzienda.Open("SELECT * FROM Aziende WHERE CodiceAz='" & SqlCodiceAzJalvevio & "'", BaseMAG, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)

            CausaleSI = ""
            CausaleEcobonus = ""
            ' Defaults RT02 and A are used when the company row is missing or the matching field
            ' is null.
            TipoRitAcc = "RT02"
            CausalePagamentoRA = "A"
            If Not rsAzienda.EOF Then
                If Not IsDBNull(rsAzienda.Fields("CausaleXML").Value) Then CausaleSI = rsAzienda.Fields("CausaleXML").Value
                If Not IsDBNull(rsAzienda.Fields("CausaleXMLEcobonus").Value) Then CausaleEcobonus = rsAzienda.Fields("CausaleXMLEcobonus").Value
                If Not IsDBNull(rsAzienda.Fields("TipoAziendaRA").Value) Then TipoRitAcc = rsAzienda.Fields("TipoAziendaRA").Value
                If Not IsDBNull(rsAzienda.Fields("CausalePagamentoAziendaRA").Value) Then CausalePagamentoRA = rsAzienda.Fields("CausalePagamentoAziendaRA").Value
            End If

            rsAzienda.Close()
            rsAzienda = Nothing


            'CAUSALE VALUTA ESTERA
            If CodiceValuta <> "EUR" Then vbValutaEsteraCausale = "Gli importi dell’imponibile e dell’IVA delle singole righe e dei dati di riepilogo sono in Euro e solo l’importo totale della fattura si intende in valuta estera (AdE Faq n.64 del 19/07/2019)"

            ' The header and lines always come from TESTATEDOC and RIGHIDOC. Only the payment
            ' schedule switches to ValMOVPARTITE for a currency other than EUR.
            rs = New Recordset
            rsRigoV = New Recordset
            Dim TabTESTATEDOC As String = "TESTATEDOC"
            Dim TabRighiDOC As String = "RIGHIDOC"
            Dim TabMovPartite As String = "MOVPARTITE"
            If CodiceValuta <> "EUR" Then TabMovPartite = "ValMOVPARTITE"


            ' The source header is read-only and stays open until the end, because every later
            ' section reads from it.
            rs.Open("SELECT * FROM [" & TabTESTATEDOC & "] WHERE NTESTATA=" & NTestataJalvevio & " AND CODICEAZ='" & SqlCodiceAzJalvevio & "' AND ANNO='" & SqlAnnoJalvevio & "'", BaseMAG, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            ' Source lines are opened only when IndiceBolle is 0, and they are closed at the end
            ' under the same condition.
            If IndiceBolle = 0 Then
                rsRigoV.Open("SELECT * FROM [" & TabRighiDOC & "] WHERE NTESTATA=" & NTestataJalvevio & " AND CODICEAZ='" & SqlCodiceAzJalvevio & "' AND ANNO='" & SqlAnnoJalvevio & "' ORDER BY Rigo", BaseMAG, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            End If

            ' Without a source header nothing is written. The caller then gets the NTESTATA found
            ' at the lookup, or 0 when there was none.
            If Not rs.EOF Then
                ' PACODICEDEST and PEC on the document header take precedence over the values
                ' stored on the client.
                If Not IsDBNull(rs.Fields("PACODICEDEST").Value) Then vbCodDest = rs.Fields("PACODICEDEST").Value

                If Not IsDBNull(rs.Fields("PEC").Value) Then
                    PEC = rs.Fields("PEC").Value
                End If

                rsTip = New Recordset
                ' Only rows with AzioneSuPartita 'G' are taken, in NScadenza order. Payment rows
                ' are therefore numbered in due-date order from 0.
                rsTip.Open("SELECT * FROM [" & TabMovPartite & "] WHERE CodiceAz='" & SqlCodiceAzJalvevio & "' AND Anno='" & SqlAnnoJalvevio & "' AND NTestata=" & NTestataJalvevio & " AND AzioneSuPartita='G' ORDER BY NScadenza", BaseMAG, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)

                rsRigo = New Recordset
                RS2 = New Recordset
                'Apre T_Cessionario
                rsRigo.Open("SELECT * FROM T_CESSIONARIO WHERE NTESTATA=" & NewNTestata & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

                'Apre Cliente
                RS2.Open("SELECT * FROM CLIENTI WHERE CODICEAZ='" & SqlCodiceAzJalvevio & "' AND CODICEANA='" & Replace(rs.Fields("CODICEANA").Value & "", "'", "''") & "'", BaseMAG, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                ' The client record fills PEC and the recipient code only where the document
                ' header left them blank or null.
                If Not RS2.EOF Then
                    If Trim(PEC) = "" Then
                        If Not IsDBNull(RS2.Fields("PEC").Value) Then PEC = RS2.Fields("PEC").Value
                    End If

                    If Trim(vbCodDest) = "" Then
                        If Not IsDBNull(RS2.Fields("PACODICEDEST").Value) Then vbCodDest = RS2.Fields("PACODICEDEST").Value
                    End If
                End If
                ' RS2 is closed and released so that it can be reopened for the AnaPerFis lookup.
                RS2.Close()
                RS2 = Nothing


                'leggo anagrafica AnaPerFis
                bPersonaFisica = False
                ' AnaPerFis is searched by CODICEANA alone. Any row found switches the customer to
                ' a natural person.
                RS2 = New Recordset
                RS2.Open("SELECT * FROM AnaPerFis WHERE CODICEANA='" & Replace(rs.Fields("CODICEANA").Value & "", "'", "''") & "'", BaseMAG, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                ' NOME and COGNOME are copied only when not null. Otherwise they keep their empty
                ' initial values.
                If Not RS2.EOF Then
                    bPersonaFisica = True
                    If Not IsDBNull(RS2.Fields("nome").Value) Then NomePersona = RS2.Fields("nome").Value
                    If Not IsDBNull(RS2.Fields("Cognome").Value) Then CognomePersona = RS2.Fields("Cognome").Value
                End If
                RS2.Close()
                RS2 = Nothing

                ' Numbering happens only after the T_CESSIONARIO recordset was opened. For a new
                ' document that query selected NTESTATA -1 and is filled through AddNew.
                If NewNTestata = -1 Then
                    NewNTestata = NumeraTestata()
                End If

                ' From here on the function returns the target NTESTATA. Only the Catch can still
                ' replace it, with 0.
                ImportaDaJalvevioEnterprise = NewNTestata

                ' Second-withholding rows are cleared. They are written again further down if
                ' ImportoRitAcc2 is nonzero.
                Base.Execute(ConvSQL("DELETE * FROM R_DatiRitenuta WHERE NTESTATA=" & NewNTestata & " AND CODICEAZ='" & SqlCodAnaAzienda & "'", True, False))

                ' On a re-import the existing T_CESSIONARIO row is updated in place. Otherwise a
                ' new row is added to the open recordset.
                If rsRigo.EOF Then
                    rsRigo.AddNew()
                End If
                ' Keys are rewritten on every import, and a newly numbered document gets its final
                ' NTESTATA here.
                rsRigo.Fields("NTESTATA").Value = NewNTestata
                rsRigo.Fields("CODICEAZ").Value = CodAnaAzienda
                ' Each import resets PROGRESSIVOINVIO to 0 and INVIATO to False on the customer
                ' record.
                rsRigo.Fields("PROGRESSIVOINVIO").Value = 0
                rsRigo.Fields("INVIATO").Value = False
                ' Every name field is blanked first, so switching between company and person
                ' leaves no stale value.
                rsRigo.Fields("TITOLO").Value = ""
                rsRigo.Fields("RAGIONESOCIALE").Value = ""
                rsRigo.Fields("NOME").Value = ""
                rsRigo.Fields("COGNOME").Value = ""
                If Not bPersonaFisica Then
                    ' Mid up to DefinedSize truncates to the column width: a 100-character name
                    ' written into an 80-character column keeps its first 80 characters.
                    rsRigo.Fields("RAGIONESOCIALE").Value = Mid(rs.Fields("RAGIONESOCIALE").Value, 1, rsRigo.Fields("RAGIONESOCIALE").DefinedSize)
                Else
                    ' First and last name come from AnaPerFis, and RAGIONESOCIALE stays empty.
                    rsRigo.Fields("NOME").Value = NomePersona
                    rsRigo.Fields("COGNOME").Value = CognomePersona
                End If
                'PARTITA IVA PER CLIENTE ESTERO
                If vbCodDest = "XXXXXXX" Then
                    ' Default VAT number 99999999999. The source value is split only when its
                    ' first two characters are not numeric: DE123456789 becomes NAZIONE DE and
                    ' PARTITAIVA 123456789.
                    rsRigo.Fields("PARTITAIVA").Value = "99999999999"
                    If Trim(rs.Fields("PARTITAIVA").Value) <> "" Then
                        If IsNumeric(Mid(rs.Fields("PARTITAIVA").Value, 1, 2)) = False Then
                            rsRigo.Fields("NAZIONE").Value = Mid(rs.Fields("PARTITAIVA").Value, 1, 2)
                            ' Mid from position 3 with the full length as count returns everything
                            ' after the first two characters.
                            rsRigo.Fields("PARTITAIVA").Value = Mid(rs.Fields("PARTITAIVA").Value, 3, Len(rs.Fields("PARTITAIVA").Value))
                            ' A remainder that fails ControlloCodiceIVAEuropeo, or is blank, falls
                            ' back to 99999999999. A source value starting with digits keeps that
                            ' default and leaves NAZIONE unchanged.
                            If Not ControlloCodiceIVAEuropeo(rsRigo.Fields("NAZIONE").Value, rsRigo.Fields("PARTITAIVA").Value) Then rsRigo.Fields("PARTITAIVA").Value = "99999999999"
                            If Trim(rsRigo.Fields("PARTITAIVA").Value) = "" Then rsRigo.Fields("PARTITAIVA").Value = "99999999999"
                        End If
                    End If
                    ' Postcode 00000, province EE and an empty tax code are written in both
                    ' branches that handle the special recipient codes.
                    rsRigo.Fields("CAP").Value = "00000"
                    rsRigo.Fields("PROVINCIA").Value = "EE"
                    rsRigo.Fields("CODICEFISCALE").Value = ""

                ElseIf vbCodDest = "2R4GTO8" Then

                    ' Unlike the previous branch, the first two characters are always taken as the
                    ' nation, with no numeric test: FR12345678901 gives FR and 12345678901.
                    rsRigo.Fields("NAZIONE").Value = Mid(rs.Fields("PARTITAIVA").Value, 1, 2)
                    rsRigo.Fields("PARTITAIVA").Value = Mid(rs.Fields("PARTITAIVA").Value, 3, Len(rs.Fields("PARTITAIVA").Value))
                    If Not ControlloCodiceIVAEuropeo(rsRigo.Fields("NAZIONE").Value, rsRigo.Fields("PARTITAIVA").Value) Then rsRigo.Fields("PARTITAIVA").Value = "99999999999"
                    ' The same fallback to 99999999999 applies when the check fails or nothing is
                    ' left after the split.
                    If Trim(rsRigo.Fields("PARTITAIVA").Value) = "" Then rsRigo.Fields("PARTITAIVA").Value = "99999999999"
                    rsRigo.Fields("CAP").Value = "00000"
                    rsRigo.Fields("PROVINCIA").Value = "EE"
                    rsRigo.Fields("CODICEFISCALE").Value = ""

                Else
                    ' Replace removes every IT in the value, not only a prefix, before truncating
                    ' to the column: IT01234567890 becomes 01234567890. NAZIONE is then fixed to
                    ' IT.
                    rsRigo.Fields("PARTITAIVA").Value = Mid(Replace(rs.Fields("PARTITAIVA").Value, "IT", ""), 1, rsRigo.Fields("PARTITAIVA").DefinedSize)
                    rsRigo.Fields("NAZIONE").Value = "IT"
                    ' In the domestic branch only, the tax code, postcode and province are copied
                    ' from the header.
                    rsRigo.Fields("CODICEFISCALE").Value = Trim(rs.Fields("CODICEFISCALE").Value)
                    rsRigo.Fields("CAP").Value = Mid(rs.Fields("CAP").Value, 1, rsRigo.Fields("CAP").DefinedSize)
                    rsRigo.Fields("PROVINCIA").Value = Mid(rs.Fields("PROVINCIA").Value, 1, rsRigo.Fields("PROVINCIA").DefinedSize)

                End If

                ' Address fields are truncated to their column widths with Mid, the same way as
                ' the company name.
                rsRigo.Fields("CODEORI").Value = ""
                rsRigo.Fields("INDIRIZZO").Value = Mid(rs.Fields("INDIRIZZO").Value, 1, rsRigo.Fields("INDIRIZZO").DefinedSize)
                rsRigo.Fields("NUMEROCIVICO").Value = Mid(rs.Fields("NUMEROCIVICO").Value, 1, rsRigo.Fields("NUMEROCIVICO").DefinedSize)
                rsRigo.Fields("COMUNE").Value = Mid(rs.Fields("COMUNE").Value, 1, rsRigo.Fields("COMUNE").DefinedSize)


                ' The client's CodCliFor is stored as the customer's administration reference, cut
                ' to the column width.
                rsRigo.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = Mid(rs.Fields("CodCliFor").Value, 1, rsRigo.Fields("RIFERIMENTOAMMINISTRAZIONE").DefinedSize)


                ' All fields ending in SE are cleared on every import, so no value from an earlier
                ' import survives in them.
                rsRigo.Fields("TITOLOSE").Value = ""
                rsRigo.Fields("RAGIONESOCIALESE").Value = ""
                rsRigo.Fields("NOMESE").Value = ""
                rsRigo.Fields("COGNOMESE").Value = ""
                rsRigo.Fields("PARTITAIVASE").Value = ""
                rsRigo.Fields("CODICEFISCALESE").Value = ""
                rsRigo.Fields("NAZIONESE").Value = ""
                rsRigo.Fields("CODEORISE").Value = ""

                ' Whatever recipient code was found is stored first. The next check replaces it
                ' when it is blank.
                rsRigo.Fields("CODICEDESTINATARIOPA").Value = vbCodDest
                rsRigo.Fields("PEC").Value = PEC

                ' Both branches give 0000000 whenever the recipient code is blank, with or without
                ' a PEC. A PEC with no code therefore gives 0000000 while the PEC is kept.
                If Trim(PEC) <> "" And Trim(vbCodDest) = "" Then
                    rsRigo.Fields("CODICEDESTINATARIOPA").Value = "0000000"
                ElseIf Trim(PEC) = "" And Trim(vbCodDest) = "" Then
                    rsRigo.Fields("CODICEDESTINATARIOPA").Value = "0000000"
                End If

                rsRigo.Fields("tiposogg").Value = ""

                ' The customer record is written and its recordset released before the
                ' general-data recordset reuses rsRigo.
                rsRigo.Update()
                rsRigo.Close()
                rsRigo = Nothing

                ' Child tables of the target header are emptied, each filtered by NTESTATA and the
                ' Base company, so the sections below rebuild them from the source without
                ' duplicates.
                Base.Execute(ConvSQL("DELETE * FROM R_ScontiMaggiorazione WHERE NTESTATA=" & NewNTestata & " AND CODICEAZ='" & SqlCodAnaAzienda & "'", True, False))
                Base.Execute(ConvSQL("DELETE * FROM R_SCONTI WHERE NTESTATA=" & NewNTestata & " AND CODICEAZ='" & SqlCodAnaAzienda & "'", True, False))
                Base.Execute(ConvSQL("DELETE * FROM R_Ordini WHERE CODICEAZ='" & SqlCodAnaAzienda & "' AND NTESTATA=" & NewNTestata & "", True, False))
                Base.Execute(ConvSQL("DELETE * FROM R_Contratti WHERE CODICEAZ='" & SqlCodAnaAzienda & "' AND NTESTATA=" & NewNTestata & "", True, False))
                Base.Execute(ConvSQL("DELETE * FROM R_Convenzioni WHERE CODICEAZ='" & SqlCodAnaAzienda & "' AND NTESTATA=" & NewNTestata & "", True, False))
                Base.Execute(ConvSQL("DELETE * FROM R_Ricezioni WHERE CODICEAZ='" & SqlCodAnaAzienda & "' AND NTESTATA=" & NewNTestata & "", True, False))
                Base.Execute(ConvSQL("DELETE * FROM R_Fatturecollegate WHERE CODICEAZ='" & SqlCodAnaAzienda & "' AND NTESTATA=" & NewNTestata & "", True, False))


                rsRigo = New Recordset

                ' Opened with the Base-side keys. On a re-import this is the row found by the
                ' lookup at the start.
                rsRigo.Open("SELECT * FROM T_DatiGenerali WHERE NTESTATA=" & NewNTestata & " AND CodiceAz='" & SqlCodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                ' Defaults are written only for a new row. On an existing row every field not
                ' assigned below keeps its stored value.
                If rsRigo.EOF Then
                    rsRigo.AddNew()

                    ' FORZATURATOTDOC is set to 0, then to False further down, and becomes True
                    ' only when the header has a nonzero ecobonus percentage.
                    rsRigo.Fields("FORZATURATOTDOC").Value = 0
                    rsRigo.Fields("NTESTATA").Value = NewNTestata
                    rsRigo.Fields("CODICEAZ").Value = CodAnaAzienda
                    rsRigo.Fields("PROGRESSIVOINVIO").Value = 0
                    rsRigo.Fields("TIPORITENUTA").Value = ""
                    rsRigo.Fields("IMPORTORITENUTA").Value = ""
                    rsRigo.Fields("ALIQUOTARITENUTA").Value = ""
                    rsRigo.Fields("CAUSALEPAGAMENTO").Value = ""
                    rsRigo.Fields("NUMEROBOLLO").Value = ""
                    rsRigo.Fields("ARROTONDAMENTO").Value = ""

                    rsRigo.Fields("CAUSALE").Value = ""
                    rsRigo.Fields("CAUSALE1").Value = ""

                    rsRigo.Fields("CAUSALE2").Value = ""
                    rsRigo.Fields("CAUSALE3").Value = ""
                    rsRigo.Fields("CAUSALE4").Value = ""
                    rsRigo.Fields("CAUSALE5").Value = ""
                    rsRigo.Fields("CAUSALE6").Value = ""
                    rsRigo.Fields("CAUSALE7").Value = ""
                    rsRigo.Fields("CAUSALE8").Value = ""
                    rsRigo.Fields("CAUSALE9").Value = ""

                    rsRigo.Fields("ART73").Value = ""
                    rsRigo.Fields("NUMEROFATTURAPRINCIPALE").Value = ""
                    rsRigo.Fields("DATAFATTURAPRINCIPALE").Value = ""
                    rsRigo.Fields("NORMADIRIFERIMENTO").Value = ""
                    rsRigo.Fields("RIFERIMENTOFASE1").Value = ""
                    rsRigo.Fields("RIFERIMENTOFASE2").Value = ""
                    rsRigo.Fields("RIFERIMENTOFASE3").Value = ""
                    rsRigo.Fields("RIFERIMENTOFASE4").Value = ""
                    rsRigo.Fields("RIFERIMENTOFASE5").Value = ""
                    rsRigo.Fields("RIFERIMENTOFASE6").Value = ""
                    rsRigo.Fields("VEICOLODATA").Value = ""
                    rsRigo.Fields("VEICOLOTOTALEPERCORSO").Value = ""
                    rsRigo.Fields("IMPORTOBOLLO").Value = ""
                    ' LETTO is set to True only when the row is created. A re-import does not
                    ' touch it.
                    rsRigo.Fields("LETTO").Value = True
                    rsRigo.Fields("FORZATURATOTDOC").Value = False
                    ' The inner test runs only after the null check, so a null PercScEcobonus
                    ' never reaches the comparison.
                    If IsDBNull(rs.Fields("PercScEcobonus").Value) = False Then
                        If rs.Fields("PercScEcobonus").Value <> 0 Then rsRigo.Fields("FORZATURATOTDOC").Value = True
                    End If
                End If


                'CAUSALI
                rsRigo.Fields("CAUSALE").Value = Left(ControlloCaratteri(CausaleSI, False), rsRigo.Fields("CAUSALE").DefinedSize)

                'modifico la causale
                If Not IsDBNull(rs.Fields("Note").Value) Then rsRigo.Fields("CAUSALE1").Value = Left(ControlloCaratteri(rs.Fields("Note").Value, False), rsRigo.Fields("CAUSALE1").DefinedSize) Else rsRigo.Fields("CAUSALE1").Value = ""

                'causale2
                If Not IsDBNull(rs.Fields("NSBolla").Value) Then
                    ' CAUSALE2 to CAUSALE5 are assigned only when the source value is non-blank.
                    ' On a re-import they keep their stored text when the source field is now
                    ' empty.
                    If Trim(rs.Fields("NSBolla").Value) <> "" Then
                        ' Prefix plus value, for example NSBolla 45 gives "Ns. D.D.T.: 45". It
                        ' passes through ControlloCaratteri and is cut with Left to the column
                        ' size.
                        rsRigo.Fields("CAUSALE2").Value = Left(ControlloCaratteri("Ns. D.D.T.: " & rs.Fields("NSBolla").Value, False), rsRigo.Fields("CAUSALE2").DefinedSize)
                    End If
                End If
                'causale3
                If Not IsDBNull(rs.Fields("NSOrdine").Value) Then
                    If Trim(rs.Fields("NSOrdine").Value) <> "" Then
                        ' Same pattern as CAUSALE2, with the "Ns. Ordine: " prefix and the
                        ' NSOrdine value.
                        rsRigo.Fields("CAUSALE3").Value = Left(ControlloCaratteri("Ns. Ordine: " & rs.Fields("NSOrdine").Value, False), rsRigo.Fields("CAUSALE3").DefinedSize)
                    End If
                End If

                'causale4
                If Not IsDBNull(rs.Fields("VSOrdine").Value) Then
                    If Trim(rs.Fields("VSOrdine").Value) <> "" Then
                        ' Same pattern, with the "Vs. Ordine: " prefix and the customer's order
                        ' reference.
                        rsRigo.Fields("CAUSALE4").Value = Left(ControlloCaratteri("Vs. Ordine: " & rs.Fields("VSOrdine").Value, False), rsRigo.Fields("CAUSALE4").DefinedSize)
                    End If
                End If

                ' The TestoEmFTIVAXCassa text goes into CAUSALE5 without a prefix, after the same
                ' cleaning and truncation.
                If Not IsDBNull(rs.Fields("TestoEmFTIVAXCassa").Value) Then
                    If Trim(rs.Fields("TestoEmFTIVAXCassa").Value) <> "" Then
                        rsRigo.Fields("CAUSALE5").Value = Left(ControlloCaratteri(rs.Fields("TestoEmFTIVAXCassa").Value, False), rsRigo.Fields("CAUSALE5").DefinedSize)
                    End If
                End If

                'CAUSALE6 per la valuta estera
                rsRigo.Fields("CAUSALE6").Value = Left(ControlloCaratteri(vbValutaEsteraCausale, False), rsRigo.Fields("CAUSALE6").DefinedSize)

                ' CAUSALE7 is filled only when the ecobonus percentage is nonzero. Otherwise it
                ' keeps its current value.
                If IsDBNull(rs.Fields("PercScEcobonus").Value) = False Then
                    If rs.Fields("PercScEcobonus").Value <> 0 Then rsRigo.Fields("CAUSALE7").Value = Left(ControlloCaratteri(CausaleEcobonus, False), rsRigo.Fields("CAUSALE7").DefinedSize)
                End If
                ' Stamp fields are cleared first, so a re-import of a document that no longer has
                ' a stamp leaves them empty.
                rsRigo.Fields("NUMEROBOLLO").Value = ""
                rsRigo.Fields("IMPORTOBOLLO").Value = ""

                If Not IsDBNull(rs.Fields("BolloVirtuale").Value) Then
                    ' A nonzero BolloVirtuale writes the fixed NUMEROBOLLO text and copies the
                    ' amount itself into IMPORTOBOLLO.
                    If CDec(rs.Fields("BolloVirtuale").Value) <> 0 Then
                        rsRigo.Fields("NUMEROBOLLO").Value = "DM-17-GIU-2014"
                        rsRigo.Fields("IMPORTOBOLLO").Value = rs.Fields("BolloVirtuale").Value
                    End If
                End If

                ' The first withholding sits on the general data. Its type and payment reason come
                ' from the company settings or their defaults, and its amount and rate come from
                ' the document.
                If Not IsDBNull(rs.Fields("ImportoRitAcc").Value) Then
                    If CDec(rs.Fields("ImportoRitAcc").Value) <> 0 Then

                        rsRigo.Fields("TIPORITENUTA").Value = TipoRitAcc
                        rsRigo.Fields("IMPORTORITENUTA").Value = rs.Fields("ImportoRitAcc").Value
                        rsRigo.Fields("ALIQUOTARITENUTA").Value = rs.Fields("PerRitAcc").Value
                        rsRigo.Fields("CAUSALEPAGAMENTO").Value = CausalePagamentoRA

                    End If
                End If

                ' NumRigoAv numbers document-level discounts in R_SCONTI. NRigoPag numbers payment
                ' rows.
                Dim NumRigoAv As Integer
                Dim vbCausale As String
                Dim NRigoPag As Integer

                ' The second withholding goes to R_DatiRitenuta with NRIGO 1. All four of its
                ' values come from the document header.
                If Not IsDBNull(rs.Fields("ImportoRitAcc2").Value) Then
                    If CDec(rs.Fields("ImportoRitAcc2").Value) <> 0 Then
                        Dim rsDatiRitenuta As Recordset
                        rsDatiRitenuta = New Recordset
                        ' The filtered recordset is opened only to add the row, since the table
                        ' was cleared for this header just before.
                        rsDatiRitenuta.Open("SELECT * FROM R_DatiRitenuta WHERE NTESTATA=" & NewNTestata & " AND CODICEAZ='" & SqlCodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                        rsDatiRitenuta.AddNew()
                        rsDatiRitenuta.Fields("NTESTATA").Value = NewNTestata
                        rsDatiRitenuta.Fields("CODICEAZ").Value = CodAnaAzienda
                        rsDatiRitenuta.Fields("NRIGO").Value = 1
                        rsDatiRitenuta.Fields("TIPORITENUTA").Value = rs.Fields("TipoRitAcc2").Value
                        rsDatiRitenuta.Fields("IMPORTORITENUTA").Value = rs.Fields("ImportoRitAcc2").Value
                        rsDatiRitenuta.Fields("ALIQUOTARITENUTA").Value = rs.Fields("PerRitAcc2").Value
                        rsDatiRitenuta.Fields("CAUSALEPAGAMENTO").Value = rs.Fields("CausalePagamentoRitAcc2").Value
                        rsDatiRitenuta.Update()
                        rsDatiRitenuta.Close()
                        rsDatiRitenuta = Nothing
                    End If
                End If

                ' TIPOAV V matches the filter used by the lookup at the start, so a later import
                ' finds this row again.
                rsRigo.Fields("TIPOAV").Value = "V"

                ' A non-empty TipoDocFE is copied as it is. An empty or null one falls back on
                ' TIPODOC: "2" gives TD04, "3" gives TD05 and anything else TD01, so TIPODOC "3"
                ' with TipoDocFE "" gives TD05.
                If Not IsDBNull(rs.Fields("TipoDocFE").Value) Then
                    If rs.Fields("TipoDocFE").Value = "" Then
                        rsRigo.Fields("TIPODOC").Value = "TD01"
                        If rs.Fields("TIPODOC").Value = "2" Then rsRigo.Fields("TIPODOC").Value = "TD04"
                        If rs.Fields("TIPODOC").Value = "3" Then rsRigo.Fields("TIPODOC").Value = "TD05"
                    Else
                        rsRigo.Fields("TIPODOC").Value = rs.Fields("TipoDocFE").Value
                    End If
                Else
                    rsRigo.Fields("TIPODOC").Value = "TD01"
                    If rs.Fields("TIPODOC").Value = "2" Then rsRigo.Fields("TIPODOC").Value = "TD04"
                    If rs.Fields("TIPODOC").Value = "3" Then rsRigo.Fields("TIPODOC").Value = "TD05"
                End If

                ' DIVISA is the currency passed by the caller, not a value read from the source
                ' header.
                rsRigo.Fields("DIVISA").Value = CodiceValuta


                ' DATA takes the raw field and DATAREALE its CDate conversion. DATARICEZIONE
                ' copies DATAREALE.
                rsRigo.Fields("DATA").Value = rs.Fields("DATAFATTURA").Value
                rsRigo.Fields("DATAREALE").Value = CDate(rs.Fields("DATAFATTURA").Value)

                rsRigo.Fields("DATARICEZIONE").Value = rsRigo.Fields("DATAREALE").Value               '27/09/2018
                ' NUMEROFATTURA is written as it is, and the register suffix may be added just
                ' after.
                rsRigo.Fields("NUMERO").Value = rs.Fields("NUMEROFATTURA").Value

                ' A non-numeric register code is appended to the number and the result cut to the
                ' column: 125 with A gives 125A. A numeric code such as 2 is ignored.
                If Not IsDBNull(rs.Fields("SiglaRegistro").Value) Then
                    If Trim(rs.Fields("SiglaRegistro").Value) <> "" Then
                        If IsNumeric(rs.Fields("SiglaRegistro").Value) = False Then
                            rsRigo.Fields("NUMERO").Value = Mid(rsRigo.Fields("NUMERO").Value & rs.Fields("SiglaRegistro").Value, 1, rsRigo.Fields("NUMERO").DefinedSize)
                        End If
                    End If
                End If

                ' For another currency the total comes from ValTESTATEDOC.TOTALEEURO, falling back
                ' to the header total when null. When ValTESTATEDOC has no row, the total is not
                ' assigned here.
                If CodiceValuta <> "EUR" Then
                    Dim rsVT As New Recordset
                    rsVT.Open("SELECT TOTALEEURO FROM [ValTESTATEDOC] WHERE NTESTATA=" & NTestataJalvevio & " AND CODICEAZ='" & SqlCodiceAzJalvevio & "' AND ANNO='" & SqlAnnoJalvevio & "'", BaseMAG, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                    If Not rsVT.EOF Then
                        If Not IsDBNull(rsVT.Fields("TOTALEEURO").Value) Then
                            rsRigo.Fields("IMPORTOTOTALEDOCUMENTO").Value = rsVT.Fields("TOTALEEURO").Value
                        Else
                            rsRigo.Fields("IMPORTOTOTALEDOCUMENTO").Value = rs.Fields("TOTALEEURO").Value
                        End If
                    End If
                    rsVT.Close()
                    rsVT = Nothing
                Else
                    ' In EUR the header's TOTALEEURO is used directly.
                    rsRigo.Fields("IMPORTOTOTALEDOCUMENTO").Value = rs.Fields("TOTALEEURO").Value
                End If

                ' ERRORI is reset to 0 on every import.
                rsRigo.Fields("ERRORI").Value = 0

                ' These source keys are what the lookup at the start searches for, and they let a
                ' later import find and reuse this NTESTATA.
                rsRigo.Fields("NTESTATAABACO").Value = NTestataJalvevio
                rsRigo.Fields("ANNOABACO").Value = AnnoJalvevio


                ' General data is written before the discounts, so the header exists before its
                ' child rows are added.
                rsRigo.Update()
                rsRigo.Close()
                rsRigo = Nothing

                ' Document-level discounts start at 1: a closing discount and an ecobonus discount
                ' get NRIGO 1 and 2, while an ecobonus alone gets 1.
                NumRigoAv = 1

                'Sconto chiusura
                If CDec(rs.Fields("ImportoScontoChiusura").Value) <> 0 Then

                    ' Closing discount row: the percentage from ScontoChiusura1 and the amount
                    ' from ImportoScontoChiusura, with type SC.
                    rsRigo = New Recordset
                    rsRigo.Open("SELECT * FROM R_SCONTI WHERE NTESTATA=" & NewNTestata & " AND CODICEAZ='" & SqlCodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                    rsRigo.AddNew()
                    rsRigo.Fields("CODICEAZ").Value = CodAnaAzienda
                    rsRigo.Fields("NTESTATA").Value = NewNTestata
                    rsRigo.Fields("NRIGO").Value = NumRigoAv
                    rsRigo.Fields("TIPOSCONTO").Value = "SC"
                    rsRigo.Fields("PERCENTUALESCONTO").Value = rs.Fields("ScontoChiusura1").Value
                    rsRigo.Fields("IMPORTOSCONTO").Value = rs.Fields("ImportoScontoChiusura").Value
                    rsRigo.Update()
                    rsRigo.Close()
                    rsRigo = Nothing
                    NumRigoAv = NumRigoAv + 1

                End If

                ' AndAlso keeps CDec from running on a null percentage.
                If Not IsDBNull(rs.Fields("PercScEcobonus").Value) AndAlso CDec(rs.Fields("PercScEcobonus").Value) <> 0 Then

                    'scontoEcobonus
                    rsRigo = New Recordset
                    ' Ecobonus discount row, built like the closing discount from PercScEcobonus
                    ' and ImportoScEcobonus.
                    rsRigo.Open("SELECT * FROM R_SCONTI WHERE NTESTATA=" & NewNTestata & " AND CODICEAZ='" & SqlCodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                    rsRigo.AddNew()
                    rsRigo.Fields("CODICEAZ").Value = CodAnaAzienda
                    rsRigo.Fields("NTESTATA").Value = NewNTestata
                    rsRigo.Fields("NRIGO").Value = NumRigoAv
                    rsRigo.Fields("TIPOSCONTO").Value = "SC"
                    rsRigo.Fields("PERCENTUALESCONTO").Value = rs.Fields("PercScEcobonus").Value
                    rsRigo.Fields("IMPORTOSCONTO").Value = rs.Fields("ImportoScEcobonus").Value
                    rsRigo.Update()
                    rsRigo.Close()
                    rsRigo = Nothing
                    NumRigoAv = NumRigoAv + 1

                End If

                ' The header's job code becomes an R_Contratti row. It takes NRIGO from nRigoVen,
                ' which is still 0 here, RIFERIMENTONUMEROLINEA 1 and NUMEROORDINE equal to the
                ' invoice number.
                If Not IsDBNull(rs.Fields("CODICECOMMESSA").Value) Then
                    If Trim(rs.Fields("CODICECOMMESSA").Value) <> "" Then
                        rsRigo = New Recordset
                        ' R_Contratti was emptied for this header above, so the query normally
                        ' returns nothing. The row is then added and nRigoVen moves to 1.
                        rsRigo.Open("SELECT * FROM R_Contratti WHERE NTESTATA=" & NewNTestata & " AND CODICEAZ='" & SqlCodAnaAzienda & "'  AND CODICECOMMESSACONVENZIONE='" & Replace(rs.Fields("CODICECOMMESSA").Value & "", "'", "''") & "' AND NRIGO=" & nRigoVen & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                        If rsRigo.EOF Then
                            rsRigo.AddNew()
                            rsRigo.Fields("CODICEAZ").Value = CodAnaAzienda
                            rsRigo.Fields("NTESTATA").Value = NewNTestata
                            rsRigo.Fields("NRIGO").Value = nRigoVen
                            nRigoVen = nRigoVen + 1
                        End If
                        ' CUP, CIG, order date and item are blanked, and the job code is truncated
                        ' to the column width.
                        rsRigo.Fields("CODICECUP").Value = ""
                        rsRigo.Fields("CODICECIG").Value = ""
                        rsRigo.Fields("RIFERIMENTONUMEROLINEA").Value = "1"
                        rsRigo.Fields("NUMEROORDINE").Value = rs.Fields("NUMEROFATTURA").Value
                        rsRigo.Fields("DATAORDINE").Value = ""
                        rsRigo.Fields("NUMITEM").Value = ""
                        rsRigo.Fields("CODICECOMMESSACONVENZIONE").Value = Mid(rs.Fields("CODICECOMMESSA").Value, 1, rsRigo.Fields("CODICECOMMESSACONVENZIONE").DefinedSize)
                        rsRigo.Update()
                        rsRigo.Close()
                        rsRigo = Nothing
                    End If
                End If

                ' Line tables and their children are cleared before the lines are rebuilt: R_DDT,
                ' R_LINEADDT, R_DATIBENISERVIZI, article codes and other management data.
                Base.Execute(ConvSQL("DELETE * FROM R_DDT WHERE NTESTATA=" & NewNTestata & " AND CODICEAZ='" & SqlCodAnaAzienda & "'", True, False))
                Base.Execute(ConvSQL("DELETE * FROM R_LINEADDT WHERE NTESTATA=" & NewNTestata & " AND CODICEAZ='" & SqlCodAnaAzienda & "'", True, False))
                Base.Execute(ConvSQL("DELETE * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & NewNTestata & " AND CODICEAZ='" & SqlCodAnaAzienda & "'", True, False))
                ' EseguiConParametri receives ? placeholders with NTESTATA and CODICEAZ passed in
                ' that order.
                EseguiConParametri("DELETE FROM R_Articolifornitore WHERE NTESTATA=? AND CODICEAZ=?", NewNTestata, CodAnaAzienda)
                EseguiConParametri("DELETE FROM R_altriDatiGestionali WHERE NTESTATA=? AND CODICEAZ=?", NewNTestata, CodAnaAzienda)


                ' Base is closed and reopened between the delete batch and the line inserts. An
                ' ADO Connection keeps its ConnectionString, so Open reconnects with the same
                ' settings.
                Base.Close()
                Base.Open()


                ' Document type "4" takes its lines from ImportaRighiBolle. Every other type
                ' copies the RIGHIDOC rows one by one.
                If rs.Fields("tipodoc").Value <> "4" Then

                    ' Each source line, in Rigo order, gives one R_DATIBENISERVIZI row and then
                    ' its child rows, all pointing to that row's NRIGO.
                    While Not rsRigoV.EOF

                        rsRigo = New Recordset
                        ' The recordset is reopened for every line just to add one row. It is
                        ' closed after Update so rsRigo can be reused for the children.
                        rsRigo.Open("SELECT * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & NewNTestata & " AND CODICEAZ='" & SqlCodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                        rsRigo.AddNew()
                        rsRigo.Fields("NTESTATA").Value = NewNTestata
                        rsRigo.Fields("codiceaz").Value = CodAnaAzienda
                        rsRigo.Fields("TIPOCESSIONEPRESTAZIONE").Value = ""
                        rsRigo.Fields("RITENUTA").Value = ""
                        rsRigo.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = ""
                        ' NoteRigo is truncated before ControlloCaratteri and written over the
                        ' blank set just before.
                        rsRigo.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = ControlloCaratteri(Mid(rsRigoV.Fields("NoteRigo").Value, 1, rsRigo.Fields("RIFERIMENTOAMMINISTRAZIONE").DefinedSize), False)
                        rsRigo.Fields("DATAINIZIOPERIODO").Value = ""
                        rsRigo.Fields("DATAFINEPERIODO").Value = ""
                        rsRigo.Fields("TIPOCESSIONEPRESTAZIONE").Value = ""
                        ' NUMEROLINEA takes ContaRighiVen, which grows once per source line,
                        ' descriptive lines included, so lines are numbered 1, 2, 3 in source
                        ' order.
                        rsRigo.Fields("NUMEROLINEA").Value = ContaRighiVen
                        rsRigo.Fields("DESCRIZIONE").Value = ControlloCaratteri(Mid(rsRigoV.Fields("DescrizioneArt").Value, 1, rsRigo.Fields("DESCRIZIONE").DefinedSize), False)
                        ' A description that is blank after cleaning becomes "---", so no line is
                        ' written without a description.
                        If Trim(rsRigo.Fields("DESCRIZIONE").Value) = "" Then rsRigo.Fields("DESCRIZIONE").Value = "---"
                        ' TipoRigo "1" is a descriptive line: zero price, quantity and rate with
                        ' nature N2.2. It also sets AggiungiAliquota0 so the summary can receive a
                        ' zero-rate row.
                        If rsRigoV.Fields("TipoRigo").Value = "1" Then

                            rsRigo.Fields("PREZZOUNITARIO").Value = "0"
                            rsRigo.Fields("PREZZOTOTALE").Value = "0"
                            rsRigo.Fields("ALIQUOTAIVA").Value = "0"
                            AggiungiAliquota0 = True
                            rsRigo.Fields("QTA").Value = "0"
                            rsRigo.Fields("UM").Value = ""
                            rsRigo.Fields("NATURA").Value = "N2.2"
                        Else

                            ' For other line types the unit price and net amount are copied from
                            ' the source line.
                            rsRigo.Fields("PREZZOUNITARIO").Value = rsRigoV.Fields("Prezzo").Value
                            rsRigo.Fields("PREZZOTOTALE").Value = rsRigoV.Fields("ImportoNetto").Value

                            ' The rate comes from CODICIIVA. When the code is not found,
                            ' ALIQUOTAIVA is not assigned here.
                            rsIva = New Recordset
                            'DISCRIMINA IVA
                            rsIva.Open("SELECT * FROM CODICIIVA WHERE CodiceIVA='" & Replace(rsRigoV.Fields("CODICEIVA").Value & "", "'", "''") & "'", BaseMAG, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                            If Not rsIva.EOF Then
                                rsRigo.Fields("ALIQUOTAIVA").Value = rsIva.Fields("Aliquota").Value
                            End If
                            rsIva.Close()
                            rsIva = Nothing
                            ' A line with no VAT code and a zero price also asks for the zero-rate
                            ' summary row.
                            If Trim(rsRigoV.Fields("CodiceIVA").Value & "") = "" And rsRigoV.Fields("Prezzo").Value = 0 Then AggiungiAliquota0 = True

                            ' NATURA comes from TrovaNatura on the line's VAT code. A null code is
                            ' turned into an empty string first.
                            rsRigo.Fields("NATURA").Value = TrovaNatura(rsRigoV.Fields("CodiceIVA").Value & "")

                            rsRigo.Fields("QTA").Value = rsRigoV.Fields("qta").Value
                            rsRigo.Fields("UM").Value = rsRigoV.Fields("um").Value

                            ' A zero rate with no nature from TrovaNatura falls back to N2.2.
                            If CDec(rsRigo.Fields("ALIQUOTAIVA").Value) = 0 Then
                                If Len(rsRigo.Fields("NATURA").Value) = 0 Then rsRigo.Fields("NATURA").Value = "N2.2"
                            End If

                            ' RITENUTA becomes SI only when the line has a nonzero
                            ' ImponibileRitenuta. Otherwise it stays blank.
                            If Not IsDBNull(rsRigoV.Fields("ImponibileRitenuta").Value) Then
                                If rsRigoV.Fields("ImponibileRitenuta").Value <> 0 Then
                                    rsRigo.Fields("RITENUTA").Value = "SI"
                                End If
                            End If
                        End If

                        ' NRIGO is never assigned on this table, so it is read back after Update
                        ' to get the value the table gave the row.
                        rsRigo.Update()
                        NRigoCostr = rsRigo.Fields("NRIGO").Value
                        rsRigo.Close()
                        rsRigo = Nothing


                        ' Article codes are written only for TipoRigo "0".
                        If rsRigoV.Fields("TipoRigo").Value = "0" Then

                            If Not IsDBNull(rsRigoV.Fields("CODICEART").Value) Then
                                If Trim(rsRigoV.Fields("CODICEART").Value) <> "" Then
                                    rsRigo = New Recordset
                                    ' The main article code goes to R_Articolifornitore with
                                    ' CODICETIPO CODICE, linked to the line through
                                    ' NRIGOPRINCIPALE.
                                    rsRigo.Open("SELECT * FROM R_Articolifornitore WHERE NTESTATA=" & NewNTestata & " AND CODICEAZ='" & SqlCodAnaAzienda & "'  AND NRIGOPRINCIPALE=" & NRigoCostr & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

                                    rsRigo.AddNew()

                                    rsRigo.Fields("CODICEAZ").Value = CodAnaAzienda
                                    rsRigo.Fields("NTESTATA").Value = NewNTestata
                                    rsRigo.Fields("NRIGOPRINCIPALE").Value = NRigoCostr
                                    rsRigo.Fields("NRIGO").Value = nRigoVen
                                    rsRigo.Fields("CODICETIPO").Value = "CODICE"
                                    rsRigo.Fields("CODICEVALORE").Value = rsRigoV.Fields("CODICEART").Value

                                    rsRigo.Update()
                                    rsRigo.Close()
                                    rsRigo = Nothing
                                    nRigoVen = nRigoVen + 1
                                End If
                            End If

                            ' The alternative code uses CodiceTipoArtAlt as CODICETIPO when
                            ' present, otherwise CODCLI, and is truncated to the column width.
                            If Not IsDBNull(rsRigoV.Fields("CodiceArtAlternativo").Value) Then
                                If Trim(rsRigoV.Fields("CodiceArtAlternativo").Value) <> "" Then
                                    Dim vbCodTipo As String = "CODCLI"
                                    If Not IsDBNull(rsRigoV.Fields("CodiceTipoArtAlt").Value) Then
                                        If Trim(rsRigoV.Fields("CodiceTipoArtAlt").Value) <> "" Then
                                            vbCodTipo = rsRigoV.Fields("CodiceTipoArtAlt").Value
                                        End If
                                    End If

                                    rsRigo = New Recordset
                                    rsRigo.Open("SELECT * FROM R_Articolifornitore WHERE NTESTATA=" & NewNTestata & " AND CODICEAZ='" & SqlCodAnaAzienda & "'  AND NRIGOPRINCIPALE=" & NRigoCostr & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

                                    rsRigo.AddNew()

                                    rsRigo.Fields("CODICEAZ").Value = CodAnaAzienda
                                    rsRigo.Fields("NTESTATA").Value = NewNTestata
                                    rsRigo.Fields("NRIGOPRINCIPALE").Value = NRigoCostr
                                    rsRigo.Fields("NRIGO").Value = nRigoVen
                                    rsRigo.Fields("CODICETIPO").Value = vbCodTipo
                                    rsRigo.Fields("CODICEVALORE").Value = Mid(rsRigoV.Fields("CodiceArtAlternativo").Value, 1, rsRigo.Fields("CODICEVALORE").DefinedSize)

                                    rsRigo.Update()
                                    rsRigo.Close()
                                    rsRigo = Nothing
                                    nRigoVen = nRigoVen + 1
                                End If
                            End If
                        End If


                        'SCONTI PER OGNI RIGO
                        'Non deve essere sul Rigo Descrittivo ma su Articolo e Pedaggio

                        If rsRigoV.Fields("TipoRigo").Value <> "1" Then
                            ' ScontoIp is reset for every line, so discounts never carry over from
                            ' one line to the next.
                            ScontoIp = 0
                            ' The first percentage is converted by ConvertiScontoAPrezzoUnitario
                            ' on the full unit price, and the resulting amount is kept in
                            ' ScontoIp.
                            If CDec(rsRigoV.Fields("Sconto1").Value) <> 0 Then

                                rsRigo = New Recordset
                                rsRigo.Open("SELECT * FROM R_ScontiMaggiorazione WHERE NTESTATA=" & NewNTestata & " AND CODICEAZ='" & SqlCodAnaAzienda & "'  AND NRIGOPRINCIPALE=" & NRigoCostr & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                                rsRigo.AddNew()
                                rsRigo.Fields("CODICEAZ").Value = CodAnaAzienda
                                rsRigo.Fields("NTESTATA").Value = NewNTestata
                                rsRigo.Fields("NRIGOPRINCIPALE").Value = NRigoCostr
                                rsRigo.Fields("NRIGO").Value = nRigoVen
                                rsRigo.Fields("TIPOSCONTO").Value = "SC"
                                rsRigo.Fields("PERCENTUALESCONTO").Value = rsRigoV.Fields("Sconto1").Value
                                rsRigo.Fields("IMPORTOSCONTO").Value = ConvertiScontoAPrezzoUnitario(CDec(rsRigoV.Fields("Prezzo").Value), CDec(rsRigoV.Fields("Sconto1").Value))
                                ScontoIp = rsRigo.Fields("IMPORTOSCONTO").Value

                                rsRigo.Update()
                                rsRigo.Close()
                                rsRigo = Nothing

                                nRigoVen = nRigoVen + 1

                            End If

                            ' The second percentage is applied to the price minus the first
                            ' discount: if the first returned 10 on a price of 100, the second is
                            ' computed on 90, and its amount is added to ScontoIp.
                            If CDec(rsRigoV.Fields("Sconto2").Value) <> 0 Then

                                rsRigo = New Recordset
                                rsRigo.Open("SELECT * FROM R_ScontiMaggiorazione WHERE NTESTATA=" & NewNTestata & " AND CODICEAZ='" & SqlCodAnaAzienda & "'  AND NRIGOPRINCIPALE=" & NRigoCostr & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                                rsRigo.AddNew()
                                rsRigo.Fields("CODICEAZ").Value = CodAnaAzienda
                                rsRigo.Fields("NTESTATA").Value = NewNTestata
                                rsRigo.Fields("NRIGOPRINCIPALE").Value = NRigoCostr
                                rsRigo.Fields("NRIGO").Value = nRigoVen
                                rsRigo.Fields("TIPOSCONTO").Value = "SC"
                                rsRigo.Fields("PERCENTUALESCONTO").Value = rsRigoV.Fields("Sconto2").Value
                                rsRigo.Fields("IMPORTOSCONTO").Value = ConvertiScontoAPrezzoUnitario(rsRigoV.Fields("Prezzo").Value - ScontoIp, CDec(rsRigoV.Fields("Sconto2").Value))
                                ScontoIp = ScontoIp + CDec(rsRigo.Fields("IMPORTOSCONTO").Value)
                                rsRigo.Update()
                                rsRigo.Close()
                                rsRigo = Nothing

                                nRigoVen = nRigoVen + 1

                            End If

                            ' The third percentage is likewise computed on the price minus
                            ' ScontoIp.
                            If CDec(rsRigoV.Fields("Sconto3").Value) <> 0 Then

                                rsRigo = New Recordset
                                rsRigo.Open("SELECT * FROM R_ScontiMaggiorazione WHERE NTESTATA=" & NewNTestata & " AND CODICEAZ='" & SqlCodAnaAzienda & "'  AND NRIGOPRINCIPALE=" & NRigoCostr & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                                rsRigo.AddNew()
                                rsRigo.Fields("CODICEAZ").Value = CodAnaAzienda
                                rsRigo.Fields("NTESTATA").Value = NewNTestata
                                rsRigo.Fields("NRIGOPRINCIPALE").Value = NRigoCostr
                                rsRigo.Fields("NRIGO").Value = nRigoVen
                                rsRigo.Fields("TIPOSCONTO").Value = "SC"
                                rsRigo.Fields("PERCENTUALESCONTO").Value = rsRigoV.Fields("Sconto3").Value
                                rsRigo.Fields("IMPORTOSCONTO").Value = ConvertiScontoAPrezzoUnitario(rsRigoV.Fields("Prezzo").Value - ScontoIp, CDec(rsRigoV.Fields("Sconto3").Value))
                                ScontoIp = rsRigo.Fields("IMPORTOSCONTO").Value

                                rsRigo.Update()
                                rsRigo.Close()
                                rsRigo = Nothing
                            End If
                        End If
                        ' nRigoVen advances once per source line on top of each child row. Child
                        ' NRIGO values are unique within the document but not contiguous.
                        nRigoVen = nRigoVen + 1

                        ' Lot, job and fixed-discount rows are written only for lines that are not
                        ' descriptive.
                        If rsRigoV.Fields("TipoRigo").Value <> "1" Then
                            ' A non-blank DescrizioneLotto becomes an R_altriDatiGestionali row of
                            ' type Lotto, with empty number and date references.
                            If Not IsDBNull(rsRigoV.Fields("DescrizioneLotto").Value) Then
                                If Trim(rsRigoV.Fields("DescrizioneLotto").Value) <> "" Then
                                    rsRigo = New Recordset
                                    rsRigo.Open("SELECT * FROM R_altriDatiGestionali WHERE NTESTATA=" & NewNTestata & " AND CODICEAZ='" & SqlCodAnaAzienda & "'  AND NRIGOPRINCIPALE=" & NRigoCostr & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                                    rsRigo.AddNew()
                                    rsRigo.Fields("CODICEAZ").Value = CodAnaAzienda
                                    rsRigo.Fields("NTESTATA").Value = NewNTestata
                                    rsRigo.Fields("NRIGOPRINCIPALE").Value = NRigoCostr
                                    rsRigo.Fields("NRIGO").Value = nRigoVen
                                    rsRigo.Fields("TIPODATO").Value = "Lotto"
                                    rsRigo.Fields("RIFERIMENTOTESTO").Value = rsRigoV.Fields("DescrizioneLotto").Value
                                    rsRigo.Fields("RIFERIMENTONUMERO").Value = ""
                                    rsRigo.Fields("RIFERIMENTODATA").Value = ""
                                    rsRigo.Update()
                                    rsRigo.Close()
                                    rsRigo = Nothing
                                    nRigoVen = nRigoVen + 1
                                End If
                            End If
                            ' A non-blank line job code becomes a row of type Commessa in the same
                            ' table.
                            If Not IsDBNull(rsRigoV.Fields("CODICECOMMESSA").Value) Then
                                If Trim(rsRigoV.Fields("CODICECOMMESSA").Value) <> "" Then
                                    rsRigo = New Recordset
                                    rsRigo.Open("SELECT * FROM R_altriDatiGestionali WHERE NTESTATA=" & NewNTestata & " AND CODICEAZ='" & SqlCodAnaAzienda & "'  AND NRIGOPRINCIPALE=" & NRigoCostr & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                                    rsRigo.AddNew()
                                    rsRigo.Fields("CODICEAZ").Value = CodAnaAzienda
                                    rsRigo.Fields("NTESTATA").Value = NewNTestata
                                    rsRigo.Fields("NRIGOPRINCIPALE").Value = NRigoCostr
                                    rsRigo.Fields("NRIGO").Value = nRigoVen
                                    rsRigo.Fields("TIPODATO").Value = "Commessa"
                                    rsRigo.Fields("RIFERIMENTOTESTO").Value = rsRigoV.Fields("CODICECOMMESSA").Value
                                    rsRigo.Fields("RIFERIMENTONUMERO").Value = ""
                                    rsRigo.Fields("RIFERIMENTODATA").Value = ""
                                    rsRigo.Update()
                                    rsRigo.Close()
                                    rsRigo = Nothing
                                    nRigoVen = nRigoVen + 1
                                End If
                            End If
                            ' A fixed discount is spread over the quantity: SCONTOFISSO 10 with
                            ' qta 4 gives 2.50 after FormatNumber to two decimals. With qta 0 or
                            ' negative the whole amount is kept, and the percentage is the text
                            ' "0,00".
                            If CDec(rsRigoV.Fields("SCONTOFISSO").Value) <> 0 Then
                                rsRigo = New Recordset
                                rsRigo.Open("SELECT * FROM R_ScontiMaggiorazione WHERE NTESTATA=" & NewNTestata & " AND CODICEAZ='" & SqlCodAnaAzienda & "' AND NRIGOPRINCIPALE=" & NRigoCostr & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                                rsRigo.AddNew()
                                rsRigo.Fields("CODICEAZ").Value = CodAnaAzienda
                                rsRigo.Fields("NTESTATA").Value = NewNTestata
                                rsRigo.Fields("NRIGOPRINCIPALE").Value = NRigoCostr
                                rsRigo.Fields("NRIGO").Value = nRigoVen
                                rsRigo.Fields("TIPOSCONTO").Value = "SC"
                                rsRigo.Fields("PERCENTUALESCONTO").Value = "0,00"
                                rsRigo.Fields("IMPORTOSCONTO").Value = rsRigoV.Fields("SCONTOFISSO").Value

                                If CDec(rsRigoV.Fields("qta").Value) > 0 Then
                                    rsRigo.Fields("IMPORTOSCONTO").Value = FormatNumber(CDec(rsRigoV.Fields("SCONTOFISSO").Value) / CDec(rsRigoV.Fields("qta").Value), 2)
                                End If

                                ' ScontoIp takes the per-unit fixed discount.
                                ScontoIp = rsRigo.Fields("IMPORTOSCONTO").Value

                                rsRigo.Update()
                                rsRigo.Close()
                                rsRigo = Nothing

                                nRigoVen = nRigoVen + 1

                            End If
                        End If

                        Dim rsAltriDati As Recordset
                        Dim rsDocCorrelati As Recordset

                        ' Extra management data stored for this source line (RigoDoc equal to
                        ' Rigo) is copied field by field for every line type. Each row takes the
                        ' next nRigoVen and points to NRigoCostr.
                        rsAltriDati = New Recordset
                        rsAltriDati.Open("SELECT * FROM [RighiDocAltriDatiGestionali] WHERE NTESTATA=" & NTestataJalvevio & " AND CODICEAZ='" & SqlCodiceAzJalvevio & "' AND ANNO='" & SqlAnnoJalvevio & "' AND RigoDoc=" & rsRigoV.Fields("Rigo").Value & "", BaseMAG, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                        While Not rsAltriDati.EOF
                            rsRigo = New Recordset
                            rsRigo.Open("SELECT * FROM R_altriDatiGestionali WHERE NTESTATA=" & NewNTestata & " AND CODICEAZ='" & SqlCodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                            rsRigo.AddNew()
                            rsRigo.Fields("CODICEAZ").Value = CodAnaAzienda
                            rsRigo.Fields("NTESTATA").Value = NewNTestata
                            rsRigo.Fields("NRIGOPRINCIPALE").Value = NRigoCostr
                            rsRigo.Fields("NRIGO").Value = nRigoVen
                            rsRigo.Fields("TIPODATO").Value = rsAltriDati.Fields("TIPODATO").Value
                            rsRigo.Fields("RIFERIMENTOTESTO").Value = rsAltriDati.Fields("RIFERIMENTOTESTO").Value
                            rsRigo.Fields("RIFERIMENTONUMERO").Value = rsAltriDati.Fields("RIFERIMENTONUMERO").Value
                            rsRigo.Fields("RIFERIMENTODATA").Value = rsAltriDati.Fields("RIFERIMENTODATA").Value
                            rsRigo.Update()
                            rsRigo.Close()
                            rsRigo = Nothing
                            nRigoVen = nRigoVen + 1
                            rsAltriDati.MoveNext()
                        End While
                        rsAltriDati.Close()
                        rsAltriDati = Nothing

                        rsDocCorrelati = New Recordset
                        ' Related documents of this line are split by TIPOTABELLA into the R_
                        ' tables. A null or unrecognised value goes to R_Ordini.
                        rsDocCorrelati.Open("SELECT * FROM [RighiDocDatiDocumentiCorrelati] WHERE NTESTATA=" & NTestataJalvevio & " AND CODICEAZ='" & SqlCodiceAzJalvevio & "' AND ANNO='" & SqlAnnoJalvevio & "' AND RigoDoc=" & rsRigoV.Fields("Rigo").Value & "", BaseMAG, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                        While Not rsDocCorrelati.EOF
                            Dim Tabella As String = "R_Ordini"
                            If Not IsDBNull(rsDocCorrelati.Fields("TIPOTABELLA").Value) Then
                                Select Case rsDocCorrelati.Fields("TIPOTABELLA").Value
                                    Case "Ordini" : Tabella = "R_Ordini"
                                    Case "Contratti" : Tabella = "R_Contratti"
                                    Case "Convenzioni" : Tabella = "R_Convenzioni"
                                    Case "Ricezioni" : Tabella = "R_Ricezioni"
                                    Case "Fatturecollegate" : Tabella = "R_Fatturecollegate"
                                End Select
                            End If
                            rsRigo = New Recordset
                            rsRigo.Open("SELECT * FROM [" & Tabella & "] WHERE NTESTATA=" & NewNTestata & " AND CODICEAZ='" & SqlCodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                            rsRigo.AddNew()
                            rsRigo.Fields("CODICEAZ").Value = CodAnaAzienda
                            rsRigo.Fields("NTESTATA").Value = NewNTestata

                            ' RIFERIMENTONUMEROLINEA takes ContaRighiVen, which still equals this
                            ' line's NUMEROLINEA because the counter advances only after the
                            ' related documents.
                            rsRigo.Fields("RIFERIMENTONUMEROLINEA").Value = ContaRighiVen
                            rsRigo.Fields("NRIGO").Value = nRigoVen
                            rsRigo.Fields("NUMEROORDINE").Value = rsDocCorrelati.Fields("NUMEROORDINE").Value
                            rsRigo.Fields("DATAORDINE").Value = rsDocCorrelati.Fields("DATAORDINE").Value
                            rsRigo.Fields("NUMITEM").Value = rsDocCorrelati.Fields("NUMITEM").Value
                            rsRigo.Fields("CODICECOMMESSACONVENZIONE").Value = rsDocCorrelati.Fields("CODICECOMMESSACONVENZIONE").Value
                            rsRigo.Fields("CODICECUP").Value = rsDocCorrelati.Fields("CODICECUP").Value
                            rsRigo.Fields("CODICECIG").Value = rsDocCorrelati.Fields("CODICECIG").Value
                            rsRigo.Update()
                            rsRigo.Close()
                            rsRigo = Nothing
                            nRigoVen = nRigoVen + 1
                            rsDocCorrelati.MoveNext()

                        End While
                        rsDocCorrelati.Close()


                        ' The line counter advances only here, after every row that refers to the
                        ' current line number has been written.
                        ContaRighiVen = ContaRighiVen + 1

                        rsRigoV.MoveNext()
                    End While

                Else
                    ' The bolle path receives nindicebolle and AnnoNIndiceBolle from the source
                    ' header, not the nIndiceBolle and AnnoNIndiceBolle parameters.
                    ImportaRighiBolle(rs.Fields("nindicebolle").Value, AnnoJalvevio, NewNTestata, CodiceValuta, rs.Fields("AnnoNIndiceBolle").Value)
                End If

                ' Defaults for the expense line: rate 0 and nature N2.2. They are kept when no
                ' written line gives anything better.
                IncPerc = 0
                Natura = "N2.2"
                ' An additional-expenses line is written only when TotaleSpese is nonzero.
                If CDec(rs.Fields("TotaleSpese").Value) <> 0 Then

                    'RICERCO L'ALIQUOTA PREDOMINANTE DELLA FATTURA
                    '****************************************************
                    rsRigo = New Recordset
                    ' Natura starts from the first written line's nature, and the loop may then
                    ' replace it.
                    rsRigo.Open("SELECT ALIQUOTAIVA, NATURA FROM R_DATIBENISERVIZI WHERE NTESTATA=" & NewNTestata & " AND CODICEAZ='" & SqlCodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                    If Not rsRigo.EOF Then Natura = rsRigo.Fields("NATURA").Value
                    While Not rsRigo.EOF
                        'SE NON CI SONO NOTE IVA SI CONTROLLA 0 PER 0
                        If Trim(rsRigo.Fields("ALIQUOTAIVA").Value) <> "" Then
                            If IsNumeric(rsRigo.Fields("ALIQUOTAIVA").Value) Then
                                'ECOBONUS !!!
                                If Not (CDec(rsRigo.Fields("ALIQUOTAIVA").Value) < IncPerc) Then

                                    IncPerc = rsRigo.Fields("ALIQUOTAIVA").Value
                                    Natura = rsRigo.Fields("NATURA").Value
                                End If
                            End If
                        End If
                        rsRigo.MoveNext()

                    End While

                    rsRigo.Close()
                    rsRigo = Nothing


                    ' A second pass runs only when no line raised IncPerc above 0.
                    If IncPerc = 0 Then
                        'SE ANCORA UNA VOLTA LA PERC SPESE E' 0, PROVO A CERCARE LA NATURA INDEPENDENTEMENTE DALLA PERC SPESE
                        ' si vede che il documento da fare solo per il cliente ha la Natura gestita ma non l'aliquota
                        'vado a prendere comunque l'ultima natura che trovo tranne N2.2

                        rsRigo = New Recordset
                        rsRigo.Open("SELECT ALIQUOTAIVA, NATURA FROM R_DATIBENISERVIZI WHERE NTESTATA=" & NewNTestata & " AND CODICEAZ='" & SqlCodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                        While Not rsRigo.EOF
                            'SE NON CI SONO NOTE IVA SI CONTROLLA 0 PER 0
                            If Len(rsRigo.Fields("ALIQUOTAIVA").Value) > 0 Then
                                If IsNumeric(rsRigo.Fields("ALIQUOTAIVA").Value) Then
                                    If CDec(rsRigo.Fields("ALIQUOTAIVA").Value) > 0 Then
                                        IncPerc = rsRigo.Fields("ALIQUOTAIVA").Value
                                        Natura = rsRigo.Fields("NATURA").Value
                                        ' MoveLast followed by MoveNext ends the loop at the first
                                        ' line with a positive rate.
                                        rsRigo.MoveLast()
                                    End If
                                End If

                            End If
                            rsRigo.MoveNext()
                        End While

                        rsRigo.Close()
                        rsRigo = Nothing
                    End If

                    ' The expense line is appended after all item lines, with the chosen rate and
                    ' nature.
                    rsRigo = New Recordset
                    rsRigo.Open("SELECT * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & NewNTestata & " AND CODICEAZ='" & SqlCodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                    rsRigo.AddNew()
                    rsRigo.Fields("TIPOCESSIONEPRESTAZIONE").Value = "AC"
                    'RITENUTE ALL'ACCONTO NO SUL RIGO DI SPESE ACCESSORIE
                    rsRigo.Fields("RITENUTA").Value = ""
                    rsRigo.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = ""
                    rsRigo.Fields("DATAINIZIOPERIODO").Value = ""
                    rsRigo.Fields("DATAFINEPERIODO").Value = ""
                    rsRigo.Fields("TIPOCESSIONEPRESTAZIONE").Value = ""
                    rsRigo.Fields("NTESTATA").Value = NewNTestata
                    rsRigo.Fields("codiceaz").Value = CodAnaAzienda
                    ' The expense line takes the number after the last item line.
                    ' ContaRighiVen is then advanced past it.
                    rsRigo.Fields("NUMEROLINEA").Value = ContaRighiVen
                    ContaRighiVen = ContaRighiVen + 1
                    ' Unit price and total both equal TotaleSpese. QTA and UM are blank, so the
                    ' line counts as a single flat amount.
                    rsRigo.Fields("DESCRIZIONE").Value = "Spese Aggiuntive"
                    rsRigo.Fields("PREZZOUNITARIO").Value = rs.Fields("TotaleSpese").Value
                    rsRigo.Fields("PREZZOTOTALE").Value = rs.Fields("TotaleSpese").Value
                    rsRigo.Fields("ALIQUOTAIVA").Value = IncPerc
                    rsRigo.Fields("NATURA").Value = Natura
                    rsRigo.Fields("QTA").Value = ""
                    rsRigo.Fields("UM").Value = ""

                    rsRigo.Update()
                    ' NRigoCostr and nRigoVen advance as for an item line, although no child rows
                    ' follow.
                    NRigoCostr = rsRigo.Fields("NRIGO").Value
                    rsRigo.Close()
                    nRigoVen = nRigoVen + 1

                    rsRigo = Nothing
                End If

                rsRigo = New Recordset
                ' The recordset is opened even when no text line is added, and closed right after.
                rsRigo.Open("SELECT * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & NewNTestata & " AND CODICEAZ='" & SqlCodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

                ' The communication text becomes a zero-value line only when it is non-blank after
                ' ControlloCaratteri. It takes nature N2.2 and sets AggiungiAliquota0.
                If Not IsDBNull(rs.Fields("TESTOCOMUNICAZIONE").Value) Then
                    If Trim(ControlloCaratteri(rs.Fields("TESTOCOMUNICAZIONE").Value, False)) <> "" Then
                        rsRigo.AddNew()
                        rsRigo.Fields("TIPOCESSIONEPRESTAZIONE").Value = ""
                        rsRigo.Fields("RITENUTA").Value = ""
                        rsRigo.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = ""
                        rsRigo.Fields("DATAINIZIOPERIODO").Value = ""
                        rsRigo.Fields("DATAFINEPERIODO").Value = ""
                        rsRigo.Fields("TIPOCESSIONEPRESTAZIONE").Value = ""
                        rsRigo.Fields("NTESTATA").Value = NewNTestata
                        rsRigo.Fields("codiceaz").Value = CodAnaAzienda
                        ' It takes the current ContaRighiVen, which already counts any expense
                        ' line, so it follows all earlier lines.
                        rsRigo.Fields("NUMEROLINEA").Value = ContaRighiVen
                        ' The cleaned text is truncated to the description column, and "---"
                        ' replaces a result that is blank.
                        rsRigo.Fields("DESCRIZIONE").Value = Mid(ControlloCaratteri(rs.Fields("TESTOCOMUNICAZIONE").Value, False), 1, rsRigo.Fields("DESCRIZIONE").DefinedSize)
                        If Trim(rsRigo.Fields("DESCRIZIONE").Value) = "" Then rsRigo.Fields("DESCRIZIONE").Value = "---"
                        AggiungiAliquota0 = True
                        rsRigo.Fields("NATURA").Value = "N2.2"
                        rsRigo.Fields("QTA").Value = ""
                        rsRigo.Fields("UM").Value = ""
                        rsRigo.Fields("PREZZOUNITARIO").Value = "0"
                        rsRigo.Fields("PREZZOTOTALE").Value = "0"
                        rsRigo.Fields("ALIQUOTAIVA").Value = "0"

                        rsRigo.Update()

                        nRigoVen = nRigoVen + 1
                    End If
                End If
                rsRigo.Close()
                rsRigo = Nothing

                ' Runs after every line row has been written and before the VAT summary is
                ' rebuilt.
                Call SistemaDecimaliRigheImportate(NewNTestata)

                ' The VAT summary is cleared and rebuilt from the five rate slots on the source
                ' header.
                Base.Execute(ConvSQL("DELETE * FROM R_DATIRIEPILOGO WHERE NTESTATA=" & NewNTestata & " AND CODICEAZ='" & SqlCodAnaAzienda & "'", True, False))

                '****************************************************
                Base.Close()
                ' Base is reopened again before the summary rows are written.
                Base.Open()

                ' nRigoVen is reused from 1 for summary rows. Null or blank codes are skipped, so
                ' the rows numbered are contiguous.
                nRigoVen = 1

                rsRigo = New Recordset
                vbCausale = ""
                rsRigo.Open("SELECT * FROM R_DATIRIEPILOGO WHERE NTESTATA=" & NewNTestata & " AND CODICEAZ='" & SqlCodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

                ' First of five slots, each made of CodIVAn, IMPONIBILEn and IMPOSTAn from the
                ' header.
                If Not IsDBNull(rs.Fields("CodIVA1").Value) Then

                    If Trim(rs.Fields("CodIVA1").Value) <> "" Then
                        rsRigo.AddNew()
                        rsRigo.Fields("NTESTATA").Value = NewNTestata
                        rsRigo.Fields("CODICEAZ").Value = CodAnaAzienda
                        rsRigo.Fields("NRIGO").Value = nRigoVen

                        ' ALIQUOTAIVA stays "0" when the code is missing from CODICIIVA. Its
                        ' Descrizione, when present, becomes the normative reference.
                        rsRigo.Fields("ALIQUOTAIVA").Value = "0"

                        rsIva = New Recordset
                        vbCausale = ""
                        'DISCRIMINA IVA
                        rsIva.Open("SELECT * FROM CODICIIVA WHERE CodiceIVA='" & Replace(rs.Fields("CodIVA1").Value & "", "'", "''") & "'", BaseMAG, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                        If Not rsIva.EOF Then
                            rsRigo.Fields("ALIQUOTAIVA").Value = rsIva.Fields("Aliquota").Value
                            If Not IsDBNull(rsIva.Fields("Descrizione").Value) Then vbCausale = rsIva.Fields("Descrizione").Value
                        End If
                        rsIva.Close()
                        rsIva = Nothing

                        ' The nature comes from TrovaNatura on the slot's code.
                        rsRigo.Fields("NATURA").Value = TrovaNatura(rs.Fields("CodIVA1").Value)

                        rsRigo.Fields("SPESEACCESSORIE").Value = "0"
                        ' ARROTONDAMENTO is computed by CalcolaArrotondamentoPerGestionali from
                        ' the header, taxable amount, rate and nature of this slot.
                        rsRigo.Fields("ARROTONDAMENTO").Value = CalcolaArrotondamentoPerGestionali(NewNTestata, rs.Fields("IMPONIBILE1").Value, rsRigo.Fields("ALIQUOTAIVA").Value, rsRigo.Fields("NATURA").Value, False)

                        ' The taxable amount is stored as at most the first 15 characters of its
                        ' string form.
                        rsRigo.Fields("IMPONIBILEIMPORTO").Value = Mid(rs.Fields("IMPONIBILE1").Value, 1, 15)
                        rsRigo.Fields("IMPOSTA").Value = rs.Fields("IMPOSTA1").Value

                        ' Exigibility is blank by default, D when SOS is set and the rate is
                        ' nonzero, and S when SPLITP is set and the rate is nonzero. SPLITP is
                        ' tested last, so S wins when both flags are set.
                        rsRigo.Fields("ESIGIBILITAIVA").Value = ""
                        If Not IsDBNull(rs.Fields("SOS").Value) Then
                            If rs.Fields("SOS").Value = True Then
                                If CDec(rsRigo.Fields("ALIQUOTAIVA").Value) <> 0 Then
                                    rsRigo.Fields("ESIGIBILITAIVA").Value = "D"
                                End If
                            End If
                        End If

                        If Not IsDBNull(rs.Fields("SPLITP").Value) Then
                            If rs.Fields("SPLITP").Value = True Then
                                If CDec(rsRigo.Fields("ALIQUOTAIVA").Value) <> 0 Then
                                    rsRigo.Fields("ESIGIBILITAIVA").Value = "S"
                                End If
                            End If
                        End If

                        rsRigo.Fields("FORZATURA").Value = False

                        'riferimentonormativo 1
                        rsRigo.Fields("RIFERIMENTONORMATIVO").Value = ""
                        ' The IVA description is stored as the normative reference only when the
                        ' slot has a nature.
                        If rsRigo.Fields("NATURA").Value <> "" Then rsRigo.Fields("RIFERIMENTONORMATIVO").Value = vbCausale

                        rsRigo.Update()

                        ' A zero-rate N2.2 slot already covers what the extra zero row would add,
                        ' so that row is no longer requested.
                        If CDec(rsRigo.Fields("ALIQUOTAIVA").Value) = 0 Then
                            If rsRigo.Fields("NATURA").Value = "N2.2" Then
                                AggiungiAliquota0 = False
                            End If
                        End If

                        nRigoVen = nRigoVen + 1
                    End If
                End If

                'SECONDA ALIQUOTA
                '*****************************************
                If Not IsDBNull(rs.Fields("CodIVA2").Value) Then

                    ' Second slot, built exactly like the first from CodIVA2, IMPONIBILE2 and
                    ' IMPOSTA2.
                    If Trim(rs.Fields("CodIVA2").Value) <> "" Then
                        rsRigo.AddNew()
                        rsRigo.Fields("NTESTATA").Value = NewNTestata
                        rsRigo.Fields("CODICEAZ").Value = CodAnaAzienda
                        rsRigo.Fields("NRIGO").Value = nRigoVen
                        rsRigo.Fields("ALIQUOTAIVA").Value = "0"
                        rsIva = New Recordset
                        vbCausale = ""
                        'DISCRIMINA IVA
                        rsIva.Open("SELECT * FROM CODICIIVA WHERE CodiceIVA='" & Replace(rs.Fields("CodIVA2").Value & "", "'", "''") & "'", BaseMAG, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                        If Not rsIva.EOF Then
                            rsRigo.Fields("ALIQUOTAIVA").Value = rsIva.Fields("Aliquota").Value
                            If Not IsDBNull(rsIva.Fields("Descrizione").Value) Then vbCausale = rsIva.Fields("Descrizione").Value
                        End If
                        rsIva.Close()
                        rsIva = Nothing
                        rsRigo.Fields("NATURA").Value = TrovaNatura(rs.Fields("CodIVA2").Value)

                        rsRigo.Fields("SPESEACCESSORIE").Value = "0"
                        rsRigo.Fields("ARROTONDAMENTO").Value = CalcolaArrotondamentoPerGestionali(NewNTestata, rs.Fields("IMPONIBILE2").Value, rsRigo.Fields("ALIQUOTAIVA").Value, rsRigo.Fields("NATURA").Value, False)
                        rsRigo.Fields("IMPONIBILEIMPORTO").Value = Mid(rs.Fields("IMPONIBILE2").Value, 1, 15)

                        rsRigo.Fields("IMPOSTA").Value = rs.Fields("IMPOSTA2").Value

                        rsRigo.Fields("ESIGIBILITAIVA").Value = ""
                        If Not IsDBNull(rs.Fields("SOS").Value) Then
                            If rs.Fields("SOS").Value = True Then
                                If CDec(rsRigo.Fields("ALIQUOTAIVA").Value) <> 0 Then
                                    rsRigo.Fields("ESIGIBILITAIVA").Value = "D"
                                End If
                            End If
                        End If

                        If Not IsDBNull(rs.Fields("SPLITP").Value) Then
                            If rs.Fields("SPLITP").Value = True Then
                                If CDec(rsRigo.Fields("ALIQUOTAIVA").Value) <> 0 Then
                                    rsRigo.Fields("ESIGIBILITAIVA").Value = "S"
                                End If
                            End If
                        End If

                        rsRigo.Fields("RIFERIMENTONORMATIVO").Value = ""
                        If rsRigo.Fields("NATURA").Value <> "" Then rsRigo.Fields("RIFERIMENTONORMATIVO").Value = vbCausale

                        rsRigo.Fields("FORZATURA").Value = False
                        rsRigo.Update()
                        If CDec(rsRigo.Fields("ALIQUOTAIVA").Value) = 0 Then
                            If rsRigo.Fields("NATURA").Value = "N2.2" Then
                                AggiungiAliquota0 = False
                            End If
                        End If
                        nRigoVen = nRigoVen + 1
                    End If
                End If

                'TERZA ALIQUOTA
                '*****************************************
                If Not IsDBNull(rs.Fields("CodIVA3").Value) Then

                    ' Third slot from CodIVA3, IMPONIBILE3 and IMPOSTA3. The statements come in
                    ' another order, but the values written are the same as in the other slots.
                    If Trim(rs.Fields("CodIVA3").Value) <> "" Then
                        rsRigo.AddNew()
                        rsRigo.Fields("NTESTATA").Value = NewNTestata
                        rsRigo.Fields("CODICEAZ").Value = CodAnaAzienda
                        rsRigo.Fields("NRIGO").Value = nRigoVen
                        rsRigo.Fields("ALIQUOTAIVA").Value = "0"
                        rsIva = New Recordset
                        vbCausale = ""
                        'DISCRIMINA IVA
                        rsIva.Open("SELECT * FROM CODICIIVA WHERE CodiceIVA='" & Replace(rs.Fields("CodIVA3").Value & "", "'", "''") & "'", BaseMAG, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                        If Not rsIva.EOF Then
                            rsRigo.Fields("ALIQUOTAIVA").Value = rsIva.Fields("Aliquota").Value
                            If Not IsDBNull(rsIva.Fields("Descrizione").Value) Then vbCausale = rsIva.Fields("Descrizione").Value
                        End If
                        rsIva.Close()
                        rsIva = Nothing
                        rsRigo.Fields("NATURA").Value = TrovaNatura(rs.Fields("CodIVA3").Value)

                        rsRigo.Fields("SPESEACCESSORIE").Value = "0"
                        rsRigo.Fields("ARROTONDAMENTO").Value = CalcolaArrotondamentoPerGestionali(NewNTestata, rs.Fields("IMPONIBILE3").Value, rsRigo.Fields("ALIQUOTAIVA").Value, rsRigo.Fields("NATURA").Value, False)
                        rsRigo.Fields("IMPONIBILEIMPORTO").Value = Mid(rs.Fields("IMPONIBILE3").Value, 1, 15)

                        rsRigo.Fields("IMPOSTA").Value = rs.Fields("IMPOSTA3").Value

                        'riferimentonormativo 1
                        rsRigo.Fields("RIFERIMENTONORMATIVO").Value = ""
                        If rsRigo.Fields("NATURA").Value <> "" Then rsRigo.Fields("RIFERIMENTONORMATIVO").Value = vbCausale
                        rsRigo.Fields("FORZATURA").Value = False
                        rsRigo.Fields("ESIGIBILITAIVA").Value = ""
                        If Not IsDBNull(rs.Fields("SOS").Value) Then
                            If rs.Fields("SOS").Value = True Then
                                If CDec(rsRigo.Fields("ALIQUOTAIVA").Value) <> 0 Then
                                    rsRigo.Fields("ESIGIBILITAIVA").Value = "D"
                                End If
                            End If
                        End If

                        If Not IsDBNull(rs.Fields("SPLITP").Value) Then
                            If rs.Fields("SPLITP").Value = True Then
                                If CDec(rsRigo.Fields("ALIQUOTAIVA").Value) <> 0 Then
                                    rsRigo.Fields("ESIGIBILITAIVA").Value = "S"
                                End If
                            End If
                        End If

                        rsRigo.Update()
                        If CDec(rsRigo.Fields("ALIQUOTAIVA").Value) = 0 Then
                            If rsRigo.Fields("NATURA").Value = "N2.2" Then
                                AggiungiAliquota0 = False
                            End If
                        End If
                        nRigoVen = nRigoVen + 1
                    End If
                End If

                'QUARTA ALIQUOTA
                '*****************************************
                If Not IsDBNull(rs.Fields("CodIVA4").Value) Then

                    ' Fourth slot from CodIVA4, IMPONIBILE4 and IMPOSTA4, built like the first.
                    If Trim(rs.Fields("CodIVA4").Value) <> "" Then
                        rsRigo.AddNew()
                        rsRigo.Fields("NTESTATA").Value = NewNTestata
                        rsRigo.Fields("CODICEAZ").Value = CodAnaAzienda
                        rsRigo.Fields("NRIGO").Value = nRigoVen
                        rsRigo.Fields("ALIQUOTAIVA").Value = "0"
                        rsIva = New Recordset
                        vbCausale = ""
                        'DISCRIMINA IVA
                        rsIva.Open("SELECT * FROM CODICIIVA WHERE CodiceIVA='" & Replace(rs.Fields("CodIVA4").Value & "", "'", "''") & "'", BaseMAG, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                        If Not rsIva.EOF Then
                            rsRigo.Fields("ALIQUOTAIVA").Value = rsIva.Fields("Aliquota").Value
                            If Not IsDBNull(rsIva.Fields("Descrizione").Value) Then vbCausale = rsIva.Fields("Descrizione").Value
                        End If
                        rsIva.Close()
                        rsIva = Nothing
                        rsRigo.Fields("NATURA").Value = TrovaNatura(rs.Fields("CodIVA4").Value)

                        rsRigo.Fields("SPESEACCESSORIE").Value = "0"
                        rsRigo.Fields("ARROTONDAMENTO").Value = CalcolaArrotondamentoPerGestionali(NewNTestata, rs.Fields("IMPONIBILE4").Value, rsRigo.Fields("ALIQUOTAIVA").Value, rsRigo.Fields("NATURA").Value, False)
                        rsRigo.Fields("IMPONIBILEIMPORTO").Value = Mid(rs.Fields("IMPONIBILE4").Value, 1, 15)

                        rsRigo.Fields("IMPOSTA").Value = rs.Fields("IMPOSTA4").Value

                        rsRigo.Fields("ESIGIBILITAIVA").Value = ""
                        If Not IsDBNull(rs.Fields("SOS").Value) Then
                            If rs.Fields("SOS").Value = True Then
                                If CDec(rsRigo.Fields("ALIQUOTAIVA").Value) <> 0 Then
                                    rsRigo.Fields("ESIGIBILITAIVA").Value = "D"
                                End If
                            End If
                        End If

                        If Not IsDBNull(rs.Fields("SPLITP").Value) Then
                            If rs.Fields("SPLITP").Value = True Then
                                If CDec(rsRigo.Fields("ALIQUOTAIVA").Value) <> 0 Then
                                    rsRigo.Fields("ESIGIBILITAIVA").Value = "S"
                                End If
                            End If
                        End If
                        rsRigo.Fields("FORZATURA").Value = False
                        'riferimentonormativo 1
                        rsRigo.Fields("RIFERIMENTONORMATIVO").Value = ""
                        If rsRigo.Fields("NATURA").Value <> "" Then rsRigo.Fields("RIFERIMENTONORMATIVO").Value = vbCausale

                        rsRigo.Update()
                        If CDec(rsRigo.Fields("ALIQUOTAIVA").Value) = 0 Then
                            If rsRigo.Fields("NATURA").Value = "N2.2" Then
                                AggiungiAliquota0 = False
                            End If
                        End If
                        nRigoVen = nRigoVen + 1
                    End If
                End If

                'QUINTA ALIQUOTA
                '*****************************************
                If Not IsDBNull(rs.Fields("CodIVA5").Value) Then

                    ' Fifth and last slot from CodIVA5, IMPONIBILE5 and IMPOSTA5.
                    If Trim(rs.Fields("CodIVA5").Value) <> "" Then
                        rsRigo.AddNew()
                        rsRigo.Fields("NTESTATA").Value = NewNTestata
                        rsRigo.Fields("CODICEAZ").Value = CodAnaAzienda
                        rsRigo.Fields("NRIGO").Value = nRigoVen
                        rsRigo.Fields("ALIQUOTAIVA").Value = "0"
                        rsIva = New Recordset
                        vbCausale = ""
                        'DISCRIMINA IVA
                        rsIva.Open("SELECT * FROM CODICIIVA WHERE CodiceIVA='" & Replace(rs.Fields("CodIVA5").Value & "", "'", "''") & "'", BaseMAG, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                        If Not rsIva.EOF Then
                            rsRigo.Fields("ALIQUOTAIVA").Value = rsIva.Fields("Aliquota").Value
                            If Not IsDBNull(rsIva.Fields("Descrizione").Value) Then vbCausale = rsIva.Fields("Descrizione").Value
                        End If
                        rsIva.Close()
                        rsIva = Nothing
                        rsRigo.Fields("NATURA").Value = TrovaNatura(rs.Fields("CodIVA5").Value)

                        rsRigo.Fields("SPESEACCESSORIE").Value = "0"
                        rsRigo.Fields("ARROTONDAMENTO").Value = CalcolaArrotondamentoPerGestionali(NewNTestata, rs.Fields("IMPONIBILE5").Value, rsRigo.Fields("ALIQUOTAIVA").Value, rsRigo.Fields("NATURA").Value, False)
                        rsRigo.Fields("IMPONIBILEIMPORTO").Value = Mid(rs.Fields("IMPONIBILE5").Value, 1, 15)

                        rsRigo.Fields("IMPOSTA").Value = rs.Fields("IMPOSTA5").Value

                        rsRigo.Fields("ESIGIBILITAIVA").Value = ""
                        If Not IsDBNull(rs.Fields("SOS").Value) Then
                            If rs.Fields("SOS").Value = True Then
                                If CDec(rsRigo.Fields("ALIQUOTAIVA").Value) <> 0 Then
                                    rsRigo.Fields("ESIGIBILITAIVA").Value = "D"
                                End If
                            End If
                        End If
                        If Not IsDBNull(rs.Fields("SPLITP").Value) Then
                            If rs.Fields("SPLITP").Value = True Then
                                If CDec(rsRigo.Fields("ALIQUOTAIVA").Value) <> 0 Then
                                    rsRigo.Fields("ESIGIBILITAIVA").Value = "S"
                                End If
                            End If
                        End If

                        rsRigo.Fields("FORZATURA").Value = False
                        'riferimentonormativo 1
                        rsRigo.Fields("RIFERIMENTONORMATIVO").Value = ""
                        If rsRigo.Fields("NATURA").Value <> "" Then rsRigo.Fields("RIFERIMENTONORMATIVO").Value = vbCausale

                        rsRigo.Update()
                        If CDec(rsRigo.Fields("ALIQUOTAIVA").Value) = 0 Then
                            If rsRigo.Fields("NATURA").Value = "N2.2" Then
                                AggiungiAliquota0 = False
                            End If
                        End If
                        nRigoVen = nRigoVen + 1

                    End If
                End If

                ' A zero N2.2 row is added when a line or text row asked for it and no slot
                ' already had rate 0 with N2.2. Here D or S is set from SOS or SPLITP without a
                ' rate check.
                If AggiungiAliquota0 = True Then
                    rsRigo.AddNew()
                    rsRigo.Fields("NTESTATA").Value = NewNTestata
                    rsRigo.Fields("CODICEAZ").Value = CodAnaAzienda
                    rsRigo.Fields("NRIGO").Value = nRigoVen
                    rsRigo.Fields("ALIQUOTAIVA").Value = "0"
                    rsRigo.Fields("NATURA").Value = "N2.2"
                    rsRigo.Fields("SPESEACCESSORIE").Value = "0"
                    rsRigo.Fields("ARROTONDAMENTO").Value = "0"
                    rsRigo.Fields("IMPONIBILEIMPORTO").Value = "0"
                    rsRigo.Fields("IMPOSTA").Value = "0"


                    rsRigo.Fields("ESIGIBILITAIVA").Value = ""
                    If Not IsDBNull(rs.Fields("SOS").Value) Then
                        If rs.Fields("SOS").Value = True Then
                            rsRigo.Fields("ESIGIBILITAIVA").Value = "D"
                        End If
                    End If

                    If Not IsDBNull(rs.Fields("SPLITP").Value) Then
                        If rs.Fields("SPLITP").Value = True Then
                            rsRigo.Fields("ESIGIBILITAIVA").Value = "S"
                        End If
                    End If
                    rsRigo.Fields("RIFERIMENTONORMATIVO").Value = ""
                    rsRigo.Fields("FORZATURA").Value = False
                    rsRigo.Update()

                    nRigoVen = nRigoVen + 1
                End If

                ' The summary recordset was shared by all slots and the zero row, so it is closed
                ' only after all of them.
                rsRigo.Close()
                rsRigo = Nothing

                ' Payment rows are rebuilt from the schedule read earlier.
                Base.Execute(ConvSQL("DELETE * FROM T_DATIPAGAMENTO WHERE NTESTATA=" & NewNTestata & " AND CODICEAZ='" & SqlCodAnaAzienda & "'", True, False))

                ' Payment rows are numbered from 0 in the schedule's NScadenza order.
                NRigoPag = 0
                While Not rsTip.EOF
                    rsRigo = New Recordset
                    ' After the delete this query normally finds nothing, so a new row is added
                    ' with all text fields blanked.
                    rsRigo.Open("SELECT * FROM T_DATIPAGAMENTO WHERE NTESTATA=" & NewNTestata & " AND CODICEAZ='" & SqlCodAnaAzienda & "' AND NRIGO=" & NRigoPag & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                    If rsRigo.EOF Then
                        rsRigo.AddNew()
                        rsRigo.Fields("BENEFICIARIO").Value = ""
                        rsRigo.Fields("DATARIFPAGAMENTO").Value = ""
                        rsRigo.Fields("CODUFFPOSTALE").Value = ""
                        rsRigo.Fields("COGNOMEQ").Value = ""
                        rsRigo.Fields("NOMEQ").Value = ""
                        rsRigo.Fields("CFQ").Value = ""
                        rsRigo.Fields("TITOLOQ").Value = ""
                        rsRigo.Fields("ISTITUTOFINANZIARIO").Value = ""
                        rsRigo.Fields("IBAN").Value = ""
                        rsRigo.Fields("ABI").Value = ""
                        rsRigo.Fields("CAB").Value = ""
                        rsRigo.Fields("BIC").Value = ""
                        rsRigo.Fields("DATALIMITEPAGAMENTOANTICIPATO").Value = ""
                        rsRigo.Fields("DATADECORRENZAPENALE").Value = ""
                        rsRigo.Fields("CODICEPAGAMENTO").Value = ""
                    End If

                    rsRigo.Fields("CODICEAZ").Value = CodAnaAzienda
                    rsRigo.Fields("NTESTATA").Value = NewNTestata
                    rsRigo.Fields("NRIGO").Value = NRigoPag

                    'Cerco Condizione e modalità di pagamento abbinati al codice pagamento di jalvevio
                    CondizionePagamentoPA = ""
                    ModalitaPagamentoPA = ""
                    rsCodiciP = New Recordset
                    ' Each schedule row's CodPag is looked up with the source company. A missing
                    ' code leaves condition and mode empty.
                    rsCodiciP.Open("SELECT * FROM CodiciPagamento WHERE CodPag='" & Replace(rsTip.Fields("CodPag").Value & "", "'", "''") & "' AND CodiceAz='" & SqlCodiceAzJalvevio & "'", BaseMAG, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                    If Not rsCodiciP.EOF Then
                        If Not IsDBNull(rsCodiciP.Fields("CONDIZIONIPA").Value) Then CondizionePagamentoPA = rsCodiciP.Fields("CONDIZIONIPA").Value
                        If Not IsDBNull(rsCodiciP.Fields("MODALITAPA").Value) Then ModalitaPagamentoPA = rsCodiciP.Fields("MODALITAPA").Value
                    End If
                    rsCodiciP.Close()
                    rsCodiciP = Nothing

                    ' Only the first word is kept: "TP02 full payment" has its space at 5, Mid up
                    ' to 5 gives "TP02 " and Trim gives TP02. A value with no space is kept whole.
                    If Trim(CondizionePagamentoPA) <> "" Then
                        ConStr = InStr(1, CondizionePagamentoPA, " ")
                        If ConStr > 0 Then
                            CondizionePagamentoPA = Trim(Mid(CondizionePagamentoPA, 1, ConStr))
                        End If
                    End If

                    If Trim(ModalitaPagamentoPA) <> "" Then
                        ConStr = InStr(1, ModalitaPagamentoPA, " ")
                        If ConStr > 0 Then
                            ModalitaPagamentoPA = Trim(Mid(ModalitaPagamentoPA, 1, ConStr))
                        End If
                    End If

                    rsRigo.Fields("CONDIZIONIPAGAMENTO").Value = Trim(CondizionePagamentoPA)
                    rsRigo.Fields("MODALITAPAGAMENTO").Value = Trim(ModalitaPagamentoPA)

                    ' The term in days is always 0, and the due date comes straight from DataScad.
                    rsRigo.Fields("GGTERMINIPAG").Value = 0
                    rsRigo.Fields("DATASCADPAGAMENTO").Value = rsTip.Fields("DataScad").Value
                    ' The amount is ImportoDare minus ImportoAvere, then made positive below: Dare
                    ' 0 and Avere 150 give -150, stored as 150.
                    rsRigo.Fields("IMPORTOPAG").Value = CDec(rsTip.Fields("ImportoDare").Value - rsTip.Fields("ImportoAvere").Value)

                    ' Bank data comes from the document header. ISTITUTOFINANZIARIO joins
                    ' ABIAziendaD and CABAziendaD with a space and is cut to the column width.
                    If Not IsDBNull(rs.Fields("ABIAziendaD").Value) Then rsRigo.Fields("ISTITUTOFINANZIARIO").Value = Mid(rs.Fields("ABIAziendaD").Value & " " & rs.Fields("CABAziendaD").Value, 1, rsRigo.Fields("ISTITUTOFINANZIARIO").DefinedSize)
                    If Not IsDBNull(rs.Fields("IBANAzienda").Value) Then rsRigo.Fields("IBAN").Value = Trim(rs.Fields("IBANAzienda").Value)
                    If Not IsDBNull(rs.Fields("ABIAzienda").Value) Then rsRigo.Fields("ABI").Value = Trim(rs.Fields("ABIAzienda").Value)
                    If Not IsDBNull(rs.Fields("CABAzienda").Value) Then rsRigo.Fields("CAB").Value = Trim(rs.Fields("CABAzienda").Value)
                    If Not IsDBNull(rs.Fields("SWIFTAzienda").Value) Then rsRigo.Fields("BIC").Value = Trim(rs.Fields("SWIFTAzienda").Value)

                    rsRigo.Fields("SCONTOPAGAMENTOANTICIPATO").Value = 0
                    ' The early-payment discount takes ScontoCassa only when it is positive.
                    ' Otherwise it stays 0.
                    If CDec(rs.Fields("ScontoCassa").Value) > 0 Then rsRigo.Fields("SCONTOPAGAMENTOANTICIPATO").Value = CDec(rs.Fields("ScontoCassa").Value)
                    rsRigo.Fields("DATALIMITEPAGAMENTOANTICIPATO").Value = ""
                    rsRigo.Fields("PENALITA").Value = 0
                    rsRigo.Fields("DATADECORRENZAPENALE").Value = ""
                    rsRigo.Fields("CODICEPAGAMENTO").Value = ""

                    If CDec(rsRigo.Fields("IMPORTOPAG").Value) < 0 Then
                        rsRigo.Fields("IMPORTOPAG").Value = CDec(rsRigo.Fields("IMPORTOPAG").Value) * -1
                    End If
                    rsRigo.Update()
                    rsRigo.Close()
                    rsRigo = Nothing
                    ' Payment numbering advances per schedule row, whatever the amount.
                    NRigoPag = NRigoPag + 1
                    rsTip.MoveNext()


                End While
                ' The schedule recordset opened with the header is released here.
                rsTip.Close()
                rsTip = Nothing

                ' Attachments are deleted by NTESTATA only, without a company filter, so an
                ' earlier attachment is removed even when no new file is given.
                Base.Execute(ConvSQL("DELETE * FROM ALLEGATIDOC WHERE NTESTATA=" & NewNTestata & "", True, False))

                Base.Close()
                Base.Open()
                ' Only an attachment path that exists on disk is copied and registered.
                If Trim(NomeFileAllegato) <> "" Then
                    If IO.File.Exists(NomeFileAllegato) Then
                        Dim NomeFileAlle As String

                        NomeFileAlle = System.IO.Path.GetFileName(NomeFileAllegato)

                        ' A file with the same name in PathAllegati is deleted first, because
                        ' IO.File.Copy without the overwrite flag throws when the destination
                        ' exists.
                        If IO.File.Exists(PathAllegati & "\" & NomeFileAlle) Then Kill(PathAllegati & "\" & NomeFileAlle)
                        IO.File.Copy(NomeFileAllegato, PathAllegati & "\" & NomeFileAlle)

                        Base.Execute(ConvSQL("DELETE * FROM ALLEGATIDOC WHERE NTESTATA=" & NewNTestata & "", True, False))
                        Base.Close()
                        Base.Open()
                        rsRigo = New Recordset
                        ' The CHIAVE=-1 query serves only to get an updatable recordset for
                        ' AddNew. The row stores the file name without its path.
                        rsRigo.Open("SELECT * FROM ALLEGATIDOC WHERE CHIAVE=-1", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                        rsRigo.AddNew()
                        rsRigo.Fields("NTESTATA").Value = NewNTestata
                        rsRigo.Fields("NOMEFILE").Value = NomeFileAlle
                        rsRigo.Update()
                        rsRigo.Close()
                        rsRigo = Nothing
                    End If
                End If

            End If

            ' The header is closed, and the source lines only when they were opened, matching the
            ' check on IndiceBolle at the start.
            rs.Close()
            rs = Nothing
            If IndiceBolle = 0 Then
                rsRigoV.Close()
                rsRigoV = Nothing
            End If

            ' The form is modal and opens on its third tab with cmdControlla hidden. ShowDialog
            ' blocks until it closes, before XML creation and while BaseMAG is still open.
            If ApriCIGGUP Then
                Dim frmF As New frmFatturadev
                frmF.NTestata = NewNTestata
                frmF.NumeratoriAggiornati = True
                frmF.tabFattura.SelectedIndex = 2
                frmF.cmdControlla.Visible = False
                frmF.ShowDialog()
            End If

            If CreazioneFileXml Then
                ' The XML is created only after the optional form has closed.
                CreaFileXML(NewNTestata, 0, Stampa, False, False)
            End If

            ' BaseMAG is closed here, so the formal check and the forms that follow run without it
            ' in this method.
            BaseMAG.Close()
            BaseMAG = Nothing

            If EseguiControlloFormale = True Then
                ' The formal check runs on the imported header after the XML step.
                ControlloFormale(NewNTestata, False, True, False)
            End If

            If ApriformMassivo = True Then
                ' The licence check runs before the mass-sending forms are created.
                PrimoControlloLicenza()

                Dim newfrm As New frmEmesseDEV

                ' AttivaGestione is called on the default frmFattInviodev instance, not on the
                ' newfrm created just above.
                frmFattInviodev.FrmInvioMassivo.AttivaGestione("1")
                ' Only a positive NTestataJalvevio is passed to the mass-sending form as a
                ' filter.
                If NTestataJalvevio > 0 Then
                    newfrm.FrmInvioMassivo.NTestataJalvevio = NTestataJalvevio
                    newfrm.FrmInvioMassivo.AnnoJalvevio = AnnoJalvevio
                End If
                ' Show is not modal, so the function returns while the mass-sending form is still
                ' open.
                newfrm.Show()
            End If

        Catch ex As Exception
            ' Exceptions are reported and not rethrown. The caller gets 0, so an incomplete
            ' import is never returned as a valid header. BaseMAG is closed here, which also
            ' closes the recordsets still open on it.
            GestioneErroreNet(0, ex.Message, "", False)
            ImportaDaJalvevioEnterprise = 0
            ' Only BaseMAG is closed in the Catch, and Base keeps whatever state it had when the
            ' exception was raised.
            If BaseMAG IsNot Nothing Then
                If BaseMAG.State <> ObjectStateEnum.adStateClosed Then BaseMAG.Close()
            End If
        End Try

    End Function

End Class
