' Imports one electronic sales invoice XML, plain or signed .p7m, into the ADO database held in
' Base. It works on shared state of the partial class: DTFileImport, CodAnaAzienda, DataI, DataF,
' ContaFatture and CollTestateImportEmesse. Purchase documents are handed to ImportaFileXmlACQ.
' For all other documents the issuer is matched or created in AZIENDE, duplicates are resolved,
' and a new NTESTATA keys T_CESSIONARIO, T_DatiGenerali and every R_ detail table written
' afterwards. Values come from typed parses of the file and from a DataSet read from a
' PersonalizzaXml-adjusted temp copy, where ReadXml merges same-named elements of different
' parties into one table, so rows are picked by position.
Partial Public Class clsFIleFattureXml

     ''' <summary>
     ''' Returns False when validation fails or when the issuer cannot be matched and CreaAzienda is
     ''' False. It returns True after a full import, when the user skips a duplicate, or when the
     ''' existing duplicate is already archived. DATARICEZIONE is passed on only to
     ''' ImportaFileXmlACQ; the sales path stores the document date as reception date. Because the
     ''' error handler resumes after every error, True can also come back after individual field
     ''' writes were skipped.
     ''' </summary>
     Public Function ImportaFileXml(ByVal NomeFileXml As String, ByVal AssociaFileXML As String, ByVal CreaAzienda As Boolean, ByVal DATARICEZIONE As Date, ByVal PROGRAMMADIORIGINE As String) As Boolean

        ' Row counter for R_LINEADDT. It starts at 0 and grows across all DDT blocks of this one
        ' document, so the numbering does not restart per DDT.
        Dim NumeroAz As Long
        ' Trovato and len2 drive the truncation warning shown at the end. len2 is overwritten with
        ' the column's DefinedSize whenever Trovato is set, so the initial 255 never reaches the
        ' message.
        Dim Trovato As Boolean = False
        Dim len2 As Integer = 255
        Dim tIPODB As String = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")

        ' From here on, any runtime error jumps to the errore label. That label always resumes at
        ' the statement after the failing one. A missing DataSet column or a bad conversion
        ' therefore skips just that assignment, and the import carries on instead of aborting.
        On Error GoTo errore

        ' The result stays False on every path that leaves early, including the GoTo chiudi jumps
        ' when the issuer is rejected. Only the explicit assignments further down set it to True.
        ImportaFileXml = False
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' A signed file is replaced by the XML that estraiP7m extracts. From here on NomeFileXml
        ' is the extracted file, so the DTFileImport row, the temp copy and NomeFileXMLOriginale
        ' all carry the extracted name, not the .p7m name.
        If LCase(System.IO.Path.GetExtension(NomeFileXml)) = ".p7m" Then
            NomeFileXml = estraiP7m(NomeFileXml)
        End If
        ' The tracking row is added before validation, so a file that fails ValidaFile still shows
        ' up with IMPORTATO False and empty DATA and NUMERO. Later lookups find this row again by
        ' NOMEFILE.
        Dim RW As DataRow = DTFileImport.NewRow
        RW.BeginEdit()
        RW("DATA") = ""
        RW("NUMERO") = ""
        RW("NOMEFILE") = System.IO.Path.GetFileName(NomeFileXml)
        RW("IMPORTATO") = False
        RW.EndEdit()
        DTFileImport.Rows.Add(RW)
        ' An invalid file ends the import with False and nothing written to the database.
        If ValidaFile(NomeFileXml) = False Then
            Exit Function
        End If

        Dim selectedRows() As System.Data.DataRow
        Dim dt1 As DataTable
        Dim rw1 As DataRow
        Dim rw2 As DataRow
        Dim rr As Short
        ' Simplified invoices are parsed through clsSemplificataFSM10 rather than the typed OPA*
        ' readers. The flag is checked again for the DDT links, the Stabile Organizzazione and
        ' Rappresentante Fiscale fields, and the derived VAT summary.
        Dim Semplificata As Boolean = FatturaSempificata(NomeFileXml)
        If Semplificata = False Then
            ' A result of "A" routes the file to the purchase import and returns that import's
            ' result. Any other value continues below, where the document is stored with TIPOAV
            ' "V".
            If VerificaTipoAV(NomeFileXml) = "A" Then
                ImportaFileXml = ImportaFileXmlACQ(NomeFileXml, DATARICEZIONE, PROGRAMMADIORIGINE, "", "")
                Exit Function
            End If
        Else
            Dim tipoav As String = ""
            Dim clas As New clsSemplificataFSM10.clsFatturaSemplificata
            ' For simplified invoices the type check also receives the current CodAnaAzienda and
            ' the connection string. The routing can therefore depend on which company is selected
            ' at call time.
            tipoav = clas.VerificaTipoAV(NomeFileXml, CodAnaAzienda, Base.ConnectionString)
            If tipoav = "A" Then
                ImportaFileXml = ImportaFileXmlACQ(NomeFileXml, DATARICEZIONE, PROGRAMMADIORIGINE, "", "")
                Exit Function
            End If
        End If

        Dim CCOART As String = ""
        Dim TIPOCC As Short = 100

        Dim Msg As String = ""
        Dim rsTemp As New ADODB.Recordset
        Dim rsTempN As New ADODB.Recordset
        ' Attachments decoded from the XML are written into this folder under the database folder.
        ' The code never creates the folder, so it has to exist already.
        Dim AllegatiFolder As String = CartellaDtb & "\Allegati"


        Dim Dset As New DataSet

        Dim piva As String = ""
        Dim crr As String = ""
        Dim CODICEDEST As String = ""

        Dim temp As String = System.Environment.GetEnvironmentVariable("TEMP")
        Dim NomeFileXMLOriginale As String = System.IO.Path.GetFileName(NomeFileXml)
        ' Working copy in %TEMP% with the same file name. It is overwritten on each import, and
        ' the DataSet is read from it rather than from the source file.
        Dim NomeFileOK As String = temp & "\" & System.IO.Path.GetFileName(NomeFileXml)
        Dim cartella As String = CartellaDtb & "\Filexml"
        Dim Cartellafirmati As String = CartellaDtb & "\FileFirmati"
        Dim NomeFileFirmato As String = ""
        Dim annoFattura As String
        ' Starts as the current year as text, but both blocks that read DatiGeneraliDocumento
        ' overwrite it with the document date. From then on it holds a date string, which later
        ' lines convert with CDate.
        annoFattura = Now.Year.ToString
        Dim numerofattura As String = ""

        Dim pivaCedente As String = ""

        Dim CodiceFiscale As String = ""

        Dim ProgInvio As Long = 0

        Dim EmailPec As String = ""

        Dim firmato As Boolean = False

        Dim CessionarioComm As CessionarioCommittenteType = Nothing
        Dim CedentePrest As CedentePrestatoreType = Nothing
        Dim TERZOIntermidiario As TerzoIntermediarioSoggettoEmittenteType = Nothing
        Dim numeroprogressr As String = ""
        Dim Autofattura As Boolean = False
        'bisogna ricaricare le parsa xml invece di quella UI dallo schema
        Dim DDttype As DatiDDTType()
        ' Only standard invoices get typed objects for the buyer, the issuer, the DDT list and the
        ' third-party issuer. For simplified invoices these stay Nothing, which is why later uses
        ' of CessionarioComm and DDttype are guarded by Semplificata or a Nothing check.
        If Semplificata = False Then
            CessionarioComm = OPACessionarioCommittente(NomeFileXml)
            CedentePrest = OPACedentePrestatore(NomeFileXml)
            DDttype = OPDatiDDTType(NomeFileXml)
            firmato = OPAFirmaXades(NomeFileXml)
            TERZOIntermidiario = OATerzoIntermediarioSoggettoEmittenteType(NomeFileXml)
        Else
            DDttype = Nothing
            Dim clas As New clsSemplificataFSM10.clsFatturaSemplificata
            firmato = clas.FirmaXades(NomeFileXml)
            clas = Nothing
        End If

        ' Kill removes a leftover copy first, because File.Copy without the overwrite flag fails
        ' if the target exists. PersonalizzaXml then rewrites the copy, using the signature flag,
        ' before ReadXml; the source file is never modified.
        If System.IO.File.Exists(NomeFileOK) Then
            Kill(NomeFileOK)
        End If
        System.IO.File.Copy(NomeFileXml, NomeFileOK)
        PersonalizzaXml(NomeFileOK, firmato)


        ' ReadXml infers one DataTable per element name. DatiAnagrafici, Anagrafica, IdFiscaleIVA
        ' and Sede therefore hold one row per party, in document order. That order is why the code
        ' below selects rows by index.
        Dset.ReadXml(NomeFileOK)


        ' First pass over DatiGeneraliDocumento, only to fill DATA and NUMERO in the tracking row.
        ' Single quotes in the file name are doubled for the Select filter. When the same name was
        ' imported before in this session, the earliest matching row is the one updated.
        If VerificaTabellaImport(Dset, "DatiGeneraliDocumento") = True Then
            dt1 = Dset.Tables("DatiGeneraliDocumento")
            If dt1.Rows.Count > 0 Then
                rw1 = dt1.Rows(0)
                annoFattura = CDate(rw1("Data"))
                numerofattura = rw1("Numero")
                selectedRows = DTFileImport.Select("NOMEFILE='" & Replace(System.IO.Path.GetFileName(NomeFileXml), "'", "''") & "'")
                If selectedRows.Count > 0 Then
                    RW = selectedRows(0)
                    RW.BeginEdit()
                    RW("DATA") = annoFattura
                    RW("NUMERO") = numerofattura
                    RW.EndEdit()
                End If
            End If
        End If

        ' Issuer resolution runs only when the transmission header has a row. Without it, the
        ' company selected beforehand in CodAnaAzienda is used unchanged for all writes.
        Dim dt As DataTable = Dset.Tables("IdTrasmittente")
        If dt.Rows.Count > 0 Then
            rw1 = dt.Rows(0)

            'cedente prestatore

            Dim idcodi As String = rw1("IdCodice")

            ' Row 0 of DatiAnagrafici and of IdFiscaleIVA is taken as the issuer, the first party
            ' in the document. The buyer's rows follow at index 1 or higher.
            If VerificaTabellaImport(Dset, "DatiAnagrafici") = True Then

                dt = Dset.Tables("DatiAnagrafici")
                If dt.Rows.Count > 0 Then
                    rw1 = dt.Rows(0)
                    CodiceFiscale = rw1("CodiceFiscale")
                End If
            End If


            If VerificaTabellaImport(Dset, "IdFiscaleIVA") = True Then

                dt = Dset.Tables("IdFiscaleIVA")
                If dt.Rows.Count > 0 Then
                    rw1 = dt.Rows(0)

                    pivaCedente = rw1("IdCodice")
                End If

            End If

            ' The issuer VAT number read from the DataSet can be replaced here by
            ' VerificaPArtitaIVaperAutoFattura before the AZIENDE lookups use it.
            pivaCedente = VerificaPArtitaIVaperAutoFattura(NomeFileXml, pivaCedente)


            Dim TrovatoCedente As Boolean = False


            'qua dobbiamo verificare che non venga fuori una partita iva nulla
            If Len(pivaCedente) > 0 Then
                ' A company is matched by VAT number among rows not marked ELIMINATA. If
                ' CreaAzienda is False and the match is a different company than the current
                ' CodAnaAzienda, the file is skipped with result False. In every other match case
                ' CodAnaAzienda is switched to the matched company, and all later rows are written
                ' under it. Example: current "A1", file matches "B2": with CreaAzienda False the
                ' file is skipped; with True, CodAnaAzienda becomes "B2".
                rsTemp = New ADODB.Recordset
                rsTemp.Open("SELECT * FROM AZIENDE WHERE PARTITAIVA='" & Replace(pivaCedente, "'", "''") & "' AND ELIMINATA=0", Base, 1, 1)
                If rsTemp.EOF = False Then
                    If CreaAzienda = False Then
                        If rsTemp.Fields("CODICEAZ").Value <> CodAnaAzienda Then
                            rsTemp.Close()
                            rsTemp = Nothing

                            GoTo chiudi
                        End If
                    End If
                    CodAnaAzienda = rsTemp.Fields("CODICEAZ").Value
                    TrovatoCedente = True
                End If
                rsTemp.Close()
                rsTemp = Nothing
            End If
            ' The tax code is tried only when there is no VAT number or the VAT lookup found
            ' nothing. The same skip-or-switch rule applies to this match.
            If TrovatoCedente = False And Len(CodiceFiscale) > 0 Then
                rsTemp = New ADODB.Recordset
                rsTemp.Open("SELECT * FROM AZIENDE WHERE CODICEFISCALE='" & Replace(CodiceFiscale, "'", "''") & "' AND ELIMINATA=0", Base, 1, 1)
                If rsTemp.EOF = False Then
                    If CreaAzienda = False Then
                        If rsTemp.Fields("CODICEAZ").Value <> CodAnaAzienda Then
                            rsTemp.Close()
                            rsTemp = Nothing

                            GoTo chiudi
                        End If
                    End If
                    CodAnaAzienda = rsTemp.Fields("CODICEAZ").Value
                    TrovatoCedente = True
                End If
                rsTemp.Close()
                rsTemp = Nothing
            End If

            ' An unknown issuer is imported only when CreaAzienda allows creating it. Otherwise
            ' the method ends with False before touching any invoice table.
            If TrovatoCedente = False Then
                'il cedente non esiste, quindi se non voglio crearlo lo salto
                If CreaAzienda = False Then
                    GoTo chiudi
                End If
            End If
            If TrovatoCedente = False Then
                If CreaAzienda = True Then

                    rsTemp = New ADODB.Recordset
                    ' The filter only serves to get an updatable recordset on AZIENDE; AddNew
                    ' inserts the row whatever the filter returns. CreaCodiceAzienda supplies the
                    ' new key, which becomes the current CodAnaAzienda for the rest of the import.
                    rsTemp.Open("SELECT * FROM AZIENDE WHERE CODICEAZ='rrr'", Base, 1, 3)
                    rsTemp.AddNew()
                    CodAnaAzienda = CreaCodiceAzienda()
                    rsTemp.Fields("CODICEAZ").Value = CodAnaAzienda
                    ' ProgInvio is still 0 here because DatiTrasmissione is read only later, so a
                    ' new company always starts with PROGRESSIVOINVIO 0.
                    rsTemp.Fields("PROGRESSIVOINVIO").Value = ProgInvio
                    rsTemp.Fields("CODICEFISCALE").Value = CodiceFiscale
                    rsTemp.Fields("PARTITAIVA").Value = pivaCedente
                    If VerificaTabellaImport(Dset, "DatiAnagrafici") = True Then
                        dt = Dset.Tables("DatiAnagrafici")
                        If dt.Rows.Count > 0 Then
                            rw1 = dt.Rows(0)

                            ' These columns may be missing from the DataSet when the XML lacks the
                            ' element. The resulting error is skipped by the handler, so the
                            ' AZIENDE field keeps whatever AddNew gave it.
                            rsTemp.Fields("ALBOPROFESSIONALE").Value = rw1("ALBOPROFESSIONALE")
                            rsTemp.Fields("PROVINCIAALBO").Value = rw1("PROVINCIAALBO")
                            rsTemp.Fields("NUMEROISCRIZIONEALBO").Value = rw1("NUMEROISCRIZIONEALBO")
                            rsTemp.Fields("DATAISCRIZIONEALBO").Value = rw1("DATAISCRIZIONEALBO")

                            rsTemp.Fields("REGIMEFISCALE").Value = rw1("REGIMEFISCALE")

                        End If
                    End If

                    If VerificaTabellaImport(Dset, "Anagrafica") = True Then

                        dt = Dset.Tables("Anagrafica")
                        If dt.Rows.Count > 0 Then
                            rw1 = dt.Rows(0)
                            rsTemp.Fields("CODEORI").Value = rw1("CODEORI")
                            rsTemp.Fields("TITOLO").Value = rw1("TITOLO")
                            rsTemp.Fields("RAGIONESOCIALE").Value = rw1("Denominazione")
                            rsTemp.Fields("NOME").Value = rw1("NOME")
                            rsTemp.Fields("COGNOME").Value = rw1("COGNOME")
                        End If

                    End If

                    If VerificaTabellaImport(Dset, "Sede") = True Then

                        dt = Dset.Tables("Sede")
                        If dt.Rows.Count > 0 Then
                            rw1 = dt.Rows(0)
                            rsTemp.Fields("Frazione").Value = rw1("Frazione")
                            ' Mid cuts the address to the column's DefinedSize so that Update does
                            ' not fail on an overlong value. Example: an 80-character address and
                            ' a 60-character column store the first 60 characters.
                            rsTemp.Fields("INDIRIZZO").Value = Mid(rw1("INDIRIZZO"), 1, rsTemp.Fields("INDIRIZZO").DefinedSize)
                            rsTemp.Fields("NUMEROCIVICO").Value = rw1("NUMEROCIVICO")
                            rsTemp.Fields("COMUNE").Value = rw1("COMUNE")
                            rsTemp.Fields("CAP").Value = rw1("CAP")
                            rsTemp.Fields("PROVINCIA").Value = rw1("PROVINCIA")
                            rsTemp.Fields("NAZIONE").Value = rw1("NAZIONE")
                        End If

                    End If


                    ' Transmitter contacts go to the EMAILT and TELEFONOT columns, and the
                    ' issuer's own Contatti to EMAIL, TELEFONO and FAX. The two sources are kept
                    ' apart even though the source column names are the same.
                    If VerificaTabellaImport(Dset, "ContattiTrasmittente") = True Then
                        dt = Dset.Tables("ContattiTrasmittente")
                        If dt.Rows.Count > 0 Then
                            rw1 = dt.Rows(0)

                            rsTemp.Fields("EMAILT").Value = rw1("EMAIL")
                            rsTemp.Fields("TELEFONOT").Value = rw1("TELEFONO")

                        End If
                    End If
                    If VerificaTabellaImport(Dset, "Contatti") = True Then

                        dt = Dset.Tables("Contatti")
                        If dt.Rows.Count > 0 Then
                            rw1 = dt.Rows(0)

                            rsTemp.Fields("EMAIL").Value = rw1("EMAIL")
                            rsTemp.Fields("TELEFONO").Value = rw1("TELEFONO")
                            rsTemp.Fields("FAX").Value = rw1("FAX")

                        End If
                    End If

                    If VerificaTabellaImport(Dset, "StabileOrganizzazione") = True Then

                        dt = Dset.Tables("StabileOrganizzazione")
                        If dt.Rows.Count > 0 Then
                            rw1 = dt.Rows(0)

                            rsTemp.Fields("INDIRIZZOSTABILE").Value = Mid(rw1("INDIRIZZO"), 1, rsTemp.Fields("INDIRIZZOSTABILE").DefinedSize)
                            rsTemp.Fields("NUMEROCIVICOSTABILE").Value = rw1("NUMEROCIVICO")
                            rsTemp.Fields("COMUNESTABILE").Value = rw1("COMUNE")
                            rsTemp.Fields("CAPSTABILE").Value = rw1("CAP")
                            rsTemp.Fields("PROVINCIASTABILE").Value = rw1("PROVINCIA")
                            rsTemp.Fields("NAZIONESTABILE").Value = rw1("NAZIONE")
                        End If
                    End If

                    If VerificaTabellaImport(Dset, "IscrizioneREA") = True Then

                        dt = Dset.Tables("IscrizioneREA")
                        If dt.Rows.Count > 0 Then
                            rw1 = dt.Rows(0)

                            rsTemp.Fields("UFFICIOREA").Value = rw1("Ufficio")
                            rsTemp.Fields("NUMEROREA").Value = rw1("NUMEROREA")
                            rsTemp.Fields("CAPITALESOCIALE").Value = rw1("CAPITALESOCIALE")
                            rsTemp.Fields("SOCIOUNICO").Value = rw1("SOCIOUNICO")
                            rsTemp.Fields("STATOLIQUIDAZIONE").Value = rw1("STATOLIQUIDAZIONE")
                        End If
                    End If


                    rsTemp.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = ""


                    If VerificaTabellaImport(Dset, "IdFiscaleIVA") = True Then
                        dt = Dset.Tables("IdFiscaleIVA")
                        ' With a fiscal representative, row 1 of IdFiscaleIVA belongs to the
                        ' representative. It fills the RF columns of the new company.
                        If RappresentateFiscale = True Then
                            If dt.Rows.Count > 1 Then
                                rw1 = dt.Rows(1)
                                rsTemp.Fields("PARTITAIVARF").Value = rw1("IdCodice")
                                rsTemp.Fields("NAZIONERF").Value = rw1("IdPaese")
                            End If
                        End If
                    End If
                    Dim TrovatoRF As Boolean = False
                    If VerificaTabellaImport(Dset, "Anagrafica") = True Then
                        dt = Dset.Tables("Anagrafica")
                        If RappresentateFiscale = True Then
                            If dt.Rows.Count > 1 Then
                                TrovatoRF = True
                                rw1 = dt.Rows(1)
                                ' A local Resume Next lets each representative name field fail on
                                ' its own. Any of the three that ends up Null is then set to an
                                ' empty string. Err.Number is cleared and the method-wide handler
                                ' restored before continuing.
                                On Error Resume Next
                                rsTemp.Fields("RAGIONESOCIALERF").Value = rw1("denominazione")
                                rsTemp.Fields("NOMERF").Value = rw1("nome")
                                rsTemp.Fields("COGNOMERF").Value = rw1("cognome")

                                If IsDBNull(rsTemp.Fields("RAGIONESOCIALERF").Value) Then
                                    rsTemp.Fields("RAGIONESOCIALERF").Value = ""
                                End If
                                If IsDBNull(rsTemp.Fields("NOMERF").Value) Then
                                    rsTemp.Fields("NOMERF").Value = ""
                                End If
                                If IsDBNull(rsTemp.Fields("COGNOMERF").Value) Then
                                    rsTemp.Fields("COGNOMERF").Value = ""
                                End If
                                Err.Number = 0
                                On Error GoTo errore

                            End If
                        End If

                    End If


                    ' The transmitter code from IdTrasmittente is stored on the company. It is
                    ' also the key of the PROGRESSIVOINVIO counter row prepared just below.
                    rsTemp.Fields("IDCODICE").Value = idcodi
                    rsTemp.Fields("TIPONUMERAZIONE").Value = "0"

                    CONTROLLOSTRINGENULLE(rsTemp)
                    rsTemp.Update()
                    rsTemp.Close()
                    rsTemp = Nothing
                    rsTemp = New ADODB.Recordset
                    ' The counter row is keyed by the transmitter code. It is added with 0 when
                    ' missing; an existing row keeps its counter.
                    rsTemp.Open("SELECT * FROM PROGRESSIVOINVIO WHERE CODICEFISCALE='" & Replace(idcodi, "'", "''") & "'", Base, 1, 3)
                    ' Only a missing counter row is created, starting at 0. An existing row for
                    ' the same transmitter code keeps its counter untouched.
                    If rsTemp.EOF = True Then
                        rsTemp.AddNew()
                        rsTemp.Fields("CODICEFISCALE").Value = idcodi
                        rsTemp.Fields("NRPROGRESSIVOINVIO").Value = 0
                        rsTemp.Update()
                    End If
                    rsTemp.Close()
                    rsTemp = Nothing
                End If


            End If
        End If

        'Controllo se il documento esiste
        If VerificaTabellaImport(Dset, "DatiGeneraliDocumento") = True Then

            ' Duplicate check: an existing sales header ("V") of the current company with the same
            ' real date and number. The date goes through DQ in MM/dd/yyyy form, and the number
            ' has its quotes doubled.
            dt1 = Dset.Tables("DatiGeneraliDocumento")
            If dt1.Rows.Count > 0 Then
                rw1 = dt1.Rows(0)
                annoFattura = CDate(rw1("Data"))
                numerofattura = rw1("Numero")


                rsTemp = New ADODB.Recordset
                rsTemp.Open("SELECT * FROM T_DatiGenerali WHERE DATAREALE=" & DQ(CDate(annoFattura), "MM/dd/yyyy") & " AND NUMERO='" & Replace(numerofattura, "'", "''") & "' AND CodiceAz='" & CodAnaAzienda & "' AND TIPOAV='V'", Base, 1, 1)
                If rsTemp.EOF = False Then
                    ' The choice rr comes from three sources. SovraScriviTutti forces 0 (replace);
                    ' silent API mode forces 1 (import again alongside the existing one).
                    ' Otherwise FrmMessImport asks the user. Any value other than 0 and 2 falls
                    ' through like 1.
                    If SovraScriviTutti = False Then
                        If SilenteAPI = False Then
                            Dim frmper3 As New FrmMessImport

                            frmper3.Label1.Text = "Il documento nr. " & numerofattura & " del " & annoFattura & " esiste già."

                            frmper3.TopMost = True
                            frmper3.ShowDialog()
                            rr = frmper3.RestituisciRisposta
                            frmper3.Dispose()
                        Else
                            rr = 1
                        End If

                    Else
                        rr = 0
                    End If


                    Select Case rr
                        Case 0
                            ' Replace is refused when the existing document has a positive sending
                            ' number and DocumentoArchiviato reports it archived. The method then
                            ' returns True and imports nothing.
                            If IsDBNull(rsTemp.Fields("PROGRESSIVOINVIO").Value) = False Then
                                If rsTemp.Fields("PROGRESSIVOINVIO").Value > 0 Then
                                    If DocumentoArchiviato(rsTemp.Fields("PROGRESSIVOINVIO").Value) = True Then
                                        rsTemp.Close()
                                        rsTemp = Nothing
                                        System.Windows.Forms.Cursor.Current = Cursors.Default
                                        ImportaFileXml = True
                                        Exit Function
                                    End If
                                End If
                            End If
                            ' The old document is deleted through its ntestata before the new one
                            ' is written. GoTo avanti skips the Close below, which is why the
                            ' recordset is closed here first.
                            EliminaFattura(rsTemp.Fields("ntestata").Value)
                            rsTemp.Close()
                            rsTemp = Nothing
                            GoTo avanti
                        Case 1
                            'si va avanti 
                        Case 2
                            ' Choice 2 keeps the existing document and reports success without
                            ' importing the file, so its tracking row stays IMPORTATO False.
                            rsTemp.Close()
                            rsTemp = Nothing
                            System.Windows.Forms.Cursor.Current = Cursors.Default
                            ImportaFileXml = True
                            Exit Function
                    End Select
                End If
                rsTemp.Close()
                rsTemp = Nothing
            End If
        End If

avanti:
        ' Counts documents that reach the write phase, including those replacing a deleted
        ' duplicate.
        ContaFatture = ContaFatture + 1

        ' DataI and DataF track the earliest and latest document dates of the batch. A value whose
        ' year is 1980 is replaced outright. Otherwise both sides are reduced to short-date text
        ' and parsed back, so times are ignored. Example: DataI 15/03 and a document of 10/03 move
        ' DataI to 10/03; a document of 20/03 leaves it unchanged.
        If Year(DataI) = 1980 Then
            DataI = annoFattura
        Else
            If CDate(FormatDateTime(CDate(annoFattura), DateFormat.ShortDate)) < CDate(FormatDateTime(DataI, DateFormat.ShortDate)) Then
                DataI = annoFattura
            End If
        End If
        If Year(DataF) = 1980 Then
            DataF = annoFattura
        Else
            If CDate(FormatDateTime(CDate(annoFattura), DateFormat.ShortDate)) > CDate(FormatDateTime(DataF, DateFormat.ShortDate)) Then
                DataF = annoFattura
            End If
        End If

        ' Destination code, PEC address and the file's ProgressivoInvio are read here. If
        ' ProgressivoInvio cannot be converted to Long, the handler skips the assignment and
        ' ProgInvio stays 0. ProgInvio 0 later triggers numbering from the counter table.
        If VerificaTabellaImport(Dset, "DatiTrasmissione") = True Then


            dt = Dset.Tables("DatiTrasmissione")
            If dt.Rows.Count > 0 Then
                rw2 = dt.Rows(0)
                CODICEDEST = rw2("CodiceDestinatario")
                EmailPec = rw2("PECDestinatario")
                ProgInvio = rw2("ProgressivoInvio")
            End If
        End If


        piva = RestituisciPIVACess(NomeFileXml)

        ' The buyer's tax code is row 1 of DatiAnagrafici, or row 2 when a fiscal representative
        ' occupies row 1. The issuer is always row 0.
        If RappresentateFiscale = False Then
            If VerificaTabellaImport(Dset, "DatiAnagrafici") = True Then
                dt = Dset.Tables("DatiAnagrafici")
                If dt.Rows.Count > 1 Then
                    rw1 = dt.Rows(1)

                    crr = rw1("CodiceFiscale")

                End If

            End If
        Else
            If VerificaTabellaImport(Dset, "DatiAnagrafici") = True Then
                dt = Dset.Tables("DatiAnagrafici")
                If dt.Rows.Count > 2 Then
                    rw1 = dt.Rows(2)

                    crr = rw1("CodiceFiscale")

                End If

            End If


        End If

        CCOART = ""
        TIPOCC = 100

        ' The revenue account and deductibility code are inherited. For ENTERPRISE they come from
        ' clsRaccordoGestionali with TIPOCC fixed at 100. Otherwise they come from the newest
        ' earlier document (highest NTESTATA) of the same buyer VAT number and tax code in the
        ' current company. With no earlier document, CCOART stays empty and TIPOCC stays 100.
        Select Case PROGRAMMADIORIGINE
            Case "ENTERPRISE"
                Dim raccordoG As New clsRaccordoGestionali.RaccordoGestionali
                CCOART = raccordoG.ContoRicavoClienteEnterprise(piva, crr)
                TIPOCC = 100
                Msg = raccordoG.DescrizioneContoEnterprise(CCOART)
                raccordoG = Nothing
            Case Else
                Dim NRTESTATAAPPOGGIO As Long = 0
                rsTemp = New ADODB.Recordset
                rsTemp.Open("SELECT TOP 1 T_DatiGenerali.CONTO, T_DatiGenerali.NTESTATA FROM T_DatiGenerali INNER JOIN T_Cessionario ON (T_DatiGenerali.CODICEAZ = T_Cessionario.CODICEAZ) AND (T_DatiGenerali.NTESTATA = T_Cessionario.NTESTATA) WHERE T_Cessionario.CODICEFISCALE='" & Replace(crr, "'", "''") & "' AND T_Cessionario.PARTITAIVA='" & Replace(piva, "'", "''") & "' AND T_Cessionario.CodiceAz='" & CodAnaAzienda & "' ORDER BY T_Cessionario.NTESTATA DESC", Base, 1, 1)
                If rsTemp.EOF = False Then
                    If IsDBNull(rsTemp.Fields("CONTO").Value) = False Then
                        CCOART = rsTemp.Fields("CONTO").Value
                    End If
                    If IsDBNull(rsTemp.Fields("CONTO").Value) = False Then
                        CCOART = rsTemp.Fields("CONTO").Value
                    End If
                    NRTESTATAAPPOGGIO = rsTemp.Fields("NTESTATA").Value
                End If
                rsTemp.Close()
                rsTemp = Nothing

                ' The account description is taken from the earlier document's detail lines. With
                ' no ORDER BY, it is whichever R_DATIBENISERVIZI row the recordset returns first,
                ' and it is left as is when that value is Null.
                If NRTESTATAAPPOGGIO > 0 Then

                    rsTemp = New ADODB.Recordset
                    rsTemp.Open("SELECT * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & NRTESTATAAPPOGGIO & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 1)
                    If rsTemp.EOF = False Then
                        If IsDBNull(rsTemp.Fields("CONTODESCRIZIONE").Value) = False Then
                            Msg = rsTemp.Fields("CONTODESCRIZIONE").Value
                        End If
                    End If
                    rsTemp.Close()
                    rsTemp = Nothing

                End If


                rsTemp = New ADODB.Recordset
                ' DETRAIBILE is taken from the newest summary row of the same buyer. The join,
                ' filters and ordering match the account lookup above, so both normally come from
                ' the same earlier document.
                rsTemp.Open("SELECT TOP 1 R_DATIRIEPILOGO.DETRAIBILE FROM R_DATIRIEPILOGO INNER JOIN T_Cessionario ON (R_DATIRIEPILOGO.CODICEAZ = T_Cessionario.CODICEAZ) AND (R_DATIRIEPILOGO.NTESTATA = T_Cessionario.NTESTATA) WHERE T_Cessionario.CODICEFISCALE='" & Replace(crr, "'", "''") & "' AND T_Cessionario.PARTITAIVA='" & Replace(piva, "'", "''") & "' AND T_Cessionario.CodiceAz='" & CodAnaAzienda & "' ORDER BY T_Cessionario.NTESTATA DESC", Base, 1, 1)
                If rsTemp.EOF = False Then

                    If IsDBNull(rsTemp.Fields("DETRAIBILE").Value) = False Then
                        TIPOCC = rsTemp.Fields("DETRAIBILE").Value
                    End If
                End If
                rsTemp.Close()
                rsTemp = Nothing
        End Select

        If VerificaTabellaImport(Dset, "DatiGeneraliDocumento") = True Then
            dt1 = Dset.Tables("DatiGeneraliDocumento")
            If dt1.Rows.Count > 0 Then
                rw1 = dt1.Rows(0)
                ' For the listed document types the import is handled as a self-invoice. The VAT
                ' number and tax code written as counterparty are replaced with row 0 of
                ' IdFiscaleIVA and DatiAnagrafici, the first party in the document, overriding the
                ' buyer values chosen above.
                Select Case rw1("TipoDocumento")
                    Case "TD16", "TD17", "TD18", "TD19", "TD20", "TD22", "TD23", "TD28", "TD29"
                        Autofattura = True
                        If VerificaTabellaImport(Dset, "IdFiscaleIVA") = True Then
                            dt = Dset.Tables("IdFiscaleIVA")
                            rw1 = dt.Rows(0)
                            piva = ""
                            piva = rw1("IdCodice")
                        End If
                        If VerificaTabellaImport(Dset, "DatiAnagrafici") = True Then
                            dt = Dset.Tables("DatiAnagrafici")
                            rw1 = dt.Rows(0)
                            crr = ""
                            crr = rw1("CodiceFiscale")
                        End If
                End Select
            End If
        End If
        ' NumeraTestata assigns the new document key. Every row written from here on carries this
        ' NRTESTATA together with CodAnaAzienda.
        Dim NRTESTATA As Long

        Dim Semplificata2 As clsSemplificataFSM10.clsFatturaSemplificata
        If Autofattura = False Then
            rsTemp = New ADODB.Recordset
            ' The filter only serves to get an updatable recordset on T_CESSIONARIO; the
            ' counterparty row is added with AddNew whatever the filter returns.
            rsTemp.Open("SELECT * FROM T_CESSIONARIO WHERE NTESTATA=-2", Base, 1, 3)
            rsTemp.AddNew()


            NRTESTATA = NumeraTestata()
            rsTemp.Fields("NTESTATA").Value = NRTESTATA
            rsTemp.Fields("CODICEAZ").Value = CodAnaAzienda
            rsTemp.Fields("PROGRESSIVOINVIO").Value = 0
            rsTemp.Fields("INVIATO").Value = False


            rsTemp.Fields("TITOLO").Value = ""
            ' The counterparty name comes from Anagrafica row 1, or row 2 with a fiscal
            ' representative. It falls back to "Cognome Nome" when Denominazione is empty.
            ' Example: Cognome "X" and Nome "Y" store "X Y", cut to the column size.
            If VerificaTabellaImport(Dset, "Anagrafica") = True Then

                dt = Dset.Tables("Anagrafica")
                If RappresentateFiscale = False Then
                    If dt.Rows.Count > 1 Then
                        rw1 = dt.Rows(1)
                        rsTemp.Fields("RAGIONESOCIALE").Value = Mid(rw1("Denominazione"), 1, rsTemp.Fields("RAGIONESOCIALE").DefinedSize)
                        If Len(rsTemp.Fields("RAGIONESOCIALE").Value) = 0 Then
                            rsTemp.Fields("RAGIONESOCIALE").Value = Mid(rw1("Cognome") & " " & rw1("Nome"), 1, rsTemp.Fields("RAGIONESOCIALE").DefinedSize)
                        End If

                    End If
                Else
                    If dt.Rows.Count > 2 Then
                        rw1 = dt.Rows(2)
                        rsTemp.Fields("RAGIONESOCIALE").Value = Mid(rw1("Denominazione"), 1, rsTemp.Fields("RAGIONESOCIALE").DefinedSize)
                        If Len(rsTemp.Fields("RAGIONESOCIALE").Value) = 0 Then
                            rsTemp.Fields("RAGIONESOCIALE").Value = Mid(rw1("Cognome") & " " & rw1("Nome"), 1, rsTemp.Fields("RAGIONESOCIALE").DefinedSize)
                        End If

                    End If
                End If

            End If

            rsTemp.Fields("CODEORI").Value = ""
            rsTemp.Fields("NOME").Value = ""
            rsTemp.Fields("COGNOME").Value = ""
            rsTemp.Fields("PARTITAIVA").Value = piva
            rsTemp.Fields("CODICEFISCALE").Value = crr
            If VerificaTabellaImport(Dset, "Sede") = True Then


                dt = Dset.Tables("Sede")
                ' The counterparty address always comes from Sede row 1, whether or not
                ' RappresentateFiscale is set, unlike the name and codes above.
                If dt.Rows.Count > 1 Then
                    rw1 = dt.Rows(1)

                    rsTemp.Fields("INDIRIZZO").Value = Mid(rw1("Indirizzo"), 1, rsTemp.Fields("INDIRIZZO").DefinedSize)
                    rsTemp.Fields("NUMEROCIVICO").Value = Mid(rw1("NUMEROCIVICO"), 1, rsTemp.Fields("NUMEROCIVICO").DefinedSize)
                    rsTemp.Fields("COMUNE").Value = rw1("COMUNE")
                    rsTemp.Fields("CAP").Value = Mid(rw1("CAP"), 1, rsTemp.Fields("CAP").DefinedSize)
                    rsTemp.Fields("PROVINCIA").Value = rw1("PROVINCIA")
                    rsTemp.Fields("NAZIONE").Value = rw1("NAZIONE")

                End If
            End If

            ' The third-party issuer columns are blanked first. If the positional rows below are
            ' missing, or a column read fails and the handler skips it, the row still saves with
            ' empty strings.
            rsTemp.Fields("TITOLOSE").Value = ""
            rsTemp.Fields("RAGIONESOCIALESE").Value = ""
            rsTemp.Fields("NOMESE").Value = ""
            rsTemp.Fields("COGNOMESE").Value = ""
            rsTemp.Fields("CODEORISE").Value = ""
            rsTemp.Fields("PARTITAIVASE").Value = ""
            rsTemp.Fields("NAZIONESE").Value = ""
            rsTemp.Fields("CODICEFISCALESE").Value = ""
            rsTemp.Fields("tiposogg").Value = ""

            If VerificaTabellaImport(Dset, "Anagrafica") = True Then
                If RappresentateFiscale = False Then

                    dt = Dset.Tables("Anagrafica")
                    ' The third-party issuer is expected at Anagrafica row 2, or row 3 with a
                    ' fiscal representative. IdFiscaleIVA and DatiAnagrafici below use the same
                    ' positions, so the indexes have to be changed together.
                    If dt.Rows.Count > 2 Then
                        rw1 = dt.Rows(2)
                        rsTemp.Fields("TITOLOSE").Value = rw1("Titolo")

                        rsTemp.Fields("RAGIONESOCIALESE").Value = rw1("Denominazione")
                        rsTemp.Fields("NOMESE").Value = rw1("Nome")
                        rsTemp.Fields("COGNOMESE").Value = rw1("Cognome")
                        rsTemp.Fields("CODEORISE").Value = rw1("CodEORI")


                    End If
                Else
                    dt = Dset.Tables("Anagrafica")
                    If dt.Rows.Count > 3 Then
                        rw1 = dt.Rows(3)
                        rsTemp.Fields("TITOLOSE").Value = rw1("Titolo")

                        rsTemp.Fields("RAGIONESOCIALESE").Value = rw1("Denominazione")
                        rsTemp.Fields("NOMESE").Value = rw1("Nome")
                        rsTemp.Fields("COGNOMESE").Value = rw1("Cognome")
                        rsTemp.Fields("CODEORISE").Value = rw1("CodEORI")

                    End If

                End If
            End If
            If RappresentateFiscale = False Then
                If VerificaTabellaImport(Dset, "IdFiscaleIVA") = True Then


                    dt = Dset.Tables("IdFiscaleIVA")
                    If dt.Rows.Count > 2 Then
                        rw1 = dt.Rows(2)
                        rsTemp.Fields("PARTITAIVASE").Value = rw1("IdCodice")
                        rsTemp.Fields("NAZIONESE").Value = rw1("IdPaese")

                    End If
                End If
            Else
                If VerificaTabellaImport(Dset, "IdFiscaleIVA") = True Then


                    dt = Dset.Tables("IdFiscaleIVA")
                    If dt.Rows.Count > 3 Then
                        rw1 = dt.Rows(3)
                        rsTemp.Fields("PARTITAIVASE").Value = rw1("IdCodice")
                        rsTemp.Fields("NAZIONESE").Value = rw1("IdPaese")

                    End If
                End If
            End If
            If RappresentateFiscale = False Then
                If VerificaTabellaImport(Dset, "DatiAnagrafici") = True Then


                    dt = Dset.Tables("DatiAnagrafici")
                    If dt.Rows.Count > 2 Then
                        rw1 = dt.Rows(2)

                        rsTemp.Fields("CODICEFISCALESE").Value = rw1("CodiceFiscale")

                    End If
                End If
            Else
                If VerificaTabellaImport(Dset, "DatiAnagrafici") = True Then


                    dt = Dset.Tables("DatiAnagrafici")
                    If dt.Rows.Count > 3 Then
                        rw1 = dt.Rows(3)

                        rsTemp.Fields("CODICEFISCALESE").Value = rw1("CodiceFiscale")

                    End If
                End If

            End If

            If VerificaTabellaImport(Dset, "FatturaElettronicaHeader") = True Then


                dt = Dset.Tables("FatturaElettronicaHeader")
                If dt.Rows.Count > 0 Then
                    rw1 = dt.Rows(0)
                    ' SoggettoEmittente from the header is stored as tiposogg. When the header has
                    ' no such element, the column keeps the empty string set above.
                    rsTemp.Fields("tiposogg").Value = rw1("SoggettoEmittente")


                End If
            End If


            ' Only the first 7 characters of the destination code are kept. Example: an
            ' 8-character code loses its last character.
            If Len(CODICEDEST) > 7 Then
                CODICEDEST = Mid(CODICEDEST, 1, 7)
            End If

            rsTemp.Fields("CODICEDESTINATARIOPA").Value = CODICEDEST
            rsTemp.Fields("PEC").Value = EmailPec

            rsTemp.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = ""

            ' RiferimentoAmministrazione is read from the first CedentePrestatore row and replaces
            ' the empty default.
            If VerificaTabellaImport(Dset, "CedentePrestatore") = True Then

                dt = Dset.Tables("CedentePrestatore")
                If dt.Rows.Count > 0 Then
                    rw1 = dt.Rows(0)
                    rsTemp.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = rw1("RiferimentoAmministrazione")
                End If
            End If

            'RIFERIMENTOAMMINISTRAZIONE

            'Stabile organizzazione

            rsTemp.Fields("INDIRIZZOSTABILE").Value = ""
            ' The Stabile Organizzazione and representative columns are cleared here and filled
            ' below only from the typed buyer object. Standard invoices use that object;
            ' simplified ones have none.
            rsTemp.Fields("NUMEROCIVICOSTABILE").Value = ""
            rsTemp.Fields("CAPSTABILE").Value = ""
            rsTemp.Fields("COMUNESTABILE").Value = ""
            rsTemp.Fields("PROVINCIASTABILE").Value = ""
            rsTemp.Fields("NAZIONESTABILE").Value = ""

            rsTemp.Fields("NAZIONERF").Value = ""
            rsTemp.Fields("PARTITAIVARF").Value = ""

            If Semplificata = False Then

                If CessionarioComm.StabileOrganizzazione IsNot Nothing Then
                    rsTemp.Fields("INDIRIZZOSTABILE").Value = CessionarioComm.StabileOrganizzazione.Indirizzo
                    rsTemp.Fields("NUMEROCIVICOSTABILE").Value = CessionarioComm.StabileOrganizzazione.NumeroCivico
                    rsTemp.Fields("CAPSTABILE").Value = CessionarioComm.StabileOrganizzazione.CAP
                    rsTemp.Fields("COMUNESTABILE").Value = CessionarioComm.StabileOrganizzazione.Comune
                    rsTemp.Fields("PROVINCIASTABILE").Value = CessionarioComm.StabileOrganizzazione.Provincia
                    rsTemp.Fields("NAZIONESTABILE").Value = CessionarioComm.StabileOrganizzazione.Nazione

                End If
            End If

            'Rappresentante FiscaleType

            rsTemp.Fields("RAGIONESOCIALERF").Value = ""
            rsTemp.Fields("NOMERF").Value = ""
            rsTemp.Fields("COGNOMERF").Value = ""

            If Semplificata = False Then


                ' The first element name in the representative's choice array decides the layout.
                ' With "Denominazione", Items(0) is the company name; otherwise Items(0) and
                ' Items(1) are stored as first name and surname, in that order.
                If CessionarioComm.RappresentanteFiscale IsNot Nothing Then
                    If CessionarioComm.RappresentanteFiscale.ItemsElementName(0).ToString = "Denominazione" Then
                        rsTemp.Fields("RAGIONESOCIALERF").Value = CessionarioComm.RappresentanteFiscale.Items(0).ToString
                    Else
                        rsTemp.Fields("NOMERF").Value = CessionarioComm.RappresentanteFiscale.Items(0).ToString
                        rsTemp.Fields("COGNOMERF").Value = CessionarioComm.RappresentanteFiscale.Items(1).ToString
                    End If
                    rsTemp.Fields("NAZIONERF").Value = CessionarioComm.RappresentanteFiscale.IdFiscaleIVA.IdPaese
                    rsTemp.Fields("PARTITAIVARF").Value = CessionarioComm.RappresentanteFiscale.IdFiscaleIVA.IdCodice

                End If
            Else
                ' Simplified invoices read the representative from the personalized temp copy
                ' NomeFileOK, not from the source file.
                Semplificata2 = New clsSemplificataFSM10.clsFatturaSemplificata
                If Semplificata2.RappresentanteFiscaleItemsElementName0(NomeFileOK) = "Denominazione" Then
                    rsTemp.Fields("RAGIONESOCIALERF").Value = Semplificata2.RagioneSocaileFR(NomeFileOK)
                Else
                    rsTemp.Fields("NOMERF").Value = Semplificata2.NOMERF(NomeFileOK)
                    rsTemp.Fields("COGNOMERF").Value = Semplificata2.COGNOMERF(NomeFileOK)
                End If
                Semplificata2 = Nothing

            End If

            ' CONTROLLOSTRINGENULLE runs on the recordset before each Update in this method, both
            ' for header rows and detail rows.
            CONTROLLOSTRINGENULLE(rsTemp)

            rsTemp.Update()
            rsTemp.Close()
            rsTemp = Nothing
        Else
            rsTemp = New ADODB.Recordset
            rsTemp.Open("SELECT * FROM T_CESSIONARIO WHERE NTESTATA=-2", Base, 1, 3)
            ' The self-invoice branch builds the counterparty row the other way round. Name, codes
            ' and address come from row 0 of the DataSet, and the Stabile Organizzazione from the
            ' typed issuer object.
            rsTemp.AddNew()


            NRTESTATA = NumeraTestata()
            rsTemp.Fields("NTESTATA").Value = NRTESTATA
            rsTemp.Fields("CODICEAZ").Value = CodAnaAzienda
            rsTemp.Fields("PROGRESSIVOINVIO").Value = 0
            rsTemp.Fields("INVIATO").Value = False


            rsTemp.Fields("TITOLO").Value = ""
            If VerificaTabellaImport(Dset, "Anagrafica") = True Then


                dt = Dset.Tables("Anagrafica")
                If dt.Rows.Count > 0 Then
                    rw1 = dt.Rows(0)
                    rsTemp.Fields("RAGIONESOCIALE").Value = Mid(rw1("Denominazione"), 1, rsTemp.Fields("RAGIONESOCIALE").DefinedSize)
                    If Len(rsTemp.Fields("RAGIONESOCIALE").Value) = 0 Then
                        rsTemp.Fields("RAGIONESOCIALE").Value = Mid(rw1("Cognome") & " " & rw1("Nome"), 1, rsTemp.Fields("RAGIONESOCIALE").DefinedSize)
                    End If


                End If
            End If
            rsTemp.Fields("CODEORI").Value = ""
            rsTemp.Fields("NOME").Value = ""
            rsTemp.Fields("COGNOME").Value = ""
            rsTemp.Fields("PARTITAIVA").Value = piva
            rsTemp.Fields("CODICEFISCALE").Value = crr
            If VerificaTabellaImport(Dset, "Sede") = True Then


                dt = Dset.Tables("Sede")
                If dt.Rows.Count > 0 Then
                    rw1 = dt.Rows(0)

                    rsTemp.Fields("INDIRIZZO").Value = Mid(rw1("Indirizzo"), 1, rsTemp.Fields("INDIRIZZO").DefinedSize)
                    rsTemp.Fields("NUMEROCIVICO").Value = Mid(rw1("NUMEROCIVICO"), 1, rsTemp.Fields("NUMEROCIVICO").DefinedSize)
                    rsTemp.Fields("COMUNE").Value = rw1("COMUNE")
                    rsTemp.Fields("CAP").Value = Mid(rw1("CAP"), 1, rsTemp.Fields("CAP").DefinedSize)
                    rsTemp.Fields("PROVINCIA").Value = rw1("PROVINCIA")
                    rsTemp.Fields("NAZIONE").Value = rw1("NAZIONE")

                End If
            End If

            rsTemp.Fields("TITOLOSE").Value = ""
            rsTemp.Fields("RAGIONESOCIALESE").Value = ""
            rsTemp.Fields("NOMESE").Value = ""
            rsTemp.Fields("COGNOMESE").Value = ""
            rsTemp.Fields("CODEORISE").Value = ""
            rsTemp.Fields("PARTITAIVASE").Value = ""
            rsTemp.Fields("NAZIONESE").Value = ""
            rsTemp.Fields("CODICEFISCALESE").Value = ""
            rsTemp.Fields("tiposogg").Value = ""
            ' The third-party issuer comes from the typed object instead of DataSet positions. The
            ' same Denominazione-or-Nome/Cognome choice is used as for the representative.
            If TERZOIntermidiario IsNot Nothing Then
                rsTemp.Fields("TITOLOSE").Value = TERZOIntermidiario.DatiAnagrafici.Anagrafica.Titolo
                If TERZOIntermidiario.DatiAnagrafici.Anagrafica.ItemsElementName(0).ToString = "Denominazione" Then
                    rsTemp.Fields("RAGIONESOCIALESE").Value = TERZOIntermidiario.DatiAnagrafici.Anagrafica.Items(0).ToString
                Else
                    rsTemp.Fields("NOMESE").Value = TERZOIntermidiario.DatiAnagrafici.Anagrafica.Items(0).ToString
                    rsTemp.Fields("COGNOMESE").Value = TERZOIntermidiario.DatiAnagrafici.Anagrafica.Items(1).ToString
                End If
                rsTemp.Fields("CODEORISE").Value = TERZOIntermidiario.DatiAnagrafici.Anagrafica.CodEORI
                rsTemp.Fields("PARTITAIVASE").Value = TERZOIntermidiario.DatiAnagrafici.IdFiscaleIVA.IdCodice
                rsTemp.Fields("NAZIONESE").Value = TERZOIntermidiario.DatiAnagrafici.IdFiscaleIVA.IdPaese
                rsTemp.Fields("CODICEFISCALESE").Value = TERZOIntermidiario.DatiAnagrafici.CodiceFiscale

            End If

            If VerificaTabellaImport(Dset, "FatturaElettronicaHeader") = True Then


                dt = Dset.Tables("FatturaElettronicaHeader")
                If dt.Rows.Count > 0 Then
                    rw1 = dt.Rows(0)
                    rsTemp.Fields("tiposogg").Value = rw1("SoggettoEmittente")

                End If
            End If


            If Len(CODICEDEST) > 7 Then
                CODICEDEST = Mid(CODICEDEST, 1, 7)
            End If

            rsTemp.Fields("CODICEDESTINATARIOPA").Value = CODICEDEST
            rsTemp.Fields("PEC").Value = EmailPec

            rsTemp.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = ""

            If VerificaTabellaImport(Dset, "CedentePrestatore") = True Then

                dt = Dset.Tables("CedentePrestatore")
                If dt.Rows.Count > 0 Then
                    rw1 = dt.Rows(0)
                    rsTemp.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = rw1("RiferimentoAmministrazione")
                End If
            End If

            rsTemp.Fields("INDIRIZZOSTABILE").Value = ""
            rsTemp.Fields("NUMEROCIVICOSTABILE").Value = ""
            rsTemp.Fields("CAPSTABILE").Value = ""
            rsTemp.Fields("COMUNESTABILE").Value = ""
            rsTemp.Fields("PROVINCIASTABILE").Value = ""
            rsTemp.Fields("NAZIONESTABILE").Value = ""

            rsTemp.Fields("NAZIONERF").Value = ""
            rsTemp.Fields("PARTITAIVARF").Value = ""

            If CedentePrest.StabileOrganizzazione IsNot Nothing Then
                rsTemp.Fields("INDIRIZZOSTABILE").Value = CedentePrest.StabileOrganizzazione.Indirizzo
                rsTemp.Fields("NUMEROCIVICOSTABILE").Value = CedentePrest.StabileOrganizzazione.NumeroCivico
                rsTemp.Fields("CAPSTABILE").Value = CedentePrest.StabileOrganizzazione.CAP
                rsTemp.Fields("COMUNESTABILE").Value = CedentePrest.StabileOrganizzazione.Comune
                rsTemp.Fields("PROVINCIASTABILE").Value = CedentePrest.StabileOrganizzazione.Provincia
                rsTemp.Fields("NAZIONESTABILE").Value = CedentePrest.StabileOrganizzazione.Nazione

            End If

            rsTemp.Fields("RAGIONESOCIALERF").Value = ""
            rsTemp.Fields("NOMERF").Value = ""
            rsTemp.Fields("COGNOMERF").Value = ""

            ' The fiscal representative is parsed from the file again here, and replaces the
            ' blanks just set when it is present.
            Dim Rapp As RappresentanteFiscaleType = OPARappresentanteFiscale(NomeFileXml)

            If Rapp IsNot Nothing Then
                rsTemp.Fields("PARTITAIVARF").Value = Rapp.DatiAnagrafici.IdFiscaleIVA.IdCodice
                rsTemp.Fields("NAZIONERF").Value = Rapp.DatiAnagrafici.IdFiscaleIVA.IdPaese
                rsTemp.Fields("RAGIONESOCIALERF").Value = ""
                rsTemp.Fields("NOMERF").Value = ""
                rsTemp.Fields("COGNOMERF").Value = ""

                If Rapp.DatiAnagrafici.Anagrafica.ItemsElementName(0).ToString = "Denominazione" Then
                    rsTemp.Fields("RAGIONESOCIALERF").Value = Rapp.DatiAnagrafici.Anagrafica.Items(0).ToString
                Else
                    rsTemp.Fields("NOMERF").Value = Rapp.DatiAnagrafici.Anagrafica.Items(0).ToString
                    rsTemp.Fields("COGNOMERF").Value = Rapp.DatiAnagrafici.Anagrafica.Items(1).ToString
                End If

            End If



            CONTROLLOSTRINGENULLE(rsTemp)

            rsTemp.Update()
            rsTemp.Close()
            rsTemp = Nothing
        End If


        rsTemp = New ADODB.Recordset
        ' Header row of the new document, stored as a sale (TIPOAV "V"). The optional text columns
        ' get empty strings first, so a field the XML lacks is saved as empty text.
        rsTemp.Open("SELECT * FROM T_DatiGenerali WHERE NTESTATA=" & NRTESTATA & " AND CodiceAz='" & CodAnaAzienda & "'", Base, 1, 3)
        rsTemp.AddNew()
        rsTemp.Fields("TIPOAV").Value = "V"


        rsTemp.Fields("NTESTATA").Value = NRTESTATA
        rsTemp.Fields("CODICEAZ").Value = CodAnaAzienda
        rsTemp.Fields("PROGRESSIVOINVIO").Value = 0
        rsTemp.Fields("ERRORI").Value = 0
        rsTemp.Fields("LETTO").Value = False


        rsTemp.Fields("IMPORTOBOLLO").Value = ""
        rsTemp.Fields("TIPORITENUTA").Value = ""
        rsTemp.Fields("IMPORTORITENUTA").Value = ""
        rsTemp.Fields("ALIQUOTARITENUTA").Value = ""
        rsTemp.Fields("CAUSALEPAGAMENTO").Value = ""
        rsTemp.Fields("NUMEROBOLLO").Value = ""
        rsTemp.Fields("IMPORTOTOTALEDOCUMENTO").Value = ""
        rsTemp.Fields("ARROTONDAMENTO").Value = ""
        rsTemp.Fields("CAUSALE").Value = ""
        rsTemp.Fields("ART73").Value = ""
        rsTemp.Fields("NUMEROFATTURAPRINCIPALE").Value = ""
        rsTemp.Fields("DATAFATTURAPRINCIPALE").Value = ""
        rsTemp.Fields("NORMADIRIFERIMENTO").Value = ""
        rsTemp.Fields("RIFERIMENTOFASE1").Value = ""
        rsTemp.Fields("RIFERIMENTOFASE2").Value = ""
        rsTemp.Fields("RIFERIMENTOFASE3").Value = ""
        rsTemp.Fields("RIFERIMENTOFASE4").Value = ""
        rsTemp.Fields("RIFERIMENTOFASE5").Value = ""
        rsTemp.Fields("RIFERIMENTOFASE6").Value = ""
        rsTemp.Fields("VEICOLODATA").Value = ""
        rsTemp.Fields("VEICOLOTOTALEPERCORSO").Value = ""
        ' The inherited account and deductibility code are stored on the header. CCOART is also
        ' copied onto every detail line below.
        rsTemp.Fields("conto").Value = CCOART
        rsTemp.Fields("DETRAIBILE").Value = TIPOCC


        If VerificaTabellaImport(Dset, "FatturaPrincipale") = True Then
            dt1 = Dset.Tables("FatturaPrincipale")
            If dt1.Rows.Count > 0 Then
                rw1 = dt1.Rows(0)

                rsTemp.Fields("NUMEROFATTURAPRINCIPALE").Value = rw1("NUMEROFATTURAPRINCIPALE")
                ' The main invoice date is converted with CDate. If the value fails conversion,
                ' the handler skips it and the field keeps its empty default.
                rsTemp.Fields("DATAFATTURAPRINCIPALE").Value = CDate(rw1("DATAFATTURAPRINCIPALE"))

            End If
        End If

        If VerificaTabellaImport(Dset, "DatiGeneraliDocumento") = True Then


            dt1 = Dset.Tables("DatiGeneraliDocumento")
            If dt1.Rows.Count > 0 Then
                rw1 = dt1.Rows(0)
                rsTemp.Fields("TIPODOC").Value = rw1("TipoDocumento")
                rsTemp.Fields("DIVISA").Value = rw1("Divisa")
                rsTemp.Fields("DATA").Value = CDate(rw1("Data"))
                rsTemp.Fields("DATAREALE").Value = CDate(rw1("Data"))
                ' The reception date is the document date reduced to its date part through a
                ' short-date round trip, not the DATARICEZIONE argument.
                rsTemp.Fields("DATARICEZIONE").Value = CDate(FormatDateTime(CDate(rsTemp.Fields("DATAREALE").Value), DateFormat.ShortDate))
                rsTemp.Fields("NUMERO").Value = rw1("Numero")
                rsTemp.Fields("IMPORTOTOTALEDOCUMENTO").Value = Mid(rw1("IMPORTOTOTALEDOCUMENTO"), 1, rsTemp.Fields("IMPORTOTOTALEDOCUMENTO").DefinedSize)
                rsTemp.Fields("ARROTONDAMENTO").Value = rw1("ARROTONDAMENTO")
                ' The reason text is cut to 200 characters before LeggiCauisali receives the open
                ' recordset together with the file.
                rsTemp.Fields("CAUSALE").Value = Mid(rw1("CAUSALE"), 1, 200)
                LeggiCauisali(rsTemp, NomeFileXml)
                rsTemp.Fields("ART73").Value = rw1("ART73")

            End If
        End If

        ' The first withholding row fills the header fields. Any further rows go to R_DatiRitenuta
        ' with NRIGO equal to their DataSet index. Example: three DatiRitenuta rows give the
        ' header plus R_DatiRitenuta rows numbered 1 and 2.
        If VerificaTabellaImport(Dset, "DatiRitenuta") = True Then

            dt1 = Dset.Tables("DatiRitenuta")
            If dt1.Rows.Count > 0 Then
                rw1 = dt1.Rows(0)


                rsTemp.Fields("TIPORITENUTA").Value = rw1("TipoRitenuta")
                rsTemp.Fields("IMPORTORITENUTA").Value = rw1("IMPORTORITENUTA")
                rsTemp.Fields("ALIQUOTARITENUTA").Value = rw1("ALIQUOTARITENUTA")
                rsTemp.Fields("CAUSALEPAGAMENTO").Value = rw1("CAUSALEPAGAMENTO")

            End If
            If dt1.Rows.Count > 1 Then
                rsTempN = New ADODB.Recordset
                rsTempN.Open("SELECT * FROM R_DatiRitenuta WHERE NTESTATA=" & NRTESTATA & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 3)
                For i = 1 To dt1.Rows.Count - 1
                    rw1 = dt1.Rows(i)
                    rsTempN.AddNew()
                    rsTempN.Fields("CODICEAZ").Value = CodAnaAzienda
                    rsTempN.Fields("NTestata").Value = NRTESTATA
                    rsTempN.Fields("NRIGO").Value = i
                    rsTempN.Fields("TIPORITENUTA").Value = rw1("TipoRitenuta")
                    rsTempN.Fields("IMPORTORITENUTA").Value = rw1("IMPORTORITENUTA")
                    rsTempN.Fields("ALIQUOTARITENUTA").Value = rw1("ALIQUOTARITENUTA")
                    rsTempN.Fields("CAUSALEPAGAMENTO").Value = rw1("CAUSALEPAGAMENTO")
                    CONTROLLOSTRINGENULLE(rsTempN)
                    rsTempN.Update()
                Next
                rsTempN.Close()
                rsTempN = Nothing
            End If
        End If

        If VerificaTabellaImport(Dset, "DatiBollo") = True Then


            dt1 = Dset.Tables("DatiBollo")
            If dt1.Rows.Count > 0 Then
                rw1 = dt1.Rows(0)

                rsTemp.Fields("IMPORTOBOLLO").Value = rw1("IMPORTOBOLLO")
                rsTemp.Fields("NUMEROBOLLO").Value = rw1("BolloVirtuale")

            End If

        End If

        If VerificaTabellaImport(Dset, "DatiSAL") = True Then

            dt1 = Dset.Tables("DatiSAL")
            If dt1.Rows.Count > 0 Then
                ' Up to six DatiSAL rows fill RIFERIMENTOFASE1 to RIFERIMENTOFASE6 in order, and
                ' any further rows are ignored. Example: eight rows fill the six fields from rows
                ' 0 to 5.
                For i = 1 To Math.Min(6, dt1.Rows.Count)
                    rw1 = dt1.Rows(i - 1)

                    rsTemp.Fields("RIFERIMENTOFASE" & i.ToString).Value = rw1("RiferimentoFase")
                Next
            End If
        End If

        If VerificaTabellaImport(Dset, "DatiVeicoli") = True Then

            dt1 = Dset.Tables("DatiVeicoli")
            If dt1.Rows.Count > 0 Then
                rw1 = dt1.Rows(0)

                rsTemp.Fields("VEICOLODATA").Value = rw1("Data")
                rsTemp.Fields("VEICOLOTOTALEPERCORSO").Value = rw1("TotalePercorso")

            End If
        End If


        ' The header is saved before the detail tables, which are each opened by the same
        ' NRTESTATA and CodAnaAzienda.
        CONTROLLOSTRINGENULLE(rsTemp)
        rsTemp.Update()
        rsTemp.Close()
        rsTemp = Nothing
        rsTemp = New ADODB.Recordset
        ' Line rows are added without setting NRIGO. The discount, other-data and article lookups
        ' below read NRIGO back from these stored rows, by NUMEROLINEA.
        rsTemp.Open("SELECT * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & NRTESTATA & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 3)

        If VerificaTabellaImport(Dset, "DettaglioLinee") = True Then


            dt = Dset.Tables("DettaglioLinee")
            For i = 0 To dt.Rows.Count - 1
                rw1 = dt.Rows(i)
                rsTemp.AddNew()
                rsTemp.Fields("NTESTATA").Value = NRTESTATA
                rsTemp.Fields("codiceaz").Value = CodAnaAzienda
                rsTemp.Fields("NUMEROLINEA").Value = Trim(rw1("NumeroLinea"))
                rsTemp.Fields("DESCRIZIONE").Value = Mid(rw1("Descrizione"), 1, rsTemp.Fields("DESCRIZIONE").DefinedSize)
                ' An overlong description is cut to the column size, and the warning flag is set.
                ' Example: a 1200-character description in a 1000-character column stores 1000
                ' characters and sets len2 to 1000 for the closing message.
                If Len(rw1("Descrizione")) > rsTemp.Fields("DESCRIZIONE").DefinedSize Then
                    len2 = rsTemp.Fields("DESCRIZIONE").DefinedSize
                    Trovato = True
                End If
                rsTemp.Fields("PREZZOUNITARIO").Value = rw1("PrezzoUnitario")
                ' Each column is first set to an empty value and then overwritten from the
                ' DataSet. When a source column is missing, the handler skips the overwrite and
                ' the empty value is saved.
                rsTemp.Fields("TIPOCESSIONEPRESTAZIONE").Value = ""
                rsTemp.Fields("PREZZOTOTALE").Value = rw1("PrezzoTotale")
                rsTemp.Fields("ALIQUOTAIVA").Value = rw1("AliquotaIVA")
                rsTemp.Fields("RITENUTA").Value = ""
                rsTemp.Fields("NATURA").Value = ""
                rsTemp.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = ""
                rsTemp.Fields("QTA").Value = ""
                rsTemp.Fields("UM").Value = ""
                rsTemp.Fields("DATAINIZIOPERIODO").Value = ""
                rsTemp.Fields("DATAFINEPERIODO").Value = ""

                rsTemp.Fields("TIPOCESSIONEPRESTAZIONE").Value = rw1("TIPOCESSIONEPRESTAZIONE")
                rsTemp.Fields("RITENUTA").Value = rw1("RITENUTA")
                rsTemp.Fields("NATURA").Value = rw1("NATURA")
                rsTemp.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = rw1("RIFERIMENTOAMMINISTRAZIONE")

                rsTemp.Fields("QTA").Value = Mid(rw1("Quantita"), 1, rsTemp.Fields("QTA").DefinedSize)
                rsTemp.Fields("UM").Value = rw1("UnitaMisura")

                rsTemp.Fields("DATAINIZIOPERIODO").Value = rw1("DATAINIZIOPERIODO")
                rsTemp.Fields("DATAFINEPERIODO").Value = rw1("DATAFINEPERIODO")
                rsTemp.Fields("conto").Value = CCOART
                ' Every line gets the same inherited account and the first 50 characters of its
                ' description.
                rsTemp.Fields("contoDESCRIZIONE").Value = Mid(Msg, 1, 50)
                CONTROLLOSTRINGENULLE(rsTemp)
                rsTemp.Update()
            Next
        End If

        rsTemp.Close()
        rsTemp = Nothing


        rsTemp = New ADODB.Recordset
        rsTemp.Open("SELECT * FROM R_altriDatiGestionali WHERE NTESTATA=" & NRTESTATA & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 3)


        If VerificaTabellaImport(Dset, "AltriDatiGestionali") = True Then
            dt = Dset.Tables("AltriDatiGestionali")
            For i = 0 To dt.Rows.Count - 1
                rw1 = dt.Rows(i)
                rsTemp.AddNew()
                rsTemp.Fields("CODICEAZ").Value = CodAnaAzienda
                rsTemp.Fields("NTESTATA").Value = NRTESTATA

                rsTempN = New ADODB.Recordset
                ' The DataSet's NRIGO value is matched against the stored NUMEROLINEA to get the
                ' database NRIGO of the line. If no line matches, the raw value is stored instead.
                ' Each entry gets its own sequential NRIGO starting at 1.
                rsTempN.Open("SELECT * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & NRTESTATA & " AND CODICEAZ='" & CodAnaAzienda & "' AND NUMEROLINEA='" & Replace(Trim(rw1("NRIGO")), "'", "''") & "'", Base, 1, 3)
                If rsTempN.EOF = False Then
                    rsTemp.Fields("NRIGOPRINCIPALE").Value = rsTempN.Fields("NRIGO").Value

                Else
                    rsTemp.Fields("NRIGOPRINCIPALE").Value = rw1("NRIGO")

                End If
                rsTempN.Close()
                rsTempN = Nothing

                rsTemp.Fields("NRIGO").Value = i + 1

                rsTemp.Fields("TIPODATO").Value = ""
                rsTemp.Fields("RIFERIMENTOTESTO").Value = ""
                rsTemp.Fields("RIFERIMENTONUMERO").Value = ""
                rsTemp.Fields("RIFERIMENTODATA").Value = ""

                rsTemp.Fields("TIPODATO").Value = Trim(Mid(rw1("TIPODATO"), 1, rsTemp.Fields("TIPODATO").DefinedSize))
                rsTemp.Fields("RIFERIMENTOTESTO").Value = Trim(Mid(rw1("RIFERIMENTOTESTO"), 1, rsTemp.Fields("RIFERIMENTOTESTO").DefinedSize))
                rsTemp.Fields("RIFERIMENTONUMERO").Value = Trim(Mid(rw1("RIFERIMENTONUMERO"), 1, rsTemp.Fields("RIFERIMENTONUMERO").DefinedSize))
                rsTemp.Fields("RIFERIMENTODATA").Value = Trim(Mid(rw1("RIFERIMENTODATA"), 1, rsTemp.Fields("RIFERIMENTODATA").DefinedSize))

                CONTROLLOSTRINGENULLE(rsTemp)
                rsTemp.Update()
            Next
        End If
        rsTemp.Close()
        rsTemp = Nothing


        rsTemp = New ADODB.Recordset
        rsTemp.Open("SELECT * FROM R_Articolifornitore WHERE NTESTATA=" & NRTESTATA & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 3)
        If VerificaTabellaImport(Dset, "CodiceArticolo") = True Then
            dt = Dset.Tables("CodiceArticolo")
            For i = 0 To dt.Rows.Count - 1
                rw1 = dt.Rows(i)
                rsTemp.AddNew()
                rsTemp.Fields("CODICEAZ").Value = CodAnaAzienda
                rsTemp.Fields("NTESTATA").Value = NRTESTATA


                rsTempN = New ADODB.Recordset
                ' Article codes are linked to their line the same way as the other management
                ' data, and are numbered from 1 in DataSet order.
                rsTempN.Open("SELECT * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & NRTESTATA & " AND CODICEAZ='" & CodAnaAzienda & "' AND NUMEROLINEA='" & Replace(Trim(rw1("NRIGO")), "'", "''") & "'", Base, 1, 3)
                If rsTempN.EOF = False Then
                    rsTemp.Fields("NRIGOPRINCIPALE").Value = rsTempN.Fields("NRIGO").Value

                Else
                    rsTemp.Fields("NRIGOPRINCIPALE").Value = rw1("NRIGO")

                End If
                rsTempN.Close()
                rsTempN = Nothing


                rsTemp.Fields("NRIGO").Value = i + 1
                rsTemp.Fields("CODICETIPO").Value = ""
                rsTemp.Fields("CODICEVALORE").Value = ""


                rsTemp.Fields("CODICETIPO").Value = rw1("CODICETIPO")
                rsTemp.Fields("CODICEVALORE").Value = rw1("CODICEVALORE")

                CONTROLLOSTRINGENULLE(rsTemp)

                rsTemp.Update()
            Next
        End If
        rsTemp.Close()
        rsTemp = Nothing


        rsTemp = New ADODB.Recordset
        rsTemp.Open("SELECT * FROM R_Cassa_previdenziale WHERE NTESTATA=" & NRTESTATA & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 3)

        If VerificaTabellaImport(Dset, "DatiCassaPrevidenziale") = True Then

            dt = Dset.Tables("DatiCassaPrevidenziale")
            For i = 0 To dt.Rows.Count - 1
                rw1 = dt.Rows(i)
                rsTemp.AddNew()
                rsTemp.Fields("CODICEAZ").Value = CodAnaAzienda
                rsTemp.Fields("NTestata").Value = NRTESTATA
                ' Pension fund rows are numbered from 0, unlike the other detail tables. RITENUTA
                ' becomes True only when the Ritenuta column exists and holds exactly "SI".
                rsTemp.Fields("NRIGO").Value = i
                rsTemp.Fields("TIPOCASSA").Value = ""
                rsTemp.Fields("ALIQUOTA").Value = ""
                rsTemp.Fields("IMPORTOCASSA").Value = ""
                rsTemp.Fields("IMPONIBILECASSA").Value = ""
                rsTemp.Fields("ALIQUOTAIVA").Value = ""
                rsTemp.Fields("RITENUTA").Value = False
                rsTemp.Fields("NATURA").Value = ""
                rsTemp.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = ""


                rsTemp.Fields("TIPOCASSA").Value = rw1("TipoCassa")
                rsTemp.Fields("ALIQUOTA").Value = rw1("AlCassa")
                rsTemp.Fields("IMPORTOCASSA").Value = rw1("ImportoContributoCassa")
                rsTemp.Fields("IMPONIBILECASSA").Value = rw1("ImponibileCassa")
                rsTemp.Fields("ALIQUOTAIVA").Value = rw1("AliquotaIVA")


                rsTemp.Fields("RITENUTA").Value = False

                If VerificaCampoImport(rw1, "Ritenuta") = True Then
                    If rw1("Ritenuta") = "SI" Then
                        rsTemp.Fields("RITENUTA").Value = True
                    End If
                End If

                rsTemp.Fields("NATURA").Value = rw1("NATURA")
                rsTemp.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = rw1("RIFERIMENTOAMMINISTRAZIONE")

                CONTROLLOSTRINGENULLE(rsTemp)
                rsTemp.Update()
            Next
        End If
        rsTemp.Close()
        rsTemp = Nothing


        rsTemp = New ADODB.Recordset
        ' Contracts, agreements, linked invoices, purchase orders and receipts each have their own
        ' DataSet table and target table. All five map IdDocumento to NUMEROORDINE and Data to
        ' DATAORDINE, with NRIGO numbered from 1.
        rsTemp.Open("SELECT * FROM R_Contratti WHERE NTESTATA=" & NRTESTATA & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 3)

        If VerificaTabellaImport(Dset, "DatiContratto") = True Then

            dt = Dset.Tables("DatiContratto")
            For i = 0 To dt.Rows.Count - 1
                rw1 = dt.Rows(i)
                rsTemp.AddNew()
                rsTemp.Fields("NTESTATA").Value = NRTESTATA
                rsTemp.Fields("CODICEAZ").Value = CodAnaAzienda
                rsTemp.Fields("NRIGO").Value = i + 1
                rsTemp.Fields("RIFERIMENTONUMEROLINEA").Value = ""
                rsTemp.Fields("NUMEROORDINE").Value = ""
                rsTemp.Fields("DATAORDINE").Value = ""
                rsTemp.Fields("NUMITEM").Value = ""
                rsTemp.Fields("CODICECOMMESSACONVENZIONE").Value = ""
                rsTemp.Fields("CODICECUP").Value = ""
                rsTemp.Fields("CODICECIG").Value = ""

                rsTemp.Fields("RIFERIMENTONUMEROLINEA").Value = rw1("RIFERIMENTONUMEROLINEA")
                rsTemp.Fields("NUMEROORDINE").Value = rw1("IdDocumento")
                rsTemp.Fields("DATAORDINE").Value = rw1("Data")
                rsTemp.Fields("NUMITEM").Value = rw1("NUMITEM")
                rsTemp.Fields("CODICECOMMESSACONVENZIONE").Value = rw1("CODICECOMMESSACONVENZIONE")
                rsTemp.Fields("CODICECUP").Value = rw1("CODICECUP")
                rsTemp.Fields("CODICECIG").Value = rw1("CODICECIG")
                CONTROLLOSTRINGENULLE(rsTemp)
                rsTemp.Update()
            Next
        End If
        rsTemp.Close()
        rsTemp = Nothing


        rsTemp = New ADODB.Recordset
        rsTemp.Open("SELECT * FROM R_Convenzioni WHERE NTESTATA=" & NRTESTATA & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 3)

        If VerificaTabellaImport(Dset, "DatiConvenzione") = True Then

            dt = Dset.Tables("DatiConvenzione")
            For i = 0 To dt.Rows.Count - 1
                rw1 = dt.Rows(i)
                rsTemp.AddNew()
                rsTemp.Fields("NTESTATA").Value = NRTESTATA
                rsTemp.Fields("CODICEAZ").Value = CodAnaAzienda
                rsTemp.Fields("NRIGO").Value = i + 1
                rsTemp.Fields("RIFERIMENTONUMEROLINEA").Value = ""
                rsTemp.Fields("NUMEROORDINE").Value = ""
                rsTemp.Fields("DATAORDINE").Value = ""
                rsTemp.Fields("NUMITEM").Value = ""
                rsTemp.Fields("CODICECOMMESSACONVENZIONE").Value = ""
                rsTemp.Fields("CODICECUP").Value = ""
                rsTemp.Fields("CODICECIG").Value = ""

                rsTemp.Fields("RIFERIMENTONUMEROLINEA").Value = rw1("RIFERIMENTONUMEROLINEA")
                rsTemp.Fields("NUMEROORDINE").Value = rw1("IdDocumento")
                rsTemp.Fields("DATAORDINE").Value = rw1("Data")
                rsTemp.Fields("NUMITEM").Value = rw1("NUMITEM")
                rsTemp.Fields("CODICECOMMESSACONVENZIONE").Value = rw1("CODICECOMMESSACONVENZIONE")
                rsTemp.Fields("CODICECUP").Value = rw1("CODICECUP")
                rsTemp.Fields("CODICECIG").Value = rw1("CODICECIG")
                CONTROLLOSTRINGENULLE(rsTemp)
                rsTemp.Update()
            Next
        End If
        rsTemp.Close()
        rsTemp = Nothing

        rsTemp = New ADODB.Recordset

        rsTemp.Open("SELECT * FROM R_Fatturecollegate WHERE NTESTATA=" & NRTESTATA & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 3)

        If VerificaTabellaImport(Dset, "DatiFattureCollegate") = True Then

            dt = Dset.Tables("DatiFattureCollegate")
            For i = 0 To dt.Rows.Count - 1
                rw1 = dt.Rows(i)
                rsTemp.AddNew()
                rsTemp.Fields("NTESTATA").Value = NRTESTATA
                rsTemp.Fields("CODICEAZ").Value = CodAnaAzienda
                rsTemp.Fields("NRIGO").Value = i + 1
                rsTemp.Fields("RIFERIMENTONUMEROLINEA").Value = ""
                rsTemp.Fields("NUMEROORDINE").Value = ""
                rsTemp.Fields("DATAORDINE").Value = ""
                rsTemp.Fields("NUMITEM").Value = ""
                rsTemp.Fields("CODICECOMMESSACONVENZIONE").Value = ""
                rsTemp.Fields("CODICECUP").Value = ""
                rsTemp.Fields("CODICECIG").Value = ""

                rsTemp.Fields("RIFERIMENTONUMEROLINEA").Value = rw1("RIFERIMENTONUMEROLINEA")
                rsTemp.Fields("NUMEROORDINE").Value = rw1("IdDocumento")
                rsTemp.Fields("DATAORDINE").Value = rw1("Data")
                rsTemp.Fields("NUMITEM").Value = rw1("NUMITEM")
                rsTemp.Fields("CODICECOMMESSACONVENZIONE").Value = rw1("CODICECOMMESSACONVENZIONE")
                rsTemp.Fields("CODICECUP").Value = rw1("CODICECUP")
                rsTemp.Fields("CODICECIG").Value = rw1("CODICECIG")
                CONTROLLOSTRINGENULLE(rsTemp)
                rsTemp.Update()
            Next
        End If
        rsTemp.Close()
        rsTemp = Nothing

        rsTemp = New ADODB.Recordset
        rsTemp.Open("SELECT * FROM R_Ordini WHERE NTESTATA=" & NRTESTATA & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 3)

        If VerificaTabellaImport(Dset, "DatiOrdineAcquisto") = True Then

            dt = Dset.Tables("DatiOrdineAcquisto")
            For i = 0 To dt.Rows.Count - 1
                rw1 = dt.Rows(i)
                rsTemp.AddNew()
                rsTemp.Fields("NTESTATA").Value = NRTESTATA
                rsTemp.Fields("CODICEAZ").Value = CodAnaAzienda
                rsTemp.Fields("NRIGO").Value = i + 1
                rsTemp.Fields("RIFERIMENTONUMEROLINEA").Value = ""
                rsTemp.Fields("NUMEROORDINE").Value = ""
                rsTemp.Fields("DATAORDINE").Value = ""
                rsTemp.Fields("NUMITEM").Value = ""
                rsTemp.Fields("CODICECOMMESSACONVENZIONE").Value = ""
                rsTemp.Fields("CODICECUP").Value = ""
                rsTemp.Fields("CODICECIG").Value = ""

                rsTemp.Fields("RIFERIMENTONUMEROLINEA").Value = rw1("RIFERIMENTONUMEROLINEA")
                rsTemp.Fields("NUMEROORDINE").Value = rw1("IdDocumento")
                rsTemp.Fields("DATAORDINE").Value = rw1("Data")
                rsTemp.Fields("NUMITEM").Value = rw1("NUMITEM")
                rsTemp.Fields("CODICECOMMESSACONVENZIONE").Value = rw1("CODICECOMMESSACONVENZIONE")
                rsTemp.Fields("CODICECUP").Value = rw1("CODICECUP")
                rsTemp.Fields("CODICECIG").Value = rw1("CODICECIG")
                CONTROLLOSTRINGENULLE(rsTemp)
                rsTemp.Update()
            Next
        End If
        rsTemp.Close()
        rsTemp = Nothing

        rsTemp = New ADODB.Recordset
        rsTemp.Open("SELECT * FROM R_Ricezioni WHERE NTESTATA=" & NRTESTATA & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 3)

        If VerificaTabellaImport(Dset, "DatiRicezione") = True Then

            dt = Dset.Tables("DatiRicezione")
            For i = 0 To dt.Rows.Count - 1
                rw1 = dt.Rows(i)
                rsTemp.AddNew()
                rsTemp.Fields("NTESTATA").Value = NRTESTATA
                rsTemp.Fields("CODICEAZ").Value = CodAnaAzienda
                rsTemp.Fields("NRIGO").Value = i + 1
                rsTemp.Fields("RIFERIMENTONUMEROLINEA").Value = ""
                rsTemp.Fields("NUMEROORDINE").Value = ""
                rsTemp.Fields("DATAORDINE").Value = ""
                rsTemp.Fields("NUMITEM").Value = ""
                rsTemp.Fields("CODICECOMMESSACONVENZIONE").Value = ""
                rsTemp.Fields("CODICECUP").Value = ""
                rsTemp.Fields("CODICECIG").Value = ""

                rsTemp.Fields("RIFERIMENTONUMEROLINEA").Value = rw1("RIFERIMENTONUMEROLINEA")
                rsTemp.Fields("NUMEROORDINE").Value = rw1("IdDocumento")
                rsTemp.Fields("DATAORDINE").Value = rw1("Data")
                rsTemp.Fields("NUMITEM").Value = rw1("NUMITEM")
                rsTemp.Fields("CODICECOMMESSACONVENZIONE").Value = rw1("CODICECOMMESSACONVENZIONE")
                rsTemp.Fields("CODICECUP").Value = rw1("CODICECUP")
                rsTemp.Fields("CODICECIG").Value = rw1("CODICECIG")
                CONTROLLOSTRINGENULLE(rsTemp)
                rsTemp.Update()
            Next
        End If
        rsTemp.Close()
        rsTemp = Nothing

        If VerificaTabellaImport(Dset, "DatiDDT") = True Then


            dt = Dset.Tables("DatiDDT")
            For i = 0 To dt.Rows.Count - 1
                rw2 = dt.Rows(i)
                rsTemp = New ADODB.Recordset
                ' A transport document is inserted only when no R_DDT row with the same number and
                ' date exists for this document. Repeats in the file therefore share one row.
                ' IDDDT is read back from the found or newly saved row.
                rsTemp.Open("SELECT * FROM R_DDT WHERE NTESTATA=" & NRTESTATA & " AND CODICEAZ='" & CodAnaAzienda & "' AND NUMERODDT='" & Replace(rw2("NUMERODDT") & "", "'", "''") & "' AND DATADDT='" & Replace(rw2("DATADDT") & "", "'", "''") & "'", Base, 1, 3)

                If rsTemp.EOF = True Then
                    rsTemp.AddNew()
                    rsTemp.Fields("NTESTATA").Value = NRTESTATA
                    rsTemp.Fields("CODICEAZ").Value = CodAnaAzienda
                    rsTemp.Fields("NRIGO").Value = i + 1
                    rsTemp.Fields("NUMERODDT").Value = ""
                    rsTemp.Fields("DATADDT").Value = ""
                    rsTemp.Fields("NUMERODDT").Value = rw2("NUMERODDT")
                    rsTemp.Fields("DATADDT").Value = rw2("DATADDT")
                    CONTROLLOSTRINGENULLE(rsTemp)
                    rsTemp.Update()
                End If

                Dim IDDDT As Long = rsTemp.Fields("IDDDT").Value
                rsTemp.Close()
                rsTemp = Nothing
                ' The links between transport documents and invoice lines come from the typed DDT
                ' list, so simplified invoices, which have none, store no line links. Each
                ' referenced line number is added once per IDDDT, numbered by NumeroAz.
                If DDttype Is Nothing = False Then

                    For v = 0 To DDttype.Count - 1
                        Dim DDT As DatiDDTType = DDttype(v)
                        If DDT.RiferimentoNumeroLinea Is Nothing = False Then
                            If DDT.RiferimentoNumeroLinea.Count > 0 Then
                                For xx = 0 To DDT.RiferimentoNumeroLinea.Count - 1
                                    If DDT.NumeroDDT = rw2("NUMERODDT") Then
                                        If DDT.DataDDT = rw2("DATADDT") Then
                                            'linea ddt
                                            rsTempN = New ADODB.Recordset
                                            rsTempN.Open("SELECT * FROM R_LINEADDT WHERE NTESTATA=" & NRTESTATA & " AND CODICEAZ='" & CodAnaAzienda & "' AND IDDDT=" & IDDDT & " AND RIFERIMENTONUMEROLINEADDT='" & Replace(Trim(DDT.RiferimentoNumeroLinea(xx).ToString), "'", "''") & "'", Base, 1, 3)
                                            If rsTempN.EOF = True Then
                                                rsTempN.AddNew()
                                                rsTempN.Fields("NTESTATA").Value = NRTESTATA
                                                rsTempN.Fields("CODICEAZ").Value = CodAnaAzienda
                                                rsTempN.Fields("NRIGO").Value = NumeroAz
                                                rsTempN.Fields("IDDDT").Value = IDDDT
                                                rsTempN.Fields("RIFERIMENTONUMEROLINEADDT").Value = ""
                                                rsTempN.Fields("RIFERIMENTONUMEROLINEADDT").Value = Trim(DDT.RiferimentoNumeroLinea(xx).ToString)

                                                CONTROLLOSTRINGENULLE(rsTempN)

                                                rsTempN.Update()
                                                NumeroAz = NumeroAz + 1

                                            End If

                                            rsTempN.Close()
                                            rsTempN = Nothing
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
            Next
        End If
        rsTemp = New ADODB.Recordset
        rsTemp.Open("SELECT * FROM R_Sconti WHERE NTESTATA=" & NRTESTATA & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 3)

        If VerificaTabellaImport(Dset, "ScontoMaggiorazione") = True Then

            dt = Dset.Tables("ScontoMaggiorazione")
            For i = 0 To dt.Rows.Count - 1
                rw1 = dt.Rows(i)
                ' Discount rows for which VerificaCampoImportSconti reports no NRigo field go to
                ' R_Sconti at document level. The rest go to R_ScontiMaggiorazione in the next
                ' block.
                If VerificaCampoImportSconti(rw1, "NRigo") = False Then
                    rsTemp.AddNew()

                    rsTemp.Fields("CODICEAZ").Value = CodAnaAzienda
                    rsTemp.Fields("NTestata").Value = NRTESTATA
                    rsTemp.Fields("NRIGO").Value = i + 1
                    rsTemp.Fields("TIPOSCONTO").Value = ""
                    rsTemp.Fields("PERCENTUALESCONTO").Value = ""
                    rsTemp.Fields("IMPORTOSCONTO").Value = ""

                    rsTemp.Fields("TIPOSCONTO").Value = rw1("Tipo")
                    rsTemp.Fields("PERCENTUALESCONTO").Value = rw1("Percentuale")
                    rsTemp.Fields("IMPORTOSCONTO").Value = rw1("Importo")

                    CONTROLLOSTRINGENULLE(rsTemp)
                    rsTemp.Update()
                End If
            Next

        End If
        rsTemp.Close()
        rsTemp = Nothing


        rsTemp = New ADODB.Recordset
        rsTemp.Open("SELECT * FROM R_ScontiMaggiorazione WHERE NTESTATA=" & NRTESTATA & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 3)

        If VerificaTabellaImport(Dset, "ScontoMaggiorazione") = True Then

            dt = Dset.Tables("ScontoMaggiorazione")
            For i = 0 To dt.Rows.Count - 1
                rw1 = dt.Rows(i)
                ' Line-level discounts get NRIGOPRINCIPALE from RestitiusciNrRIgoPerSconti. NRIGO
                ' in both discount tables uses the shared DataSet index plus one, so each table's
                ' numbering can have gaps. Example: a document-level row 0 and a line-level row 1
                ' give R_Sconti NRIGO 1 and R_ScontiMaggiorazione NRIGO 2.
                If VerificaCampoImportSconti(rw1, "NRigo") = True Then
                    rsTemp.AddNew()

                    rsTemp.Fields("CODICEAZ").Value = CodAnaAzienda
                    rsTemp.Fields("NTESTATA").Value = NRTESTATA
                    rsTemp.Fields("NRIGOPRINCIPALE").Value = RestitiusciNrRIgoPerSconti(NRTESTATA, Trim(rw1("NRIGO")))
                    rsTemp.Fields("NRIGO").Value = i + 1
                    rsTemp.Fields("TIPOSCONTO").Value = ""
                    rsTemp.Fields("PERCENTUALESCONTO").Value = ""
                    rsTemp.Fields("IMPORTOSCONTO").Value = ""

                    rsTemp.Fields("TIPOSCONTO").Value = rw1("Tipo")
                    rsTemp.Fields("PERCENTUALESCONTO").Value = rw1("Percentuale")
                    rsTemp.Fields("IMPORTOSCONTO").Value = rw1("Importo")

                    CONTROLLOSTRINGENULLE(rsTemp)
                    rsTemp.Update()
                End If
            Next

        End If
        rsTemp.Close()
        rsTemp = Nothing


        Dim NVOLTEPAGAMENTO As Long = 1
        rsTemp = New ADODB.Recordset
        rsTemp.Open("SELECT * FROM T_DatiPagamento WHERE NTESTATA=" & NRTESTATA & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 3)
        If VerificaTabellaImport(Dset, "DatiPagamento") = True Then


            dt = Dset.Tables("DatiPagamento")
            ' CondizioniPagamento is taken from the first DatiPagamento row and applied to every
            ' DettaglioPagamento row. Rows are numbered 1, 2, 3 in DataSet order.
            rw2 = dt.Rows(0)

            If VerificaTabellaImport(Dset, "DettaglioPagamento") = True Then

                dt1 = Dset.Tables("DettaglioPagamento")
                For i = 0 To dt1.Rows.Count - 1
                    rw1 = dt1.Rows(i)

                    rsTemp.AddNew()


                    rsTemp.Fields("CODICEAZ").Value = CodAnaAzienda
                    rsTemp.Fields("NTestata").Value = NRTESTATA
                    rsTemp.Fields("nrigo").Value = NVOLTEPAGAMENTO
                    rsTemp.Fields("CONDIZIONIPAGAMENTO").Value = ""
                    rsTemp.Fields("BENEFICIARIO").Value = ""
                    rsTemp.Fields("MODALITAPAGAMENTO").Value = ""
                    rsTemp.Fields("DATARIFPAGAMENTO").Value = ""
                    rsTemp.Fields("GGTERMINIPAG").Value = ""
                    rsTemp.Fields("DATASCADPAGAMENTO").Value = ""
                    rsTemp.Fields("IMPORTOPAG").Value = ""
                    rsTemp.Fields("CODUFFPOSTALE").Value = ""
                    rsTemp.Fields("COGNOMEQ").Value = ""
                    rsTemp.Fields("NOMEQ").Value = ""
                    rsTemp.Fields("CFQ").Value = ""
                    rsTemp.Fields("TITOLOQ").Value = ""
                    rsTemp.Fields("ISTITUTOFINANZIARIO").Value = ""
                    rsTemp.Fields("IBAN").Value = ""
                    rsTemp.Fields("ABI").Value = ""
                    rsTemp.Fields("CAB").Value = ""
                    rsTemp.Fields("BIC").Value = ""
                    ' The early-payment discount defaults to "0" rather than an empty string, and
                    ' is overwritten when the XML has a value.
                    rsTemp.Fields("SCONTOPAGAMENTOANTICIPATO").Value = "0"
                    rsTemp.Fields("DATALIMITEPAGAMENTOANTICIPATO").Value = ""
                    rsTemp.Fields("PENALITA").Value = ""
                    rsTemp.Fields("DATADECORRENZAPENALE").Value = ""
                    rsTemp.Fields("CODICEPAGAMENTO").Value = ""

                    rsTemp.Fields("CONDIZIONIPAGAMENTO").Value = Trim(rw2("CondizioniPagamento"))
                    rsTemp.Fields("BENEFICIARIO").Value = Trim(rw1("BENEFICIARIO"))
                    rsTemp.Fields("MODALITAPAGAMENTO").Value = Trim(rw1("MODALITAPAGAMENTO"))
                    rsTemp.Fields("DATARIFPAGAMENTO").Value = Trim(rw1("DataRiferimentoTerminiPagamento"))
                    rsTemp.Fields("GGTERMINIPAG").Value = Trim(rw1("GiorniTerminiPagamento"))
                    rsTemp.Fields("DATASCADPAGAMENTO").Value = Trim(rw1("DataScadenzaPagamento"))
                    rsTemp.Fields("IMPORTOPAG").Value = Trim(Mid(rw1("ImportoPagamento"), 1, rsTemp.Fields("IMPORTOPAG").DefinedSize))
                    rsTemp.Fields("CODUFFPOSTALE").Value = Trim(rw1("CodUfficioPostale"))
                    rsTemp.Fields("COGNOMEQ").Value = Trim(rw1("CognomeQuietanzante"))
                    rsTemp.Fields("NOMEQ").Value = Trim(rw1("NomeQuietanzante"))
                    rsTemp.Fields("CFQ").Value = Trim(rw1("CFQuietanzante"))
                    rsTemp.Fields("TITOLOQ").Value = Trim(rw1("TitoloQuietanzante"))
                    rsTemp.Fields("ISTITUTOFINANZIARIO").Value = Trim(rw1("IstitutoFinanziario"))
                    rsTemp.Fields("IBAN").Value = Trim(rw1("IBAN"))
                    rsTemp.Fields("ABI").Value = Trim(rw1("ABI"))
                    rsTemp.Fields("CAB").Value = Trim(rw1("CAB"))
                    rsTemp.Fields("BIC").Value = Trim(rw1("BIC"))
                    rsTemp.Fields("SCONTOPAGAMENTOANTICIPATO").Value = Trim(rw1("SCONTOPAGAMENTOANTICIPATO"))
                    rsTemp.Fields("DATALIMITEPAGAMENTOANTICIPATO").Value = Trim(rw1("DATALIMITEPAGAMENTOANTICIPATO"))
                    rsTemp.Fields("PENALITA").Value = Trim(rw1("PenalitaPagamentiRitardati"))
                    rsTemp.Fields("DATADECORRENZAPENALE").Value = Trim(rw1("DataDecorrenzaPenale"))
                    rsTemp.Fields("CODICEPAGAMENTO").Value = Trim(rw1("CodicePagamento"))
                    CONTROLLOSTRINGENULLE(rsTemp)
                    rsTemp.Update()
                    NVOLTEPAGAMENTO = NVOLTEPAGAMENTO + 1
                Next

            End If


        End If

        rsTemp.Close()
        rsTemp = Nothing

        rsTemp = New ADODB.Recordset
        rsTemp.Open("SELECT * FROM R_DATIRIEPILOGO WHERE NTESTATA=" & NRTESTATA & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 3)
        ' Summary rows are copied as given when DatiRiepilogo exists. Only simplified invoices
        ' without it get summaries derived below; a standard invoice without DatiRiepilogo gets
        ' none.
        If VerificaTabellaImport(Dset, "DatiRiepilogo") = True Then

            dt = Dset.Tables("DatiRiepilogo")
            For i = 0 To dt.Rows.Count - 1
                rw2 = dt.Rows(i)
                rsTemp.AddNew()
                rsTemp.Fields("NTESTATA").Value = NRTESTATA
                rsTemp.Fields("CODICEAZ").Value = CodAnaAzienda
                rsTemp.Fields("NRIGO").Value = i + 1
                rsTemp.Fields("ALIQUOTAIVA").Value = rw2("AliquotaIVA")
                rsTemp.Fields("IMPONIBILEIMPORTO").Value = Mid(rw2("ImponibileImporto"), 1, rsTemp.Fields("IMPONIBILEIMPORTO").DefinedSize)
                rsTemp.Fields("IMPOSTA").Value = Mid(rw2("Imposta"), 1, rsTemp.Fields("IMPOSTA").DefinedSize)

                rsTemp.Fields("NATURA").Value = ""
                rsTemp.Fields("SPESEACCESSORIE").Value = ""
                rsTemp.Fields("ARROTONDAMENTO").Value = ""
                rsTemp.Fields("ESIGIBILITAIVA").Value = ""
                rsTemp.Fields("RIFERIMENTONORMATIVO").Value = ""

                rsTemp.Fields("NATURA").Value = rw2("Natura")
                rsTemp.Fields("SPESEACCESSORIE").Value = rw2("SpeseAccessorie")
                rsTemp.Fields("ARROTONDAMENTO").Value = Mid(rw2("Arrotondamento"), 1, rsTemp.Fields("ARROTONDAMENTO").DefinedSize)
                rsTemp.Fields("ESIGIBILITAIVA").Value = rw2("EsigibilitaIVA")
                rsTemp.Fields("RIFERIMENTONORMATIVO").Value = rw2("RiferimentoNormativo")
                rsTemp.Fields("forzatura").Value = False


                CONTROLLOSTRINGENULLE(rsTemp)

                rsTemp.Update()
            Next
        Else
            'Se non torva il datiRiepilogo lo deduce
            If Semplificata = True Then


                If VerificaTabellaImport(Dset, "DatiIVA") = True Then

                    dt = Dset.Tables("DatiIVA")
                    For i = 0 To dt.Rows.Count - 1
                        rw2 = dt.Rows(i)
                        Dim imponibile As Decimal = 0
                        dt1 = Dset.Tables("DatiBeniServizi")
                        ' Rate rows and goods rows are paired by position, so DatiIVA row i is
                        ' assumed to describe DatiBeniServizi row i.
                        rw1 = dt1.Rows(i)

                        ' Importo is taken as VAT-inclusive: taxable = Importo / ((Aliquota + 100)
                        ' / 100), rounded to cents. 122 at 22
                        ' gives 100; 50 at 22 gives 40.98. Rows whose result is 0 or
                        ' less are not written.
                        imponibile = Math.Round(CDec(rw1("Importo")) / ((CDec(rw2("Aliquota")) + 100) / 100), 2)
                        ' Lines with no positive taxable amount leave a gap in NRIGO, since
                        ' numbering still follows the DatiIVA index.
                        If imponibile > 0 Then
                            rsTemp.AddNew()
                            rsTemp.Fields("NTESTATA").Value = NRTESTATA
                            rsTemp.Fields("CODICEAZ").Value = CodAnaAzienda
                            rsTemp.Fields("NRIGO").Value = i + 1
                            rsTemp.Fields("ALIQUOTAIVA").Value = Trim(Mid(rw2("Aliquota"), 1, rsTemp.Fields("ALIQUOTAIVA").DefinedSize))
                            rsTemp.Fields("IMPONIBILEIMPORTO").Value = imponibile
                            rsTemp.Fields("IMPOSTA").Value = Trim(Mid(rw2("Imposta"), 1, rsTemp.Fields("IMPOSTA").DefinedSize))

                            rsTemp.Fields("NATURA").Value = ""
                            rsTemp.Fields("SPESEACCESSORIE").Value = ""
                            rsTemp.Fields("ARROTONDAMENTO").Value = ""
                            rsTemp.Fields("ESIGIBILITAIVA").Value = ""
                            rsTemp.Fields("RIFERIMENTONORMATIVO").Value = ""

                            rsTemp.Fields("NATURA").Value = ""
                            rsTemp.Fields("SPESEACCESSORIE").Value = ""
                            rsTemp.Fields("ARROTONDAMENTO").Value = ""
                            rsTemp.Fields("ESIGIBILITAIVA").Value = ""
                            rsTemp.Fields("RIFERIMENTONORMATIVO").Value = ""
                            rsTemp.Fields("forzatura").Value = False


                            CONTROLLOSTRINGENULLE(rsTemp)

                            rsTemp.Update()
                        End If

                    Next
                End If
            End If
        End If

        rsTemp.Close()
        rsTemp = Nothing

        rsTemp = New ADODB.Recordset
        rsTemp.Open("SELECT * FROM T_TRASPORTO WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NRTESTATA & "", Base, 1, 3)
        If VerificaTabellaImport(Dset, "DatiTrasporto") = True Then

            dt = Dset.Tables("DatiTrasporto")
            For i = 0 To dt.Rows.Count - 1
                rw2 = dt.Rows(i)
                ' T_TRASPORTO keeps a single row per document. AddNew is called only when none
                ' exists, so with several DatiTrasporto rows each one overwrites the same record,
                ' and the last row wins.
                If rsTemp.EOF = True Then
                    rsTemp.AddNew()
                End If
                rsTemp.Fields("CODICEAZ").Value = CodAnaAzienda
                rsTemp.Fields("NTESTATA").Value = NRTESTATA

                rsTemp.Fields("TITOLOVETTORE").Value = ""
                rsTemp.Fields("RAGIONEOSCIALEVETTORE").Value = ""
                rsTemp.Fields("NOMEVETTORE").Value = ""
                rsTemp.Fields("COGNOMEVETTORE").Value = ""
                rsTemp.Fields("PARTITAIVAVETTORE").Value = ""
                rsTemp.Fields("CODICEFISCALEVETTORE").Value = ""
                rsTemp.Fields("NAZIONEVETTORE").Value = ""
                rsTemp.Fields("CODEORIVETTORE").Value = ""
                rsTemp.Fields("NUMEROLICENZAGUIDA").Value = ""


                rsTemp.Fields("MEZZOTRASPORTO").Value = ""
                rsTemp.Fields("CAUSALETRASPORTO").Value = ""
                rsTemp.Fields("NUMEROCOLLI").Value = ""
                rsTemp.Fields("DESCRIZIONE").Value = ""
                rsTemp.Fields("UMP").Value = ""
                rsTemp.Fields("PESOLORDO").Value = ""
                rsTemp.Fields("PESONETTO").Value = ""
                rsTemp.Fields("DATARITIRO").Value = ""
                rsTemp.Fields("ORARITIRO").Value = ""
                rsTemp.Fields("DATAINIZIOTRASPORTO").Value = ""
                rsTemp.Fields("TIPORESA").Value = ""
                rsTemp.Fields("INDIRIZZORESA").Value = ""
                rsTemp.Fields("NUMEROCIVICORESA").Value = ""
                rsTemp.Fields("COMUNERESA").Value = ""
                rsTemp.Fields("CAPRESA").Value = ""
                rsTemp.Fields("PROVINCIARESA").Value = ""
                rsTemp.Fields("NAZIONERESA").Value = ""
                rsTemp.Fields("DATACONSEGNA").Value = ""
                rsTemp.Fields("ORACONSEGNA").Value = ""

                rsTemp.Fields("MEZZOTRASPORTO").Value = rw2("MezzoTrasporto")
                rsTemp.Fields("CausaleTrasporto").Value = rw2("CausaleTrasporto")
                rsTemp.Fields("NumeroColli").Value = rw2("NumeroColli")
                rsTemp.Fields("Descrizione").Value = rw2("Descrizione")
                rsTemp.Fields("UMP").Value = rw2("UnitaMisuraPeso")
                rsTemp.Fields("PesoLordo").Value = rw2("PesoLordo")
                rsTemp.Fields("PesoNetto").Value = rw2("PesoNetto")
                ' The pickup and delivery timestamps are each split into a short-date column and a
                ' short-time column.
                rsTemp.Fields("DATARITIRO").Value = FormatDateTime(rw2("DataOraRitiro"), DateFormat.ShortDate)
                rsTemp.Fields("ORARITIRO").Value = FormatDateTime(rw2("DataOraRitiro"), DateFormat.ShortTime)
                rsTemp.Fields("DataInizioTrasporto").Value = rw2("DataInizioTrasporto")
                rsTemp.Fields("TipoResa").Value = rw2("TipoResa")

                rsTemp.Fields("DATACONSEGNA").Value = FormatDateTime(rw2("DataOraConsegna"), DateFormat.ShortDate)
                rsTemp.Fields("ORACONSEGNA").Value = FormatDateTime(rw2("DataOraConsegna"), DateFormat.ShortTime)

                If VerificaTabellaImport(Dset, "IndirizzoResa") = True Then

                    dt1 = Dset.Tables("IndirizzoResa")
                    ' Each IndirizzoResa row overwrites the delivery address, so only the last one
                    ' is kept.
                    For d = 0 To dt1.Rows.Count - 1
                        rw1 = dt1.Rows(d)

                        rsTemp.Fields("IndirizzoRESA").Value = rw1("Indirizzo")
                        rsTemp.Fields("NumeroCivicoRESA").Value = rw1("NumeroCivico")
                        rsTemp.Fields("CAPRESA").Value = rw1("CAP")
                        rsTemp.Fields("ComuneRESA").Value = rw1("Comune")
                        rsTemp.Fields("ProvinciaRESA").Value = rw1("Provincia")
                        rsTemp.Fields("NazioneRESA").Value = rw1("Nazione")

                    Next
                End If
                If RappresentateFiscale = False Then

                    If VerificaTabellaImport(Dset, "IdFiscaleIVA") = True Then
                        dt1 = Dset.Tables("IdFiscaleIVA")

                        ' The carrier is expected at IdFiscaleIVA and Anagrafica row 3, or row 4
                        ' with a fiscal representative. Its tax code and licence come from the
                        ' separate DatiAnagraficiVettore table.
                        If dt1.Rows.Count > 3 Then
                            rw1 = dt1.Rows(3)
                            rsTemp.Fields("NAZIONEVETTORE").Value = rw1("IdPaese")
                            rsTemp.Fields("PARTITAIVAVETTORE").Value = rw1("IdCodice")

                        End If
                    End If
                Else
                    If VerificaTabellaImport(Dset, "IdFiscaleIVA") = True Then
                        dt1 = Dset.Tables("IdFiscaleIVA")

                        If dt1.Rows.Count > 4 Then
                            rw1 = dt1.Rows(4)
                            rsTemp.Fields("NAZIONEVETTORE").Value = rw1("IdPaese")
                            rsTemp.Fields("PARTITAIVAVETTORE").Value = rw1("IdCodice")

                        End If
                    End If
                End If

                If VerificaTabellaImport(Dset, "DatiAnagraficiVettore") = True Then

                    dt1 = Dset.Tables("DatiAnagraficiVettore")
                    For d = 0 To dt1.Rows.Count - 1
                        rw1 = dt1.Rows(d)
                        rsTemp.Fields("CODICEFISCALEVETTORE").Value = rw1("CodiceFiscale")
                        rsTemp.Fields("NUMEROLICENZAGUIDA").Value = rw1("NUMEROLICENZAGUIDA")
                    Next
                End If

                If RappresentateFiscale = False Then

                    If VerificaTabellaImport(Dset, "Anagrafica") = True Then
                        dt1 = Dset.Tables("Anagrafica")

                        If dt1.Rows.Count > 3 Then
                            rw1 = dt1.Rows(3)
                            rsTemp.Fields("TITOLOVETTORE").Value = rw1("Titolo")
                            rsTemp.Fields("RAGIONEOSCIALEVETTORE").Value = rw1("Denominazione")
                            rsTemp.Fields("NOMEVETTORE").Value = rw1("Nome")
                            rsTemp.Fields("COGNOMEVETTORE").Value = rw1("Cognome")
                            rsTemp.Fields("CODEORIVETTORE").Value = rw1("CodEORI")
                        End If
                    End If
                Else
                    If VerificaTabellaImport(Dset, "Anagrafica") = True Then
                        dt1 = Dset.Tables("Anagrafica")

                        If dt1.Rows.Count > 4 Then
                            rw1 = dt1.Rows(4)
                            rsTemp.Fields("TITOLOVETTORE").Value = rw1("Titolo")
                            rsTemp.Fields("RAGIONEOSCIALEVETTORE").Value = rw1("Denominazione")
                            rsTemp.Fields("NOMEVETTORE").Value = rw1("Nome")
                            rsTemp.Fields("COGNOMEVETTORE").Value = rw1("Cognome")
                            rsTemp.Fields("CODEORIVETTORE").Value = rw1("CodEORI")
                        End If
                    End If
                End If
            Next
            CONTROLLOSTRINGENULLE(rsTemp)
            ' The transport row is saved once after the loop, and only when a row exists.
            If rsTemp.EOF = False Then
                rsTemp.Update()
            End If
        End If


        rsTemp.Close()
        rsTemp = Nothing
        'Allegati

        rsTemp = New ADODB.Recordset
        ' The attachment recordset is filtered by NTESTATA alone, without the company code.
        rsTemp.Open("SELECT * FROM ALLEGATIDOC WHERE NTESTATA=" & NRTESTATA & " ORDER BY NTESTATA", Base, 1, 3)
        If VerificaTabellaImport(Dset, "Allegati") = True Then

            dt = Dset.Tables("Allegati")
            For i = 0 To dt.Rows.Count - 1
                Dim Contatore As Integer = 0
                rw2 = dt.Rows(i)
                rsTemp.AddNew()
                Dim appoggionomeallegati As String

                ' Slashes and backslashes are removed so the name stays inside AllegatiFolder. If
                ' a file with that name exists, "Copia di N " is prefixed with N counting up until
                ' the name is free. Example: with "a.pdf" and "Copia di 1 a.pdf" present, the file
                ' is stored as "Copia di 2 a.pdf".
                appoggionomeallegati = rw2("NomeAttachment")
                appoggionomeallegati = Replace(appoggionomeallegati, "/", "")
                appoggionomeallegati = Replace(appoggionomeallegati, "\", "")
                If System.IO.File.Exists(AllegatiFolder & "\" & appoggionomeallegati) Then
                    Do Until System.IO.File.Exists(AllegatiFolder & "\" & appoggionomeallegati) = False
                        Contatore = Contatore + 1
                        appoggionomeallegati = "Copia di " & Contatore.ToString & " " & rw2("NomeAttachment")
                        appoggionomeallegati = Replace(appoggionomeallegati, "/", "")
                        appoggionomeallegati = Replace(appoggionomeallegati, "\", "")
                    Loop
                End If
                rsTemp.Fields("NTESTATA").Value = NRTESTATA
                rsTemp.Fields("NOMEFILE").Value = appoggionomeallegati
                ' The row is saved before the Base64 content is decoded and written, using the
                ' name read back from the row.
                rsTemp.Update()
                System.IO.File.WriteAllBytes(AllegatiFolder & "\" & rsTemp.Fields("NOMEFILE").Value, System.Convert.FromBase64String(rw2("Attachment")))
            Next
            CONTROLLOSTRINGENULLE(rsTemp)
            rsTemp.Update()
        End If

        rsTemp.Close()
        rsTemp = Nothing
        ' Only after all tables are written is the new key added to CollTestateImportEmesse and
        ' the tracking row marked IMPORTATO.
        If NRTESTATA > 0 Then
            CollTestateImportEmesse.Add(NRTESTATA)
            selectedRows = DTFileImport.Select("NOMEFILE='" & Replace(System.IO.Path.GetFileName(NomeFileXml), "'", "''") & "'")
            If selectedRows.Count > 0 Then
                RW = selectedRows(0)
                RW.BeginEdit()
                RW("IMPORTATO") = True
                RW.EndEdit()

            End If
        End If
        Select Case AssociaFileXML
            Case True, False
                AssociaFileXML = ""
        End Select

        If Len(AssociaFileXML) > 0 Then
            If System.IO.File.Exists(AssociaFileXML) = True Then
                ' The associated file is copied into Filexml. For a signed file, the extracted XML
                ' goes to Filexml and the .p7m itself to FileFirmati. Example: "x.xml.p7m" with
                ' extracted "x.xml" yields Filexml\x.xml and FileFirmati\x.xml.p7m.
                Dim NOMEFILE As String = cartella & "\" & System.IO.Path.GetFileName(AssociaFileXML)

                If LCase(System.IO.Path.GetExtension(AssociaFileXML)) = ".p7m" Then
                    NomeFileFirmato = Cartellafirmati & "\" & System.IO.Path.GetFileName(AssociaFileXML)
                    NOMEFILE = cartella & "\" & System.IO.Path.GetFileName(NomeFileXml)
                End If

                If System.IO.File.Exists(NOMEFILE) = True Then
                    ' If the user declines to overwrite, the copy is skipped. Sending number and
                    ' archiving below still run for the existing target file.
                    If MsgBox("Il file " & NOMEFILE & " esiste già, vuoi sovrascrivero?", vbInformation + MsgBoxStyle.DefaultButton2 + vbYesNo) = MsgBoxResult.Yes Then
                        Kill(NOMEFILE)
                        If Len(NomeFileFirmato) > 0 Then
                            If System.IO.File.Exists(NomeFileFirmato) = True Then
                                Kill(NomeFileFirmato)
                            End If
                        End If
                    Else
                        GoTo pulsantesalvaAvanti
                    End If
                End If
                If Len(NomeFileFirmato) > 0 Then
                    System.IO.File.Copy(NomeFileXml, NOMEFILE)
                    System.IO.File.Copy(AssociaFileXML, NomeFileFirmato)
                Else
                    System.IO.File.Copy(AssociaFileXML, NOMEFILE)
                End If

pulsantesalvaAvanti:

                ' The text after the first underscore of the file name, up to 20 characters, is
                ' taken with .xml and .p7m removed in either case. A numeric result is normalized
                ' through CLng and later dropped if it equals ProgInvio. Example: "AB_0012.xml"
                ' gives "12", which is cleared when ProgInvio is 12.
                Dim posizionedue As Short = InStr(1, NomeFileXMLOriginale, "_")

                If posizionedue > 0 Then
                    numeroprogressr = Trim(Mid(NomeFileXMLOriginale, posizionedue + 1, 20))
                    numeroprogressr = Replace(numeroprogressr, ".xml", "")
                    numeroprogressr = Replace(numeroprogressr, ".p7m", "")
                    numeroprogressr = Replace(numeroprogressr, ".XML", "")
                    numeroprogressr = Replace(numeroprogressr, ".P7M", "")
                    If Len(numeroprogressr) > 0 Then
                        If IsNumeric(numeroprogressr) = True Then
                            numeroprogressr = CLng(numeroprogressr)
                        End If
                    End If
                End If

                If Len(numeroprogressr) > 0 Then
                    If IsNumeric(numeroprogressr) = True Then
                        If CLng(numeroprogressr) = ProgInvio Then
                            numeroprogressr = ""
                        End If
                    End If
                End If

                If ProgInvio = 0 Then
                    'Devo creare uno
                    Dim rsProg As New ADODB.Recordset
                    ' Without a sending number in the file, the PROGRESSIVOINVIO counter for the
                    ' issuer's tax code is incremented. The counter keeps advancing while
                    ' FILECREATI already holds that number for the company. Example: counter 7
                    ' becomes 8; if 8 is taken, it becomes 9.
                    Dim FindPg As Boolean = True
                    rsProg = New ADODB.Recordset
                    rsProg.Open("SELECT * FROM PROGRESSIVOINVIO WHERE CODICEFISCALE='" & Replace(CodiceFiscale, "'", "''") & "'", Base, 1, 3)
                    If rsProg.EOF = False Then
                        rsProg.Fields("NRPROGRESSIVOINVIO").Value = rsProg.Fields("NRPROGRESSIVOINVIO").Value + 1
                        rsProg.Update()
                        ProgInvio = rsProg.Fields("NRPROGRESSIVOINVIO").Value
                    End If
                    rsProg.Close()
                    rsProg = Nothing
                    Do Until FindPg = False
                        FindPg = False
                        rsProg = New ADODB.Recordset
                        rsProg.Open("SELECT * FROM FILECREATI WHERE CODICEAZ='" & CodAnaAzienda & "' AND PROGRESSIVOINVIO=" & CStr(ProgInvio) & "", Base, 1, 1)
                        If rsProg.EOF = False Then
                            'gia presente 

                            FindPg = True
                        End If
                        rsProg.Close()
                        rsProg = Nothing

                        If FindPg = True Then
                            rsProg = New ADODB.Recordset
                            rsProg.Open("SELECT * FROM PROGRESSIVOINVIO WHERE CODICEFISCALE='" & Replace(CodiceFiscale, "'", "''") & "'", Base, 1, 3)
                            If rsProg.EOF = False Then
                                rsProg.Fields("NRPROGRESSIVOINVIO").Value = rsProg.Fields("NRPROGRESSIVOINVIO").Value + 1
                                rsProg.Update()
                                ProgInvio = rsProg.Fields("NRPROGRESSIVOINVIO").Value
                            End If
                            rsProg.Close()
                            rsProg = Nothing

                        End If
                    Loop

                End If

                ' Any FILECREATI rows already using the number are removed, and the number is
                ' stored on the new header. The connection is then closed and reopened before
                ' ArchiviaFile runs.
                Base.Execute(ConvSQL("DELETE * FROM FILECREATI WHERE PROGRESSIVOINVIO=" & ProgInvio & " AND CODICEAZ='" & CodAnaAzienda & "'", True))
                Base.Execute("UPDATE T_DATIGENERALI SET PROGRESSIVOINVIO=" & ProgInvio & " WHERE NTESTATA=" & NRTESTATA & " AND CODICEAZ='" & CodAnaAzienda & "'")
                Base.Close()
                Base.Open()
                ArchiviaFile(NOMEFILE, ProgInvio, numeroprogressr, NomeFileFirmato)
            End If
        End If

        ' The truncation warning names the document and the last column size that caused a cut. It
        ' is suppressed in silent API mode.
        If Trovato = True Then
            If SilenteAPI = False Then
                MsgBox("Attenzione, le descrizioni nel dettaglio linee sono state troncate a " & len2 & " caratteri. Documento nr " & numerofattura & " del " & annoFattura, vbInformation, "Controllo:")

            End If
        End If
        ImportaFileXml = True
' Both the normal end and the rejected-issuer jumps land here to restore the cursor. The jumps
' bypass the True assignment above, so they return False.
chiudi:

        System.Windows.Forms.Cursor.Current = Cursors.Default
        Exit Function

errore:
        ' Every error resumes at the next statement. The three listed numbers are cleared
        ' silently; any other is first passed to GestioneErroreNet with its number and
        ' description.
        Select Case Err.Number
            Case 5, 13, 91
                Err.Number = 0
                Resume Next
            Case Else
                Call GestioneErroreNet(Err.Number, Err.Description, "ImportaFileXml", False)
                Err.Number = 0
                Resume Next
        End Select
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Function


End Class
