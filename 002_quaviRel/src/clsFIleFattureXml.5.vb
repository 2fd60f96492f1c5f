' Imports one received purchase invoice, given as XML or as a .p7m envelope, into the database
' opened on Base under the company CodAnaAzienda, then archives the file. The file is unwrapped if
' needed, copied to TEMP, passed through PersonalizzaXml and loaded into a DataSet whose tables
' are named after the XML elements. FatturaSemplificata decides whether the OPA* helpers or
' clsFatturaSemplificata read values straight from the file. A supplier row in T_CESSIONARIO comes
' first. Its NTESTATA, taken from NumeraTestata, keys the T_DatiGenerali header and every detail
' table written after it. State held outside the method is read and updated: DTFileImport,
' ContaFatture, DataI, DataF and the flags RappresentateFiscale, SovraScriviTutti and SilenteAPI.
Imports quaviRel.clsFIleFattureXml
Imports quaviRel.gestconservazione
Imports ADODB
Imports System.Security.Cryptography.Xml
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Security
Imports System.Collections.ObjectModel
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices.ComTypes
Imports ADODB.ObjectStateEnum
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Permissions
Imports System.Text
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.IO
Imports System.Windows
Imports System.Numerics
Imports System.Data
Imports Chilkat
Imports System.Xml.XPath
Imports System.Security.Cryptography.Pkcs
Imports System.Runtime.InteropServices
Imports GestioneErrorePA
Imports clsRaccordoGestionali.RaccordoGestionali
Imports System.Media
Imports clsSemplificataFSM10

Partial Public Class clsFIleFattureXml

    ''' <summary>
    ''' Returns False only when the buyer in the file matches no Aziende row of the current company.
    ''' It returns True when the import runs to the end or when the user chooses to skip a
    ''' duplicate. Errors the handler logs are resumed past, so True does not mean every field was
    ''' stored. DATARICEZIONE is saved as a date without time. NomeFileMT and IDSdi end up in
    ''' FILECREATIACQ, IDSdi also drives the autofattura lookup, and PROGRAMMADIORIGINE picks where
    ''' the cost account comes from.
    ''' </summary>
    Public Function ImportaFileXmlACQ(NomeFileXml As String, DATARICEZIONE As Date, PROGRAMMADIORIGINE As String, NomeFileMT As String, IDSdi As String) As Boolean
        ' Every error jumps to Errore_Renamed, which resumes at the statement after the failing
        ' one. The many unguarded reads of optional XML columns below depend on this: a missing
        ' element only skips that one assignment.
        On Error GoTo Errore_Renamed
        Dim DBTYPE As String
        DBTYPE = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        ' Set before any work so that the early Exit Function taken for an unknown buyer returns
        ' False.
        ImportaFileXmlACQ = False
        Dim NomeFileOriginale As String = ""
        ' The wait cursor is set back to default before the duplicate-skip return and before the
        ' normal end.
        Cursor.Current = Cursors.WaitCursor

        ' For a signed envelope, estraiP7m returns the path of the extracted XML, and all reading
        ' uses that path from here on. The envelope path is kept in NomeFileOriginale so the
        ' archiving step at the end can copy it next to the XML.
        If LCase(System.IO.Path.GetExtension(NomeFileXml)) = ".p7m" Then
            NomeFileOriginale = NomeFileXml
            NomeFileXml = estraiP7m(NomeFileOriginale)
        End If
        ' This flag splits every later source choice between the ordinary reader functions and
        ' clsFatturaSemplificata, including how the riepilogo rows are built.
        Dim FatturaSemplificata As Boolean = basCostanti.FatturaSempificata(NomeFileXml)

        Dim OLdt4 As New Recordset
        Dim OLdt4A As New Recordset
        ' Decoded attachments are written into this folder under CartellaDtb, with a renaming loop
        ' so that existing files are never replaced.
        Dim CartellaAllegati As String = CartellaDtb & "\Allegati"

        Dim dstFatt As New System.Data.DataSet
        Dim dtbFile As DataTable
        Dim dtrFile As DataRow
        Dim dtbDettaglioPagamento As DataTable
        Dim dtrDettaglioPagamento As DataRow

        Dim PartitaIvaCedente As String = ""
        Dim PartitaIVACedentePrestatore As String = ""
        Dim CodFiscCedente As String = ""
        Dim CodFiscCessionario As String = ""
        Dim PartitivaCessionario As String = ""
        Dim CodiceDestinatario As String = ""
        Dim IDTRASMITTENTE As String

        Dim IDT4 As Long = 0

        Dim TEMP As String = Environment.GetEnvironmentVariable("TEMP")

        ' The temp copy keeps the file's own name, so a leftover copy from an earlier run with the
        ' same name has to be removed first.
        Dim nomefiletemp As String = TEMP & "\" & System.IO.Path.GetFileName(NomeFileXml)

        ' Imported files are archived here. The folder is created on demand only when the import
        ' produced a header number.
        Dim CartellaFile As String = CartellaDtb & "\FilexmlACQ"
        ' DataFatt is a string. It starts as the current time and is replaced by the invoice date
        ' read from DatiGeneraliDocumento.
        Dim DataFatt As String = Now.ToString()

        Dim Numero As String
        Dim ContoCosto As String = ""

        Dim DescrizioneConto As String = ""

        Dim PEC As String = ""
        Dim IDSDI123 As String = ""
        ' Full deductibility is the default. It stays 100 unless the origin-specific lookup below
        ' finds a value for this supplier.
        Dim DetraibilitaIVA123 As Double = 100

        Dim FirmaXades As Boolean = False


        Dim cessionario As CessionarioCommittenteType

        Dim ddtlist() As DatiDDTType
        Dim ddtitem As DatiDDTType
        ' Starts at zero and is never reset between DDT blocks, so the R_LINEADDT rows of one
        ' invoice get one running NRIGO sequence across all its DDTs.
        Dim NumeroLineaDDT As Long
        Dim TipoDocumento As String = ""
        Dim idddt As Long = 1
        Dim contatore1 As Integer
        Dim IDAUTOFATTURA As Long = 0
        Dim ANNOAUTOFATTURA As String = ""
        Dim FatturaSempli As clsFatturaSemplificata

        ' Both readers work on the file itself, not on the temp copy, so they see the XML before
        ' PersonalizzaXml touches it. The simplified reader gives no DDT list, which later skips
        ' the line-level DDT links.
        If Not FatturaSemplificata Then

            cessionario = OPACessionarioCommittente(NomeFileXml)

            ddtlist = OPDatiDDTType(NomeFileXml)
            FirmaXades = OPAFirmaXades(NomeFileXml)

        Else
            ddtlist = Nothing
            FatturaSempli = New clsFatturaSemplificata
            FirmaXades = FatturaSempli.FirmaXades(NomeFileXml)
            FatturaSempli = Nothing

        End If
        ' File.Copy is called without overwrite, so an existing target would make it fail.
        ' Removing the old temp copy first avoids that.
        If System.IO.File.Exists(nomefiletemp) = True Then
            Kill(nomefiletemp)
        End If

        System.IO.File.Copy(NomeFileXml, nomefiletemp)

        ' PersonalizzaXml gets the temp copy and the signature flag. The DataSet is built from
        ' whatever it leaves in that copy, while NomeFileXml stays as received and is the file
        ' archived at the end.
        PersonalizzaXml(nomefiletemp, FirmaXades)

        ' ReadXml infers one table per element name. Elements with the same name in different
        ' sections land in one table in document order, which is why IdFiscaleIVA and Anagrafica
        ' are later read by row index.
        dstFatt.ReadXml(nomefiletemp)

        ' Number and date are written to the matching DTFileImport row before any database check.
        ' The list therefore shows them even when the import stops at the buyer or duplicate
        ' check.
        If VerificaTabellaImport(dstFatt, "DatiGeneraliDocumento") = True Then
            dtbFile = dstFatt.Tables("DatiGeneraliDocumento")

            If dtbFile.Rows.Count > 0 Then

                dtrFile = dtbFile.Rows(0)
                DataFatt = CDate(dtrFile("Data"))
                Numero = dtrFile("Numero")
                ' The match uses the bare file name, so the DTFileImport row is found whatever
                ' folder the file came from.
                Dim RigaFile As DataRow() = DTFileImport.Select("NOMEFILE='" & System.IO.Path.GetFileName(NomeFileXml) & "'")
                Dim DTROW As DataRow
                If RigaFile.Count > 0 Then
                    DTROW = RigaFile(0)
                    DTROW.BeginEdit()
                    DTROW("DATA") = DataFatt
                    DTROW("NUMERO") = Numero
                    DTROW.EndEdit()
                End If

            End If
        End If


        ' The SDI identifier read here is stored in FILECREATIACQ only when that row is first
        ' created.
        If FatturaSemplificata = False Then
            IDSDI123 = OPAIdentificativoSDI(NomeFileXml)

        Else
            Dim fAttA As New clsFatturaSemplificata

            IDSDI123 = fAttA.IdentificativoSDI(NomeFileXml)

            fAttA = Nothing
        End If
        ' A failure while reading the seller's VAT number only leaves PartitaIVACedentePrestatore
        ' empty. The general handler is not involved.
        On Error Resume Next
        If FatturaSemplificata = False Then
            PartitaIVACedentePrestatore = OPAPartitaIVACedentePrestatore(NomeFileXml)
        Else

            Dim fAttA As New clsFatturaSemplificata

            PartitaIVACedentePrestatore = fAttA.PartitaIVACedentePrestatore(NomeFileXml)

            fAttA = Nothing


        End If
        ' The local Resume Next is cancelled and the general handler is put back for the rest of
        ' the import.
        On Error GoTo 0
        On Error GoTo Errore_Renamed

        ' The buyer check, the duplicate check, the date range update, the header numbering and
        ' the supplier row all sit inside this block. If IdTrasmittente has no row, IDT4 stays 0
        ' and the archiving step at the end is skipped.
        dtbFile = dstFatt.Tables("IdTrasmittente")

        If dtbFile.Rows.Count > 0 Then
            Dim FrmMess As FrmMessImport
            Dim Risp As Short
            dtrFile = dtbFile.Rows(0)
            IDTRASMITTENTE = dtrFile("IdCodice")

            ' Row 0 of DatiAnagrafici is the first occurrence in the document, the seller's block,
            ' and gives the seller's codice fiscale.
            If VerificaTabellaImport(dstFatt, "DatiAnagrafici") = True Then
                dtbFile = dstFatt.Tables("DatiAnagrafici")

                If dtbFile.Rows.Count > 0 Then

                    dtrFile = dtbFile.Rows(0)

                    CodFiscCedente = dtrFile("CodiceFiscale")


                End If
            End If
            ' Row 0 of IdFiscaleIVA is likewise the seller's VAT identifier. It is stored in
            ' T_CESSIONARIO and used to look up account and deductibility history.
            If VerificaTabellaImport(dstFatt, "IdFiscaleIVA") = True Then
                dtbFile = dstFatt.Tables("IdFiscaleIVA")

                If dtbFile.Rows.Count > 0 Then

                    dtrFile = dtbFile.Rows(0)

                    PartitaIvaCedente = dtrFile("IdCodice")


                End If
            End If
            If VerificaTabellaImport(dstFatt, "DatiTrasmissione") = True Then
                dtbFile = dstFatt.Tables("DatiTrasmissione")

                If dtbFile.Rows.Count > 0 Then

                    dtrFile = dtbFile.Rows(0)

                    CodiceDestinatario = dtrFile("CodiceDestinatario")
                    PEC = dtrFile("PECDestinatario")


                End If
            End If


            ' The buyer's VAT number is one row further down when a fiscal representative block
            ' comes between seller and buyer. Without one, the rows are seller 0 and buyer 1; with
            ' one, they are seller 0, representative 1 and buyer 2.
            If VerificaTabellaImport(dstFatt, "IdFiscaleIVA") = True Then
                If RappresentateFiscale = False Then

                    dtbFile = dstFatt.Tables("IdFiscaleIVA")

                    If dtbFile.Rows.Count > 1 Then

                        dtrFile = dtbFile.Rows(1)

                        PartitivaCessionario = dtrFile("IdCodice")


                    End If
                Else
                    dtbFile = dstFatt.Tables("IdFiscaleIVA")

                    If dtbFile.Rows.Count > 2 Then

                        dtrFile = dtbFile.Rows(2)

                        PartitivaCessionario = dtrFile("IdCodice")

                    End If
                End If
            End If
            ' The same index shift applies to DatiAnagrafici when the buyer's codice fiscale is
            ' read: row 1 normally, row 2 with a representative.
            If RappresentateFiscale = False Then

                If VerificaTabellaImport(dstFatt, "DatiAnagrafici") = True Then

                    dtbFile = dstFatt.Tables("DatiAnagrafici")

                    If dtbFile.Rows.Count > 1 Then

                        dtrFile = dtbFile.Rows(1)

                        CodFiscCessionario = dtrFile("CodiceFiscale")


                    End If
                End If
            Else

                If VerificaTabellaImport(dstFatt, "DatiAnagrafici") = True Then

                    dtbFile = dstFatt.Tables("DatiAnagrafici")

                    If dtbFile.Rows.Count > 2 Then

                        dtrFile = dtbFile.Rows(2)

                        CodFiscCessionario = dtrFile("CodiceFiscale")


                    End If
                End If
            End If


            OLdt4 = New Recordset
            ' The invoice must be addressed to the current company. The VAT number is tried first
            ' and the codice fiscale second, and single quotes in the values are doubled so they
            ' stay inside the SQL literals.
            OLdt4.Open("SELECT * FROM Aziende WHERE PARTITAIVA='" & Replace(PartitivaCessionario, "'", "''") & "' AND CODICEAZ='" & CodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If OLdt4.EOF = True Then
                OLdt4.Close()
                OLdt4 = Nothing
                OLdt4 = New Recordset
                OLdt4.Open("SELECT * FROM Aziende WHERE CODICEFISCALE='" & Replace(CodFiscCessionario, "'", "''") & "' AND CODICEAZ='" & CodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                ' Neither key matched, so the file belongs to another company. The method leaves
                ' with False before any header number is taken or any row is written.
                If OLdt4.EOF = True Then
                    OLdt4.Close()
                    OLdt4 = Nothing
                    Exit Function
                End If
            End If



            OLdt4.Close()
            OLdt4 = Nothing

            ' The duplicate check matches date, number, document type, the seller's VAT number and
            ' purchase direction 'A' within the current company.
            If VerificaTabellaImport(dstFatt, "DatiGeneraliDocumento") = True Then

                dtbFile = dstFatt.Tables("DatiGeneraliDocumento")

                If dtbFile.Rows.Count > 0 Then

                    dtrFile = dtbFile.Rows(0)

                    DataFatt = CDate(dtrFile("Data"))

                    Numero = dtrFile("Numero")

                    TipoDocumento = dtrFile("TipoDocumento")

                    OLdt4 = New Recordset
                    ' For purchase documents, T_Cessionario holds the seller, as the row written
                    ' below shows, so the seller's VAT number is compared against
                    ' T_Cessionario.PARTITAIVA. The date goes through DQ and the other values are
                    ' quoted with doubled apostrophes.
                    OLdt4.Open("SELECT T_DatiGenerali.ntestata, T_DatiGenerali.NTESTATAABACO  FROM T_DatiGenerali INNER JOIN T_Cessionario ON (T_DatiGenerali.NTESTATA = T_Cessionario.NTESTATA) AND (T_DatiGenerali.CODICEAZ = T_Cessionario.CODICEAZ) WHERE  T_DatiGenerali.DATAREALE=" & DQ(CDate(DataFatt), "MM/dd/yyyy") & " AND T_DatiGenerali.NUMERO='" & Replace(Numero, "'", "''") & "' AND T_DatiGenerali.CodiceAz='" & CodAnaAzienda & "' AND T_Cessionario.PARTITAIVA='" & Replace(PartitaIVACedentePrestatore, "'", "''") & "' AND T_DATIGENERALI.TIPODOC='" & Replace(TipoDocumento, "'", "''") & "' AND T_DatiGenerali.TIPOAV='A'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                    If OLdt4.EOF = False Then


                        ' Risp decides what happens to a duplicate. SovraScriviTutti forces 0
                        ' (replace), SilenteAPI without overwrite forces 1, and otherwise the user
                        ' chooses in FrmMessImport.
                        If SovraScriviTutti = False Then


                            If SilenteAPI = False Then
                                FrmMess = New FrmMessImport
                                FrmMess.Label1.Text = "Il documento nr. " & Numero & " del " & DataFatt & " partita iva " & PartitaIVACedentePrestatore & " esiste già."
                                ' A positive NTESTATAABACO on the existing header switches the
                                ' message to warn that accounting registration would have to be
                                ' repeated. A null value keeps the plain message.
                                If IsDBNull(OLdt4.Fields("NTESTATAABACO").Value) = False Then

                                    If CDec(OLdt4.Fields("NTESTATAABACO").Value) > 0 Then

                                        FrmMess.Label1.Text = "Il documento nr. " & Numero & " del " & DataFatt & " partita iva " & PartitaIVACedentePrestatore & " è già stato registrato in contabilità/fatture acquisti. Se sovrascrivi la registrazione della fattura dovrà essere ripetuta."

                                    End If

                                End If
                                FrmMess.TopMost = True

                                FrmMess.ShowDialog()

                                ' The dialog is modal and TopMost, so the import waits here until
                                ' the user answers, and the answer is read before the form is
                                ' disposed.
                                Risp = FrmMess.RestituisciRisposta()
                                FrmMess.Dispose()

                            Else
                                Risp = 1
                            End If

                        Else

                            Risp = 0
                        End If
                        ' In case 0 the existing invoice is deleted and the import carries on. In
                        ' case 1 it carries on and keeps both. In case 2 the method stops and
                        ' still returns True, counting a skipped duplicate as handled.
                        Select Case Risp
                            Case 0
                                ' EliminaFattura receives the ntestata of the matched header, and
                                ' the import then continues with a fresh header number.
                                EliminaFattura(OLdt4.Fields("ntestata").Value)

                            Case 1

                            Case 2

                                ' Because the recordset is closed here, the close after the Select
                                ' is not reached on this path.
                                OLdt4.Close()
                                OLdt4 = Nothing
                                Cursor.Current = Cursors.Default
                                ImportaFileXmlACQ = True
                                Exit Function

                        End Select

                    End If
                    OLdt4.Close()
                    OLdt4 = Nothing
                End If

            End If
            ' ContaFatture is incremented once per invoice that passes the checks. The autofattura
            ' branch below can take it back.
            ContaFatture = ContaFatture + 1


            ' A year of 1980 in DataI marks the range as unset, so the first invoice sets it.
            ' After that, an invoice date earlier than DataI, compared on the date part only
            ' through the ShortDate round trip, replaces it.
            If Year(DataI) = 1980 Then
                DataI = CDate(DataFatt)

            Else
                If CDate(FormatDateTime(CDate(DataFatt), DateFormat.ShortDate)) < CDate(FormatDateTime(DataI, DateFormat.ShortDate)) Then
                    DataI = CDate(DataFatt)

                End If
            End If
            ' DataF mirrors DataI for the latest date. With invoices dated on the 5th, 2nd and 9th
            ' of a month, DataI ends on the 2nd and DataF on the 9th.
            If Year(DataF) = 1980 Then
                DataF = CDate(DataFatt)

            Else
                If CDate(FormatDateTime(CDate(DataFatt), DateFormat.ShortDate)) > CDate(FormatDateTime(DataF, DateFormat.ShortDate)) Then
                    DataF = CDate(DataFatt)

                End If
            End If

            ' NumeraTestata provides the key shared by this supplier row, the header and every
            ' detail row below.
            IDT4 = NumeraTestata()

            OLdt4 = New Recordset
            ' The filter NTESTATA=-2 is meant to return no rows, so the recordset is used only to
            ' AddNew with the table's schema.
            OLdt4.Open("SELECT * FROM T_CESSIONARIO WHERE NTESTATA=-2", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            OLdt4.AddNew()
            OLdt4.Fields("CODICEAZ").Value = CodAnaAzienda
            OLdt4.Fields("NTESTATA").Value = IDT4

            ' Names come from row 0 of Anagrafica, which is the seller. Simplified invoices
            ' without an Anagrafica table take them from CedentePrestatore instead.
            If VerificaTabellaImport(dstFatt, "Anagrafica") = True Then
                dtbFile = dstFatt.Tables("Anagrafica")

                If dtbFile.Rows.Count > 0 Then
                    dtrFile = dtbFile.Rows(0)
                    OLdt4.Fields("CODEORI").Value = Trim(dtrFile("CODEORI"))
                    OLdt4.Fields("TITOLO").Value = Trim(dtrFile("TITOLO"))
                    OLdt4.Fields("RAGIONESOCIALE").Value = Trim(dtrFile("Denominazione"))
                    OLdt4.Fields("NOME").Value = Trim(dtrFile("NOME"))
                    OLdt4.Fields("COGNOME").Value = Trim(dtrFile("COGNOME"))

                End If
            Else
                If FatturaSemplificata Then
                    If VerificaTabellaImport(dstFatt, "CedentePrestatore") = True Then
                        dtbFile = dstFatt.Tables("CedentePrestatore")

                        If dtbFile.Rows.Count > 0 Then
                            dtrFile = dtbFile.Rows(0)
                            OLdt4.Fields("RAGIONESOCIALE").Value = Trim(dtrFile("Denominazione"))
                            OLdt4.Fields("NOME").Value = Trim(dtrFile("NOME"))
                            OLdt4.Fields("COGNOME").Value = Trim(dtrFile("COGNOME"))

                        End If
                    End If

                End If


            End If

            ' The seller's tax codes go into the T_CESSIONARIO row, which is what the duplicate
            ' check and the history lookups later search on.
            OLdt4.Fields("CODICEFISCALE").Value = CodFiscCedente

            OLdt4.Fields("PARTITAIVA").Value = PartitaIvaCedente


            ' Carriage returns are stripped from the address. Only row 0 of Sede is used, which is
            ' the first Sede in the document.
            If VerificaTabellaImport(dstFatt, "Sede") = True Then
                dtbFile = dstFatt.Tables("Sede")

                If dtbFile.Rows.Count > 0 Then
                    dtrFile = dtbFile.Rows(0)

                    OLdt4.Fields("INDIRIZZO").Value = Replace(Trim(dtrFile("INDIRIZZO")), Chr(13), "")
                    OLdt4.Fields("NUMEROCIVICO").Value = Trim(dtrFile("NUMEROCIVICO"))

                    OLdt4.Fields("COMUNE").Value = Trim(dtrFile("COMUNE"))
                    OLdt4.Fields("CAP").Value = Trim(dtrFile("CAP"))
                    OLdt4.Fields("PROVINCIA").Value = Trim(dtrFile("PROVINCIA"))
                    OLdt4.Fields("NAZIONE").Value = Trim(dtrFile("NAZIONE"))

                End If
            End If

            If VerificaTabellaImport(dstFatt, "StabileOrganizzazione") = True Then
                dtbFile = dstFatt.Tables("StabileOrganizzazione")

                If dtbFile.Rows.Count > 0 Then
                    dtrFile = dtbFile.Rows(0)
                    OLdt4.Fields("INDIRIZZOSTABILE").Value = Trim(dtrFile("INDIRIZZO"))
                    OLdt4.Fields("NUMEROCIVICOSTABILE").Value = Trim(dtrFile("NUMEROCIVICO"))

                    OLdt4.Fields("COMUNESTABILE").Value = Trim(dtrFile("COMUNE"))
                    OLdt4.Fields("CAPSTABILE").Value = Trim(dtrFile("CAP"))
                    OLdt4.Fields("PROVINCIASTABILE").Value = Trim(dtrFile("PROVINCIA"))
                    OLdt4.Fields("NAZIONESTABILE").Value = Trim(dtrFile("NAZIONE"))

                End If
            End If


            OLdt4.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = ""

            ' Row 1 of IdFiscaleIVA holds the representative only when RappresentateFiscale is
            ' set. The VAT code is cut to the column's DefinedSize so a long value cannot overflow
            ' the field.
            If VerificaTabellaImport(dstFatt, "IdFiscaleIVA") = True Then
                dtbFile = dstFatt.Tables("IdFiscaleIVA")

                If RappresentateFiscale = True Then

                    If dtbFile.Rows.Count > 1 Then

                        dtrFile = dtbFile.Rows(1)


                        OLdt4.Fields("PARTITAIVARF").Value = Trim(Microsoft.VisualBasic.Mid(dtrFile("IdCodice"), 1, OLdt4.Fields("PARTITAIVARF").DefinedSize))
                        OLdt4.Fields("NAZIONERF").Value = Trim(dtrFile("IdPaese"))

                    End If
                End If
            End If


            Dim PrimoRappPresente As Boolean = False

            ' Resume Next lets any of the three name columns be missing. Fields still DBNull
            ' afterwards are set to an empty string.
            If VerificaTabellaImport(dstFatt, "Anagrafica") = True Then
                dtbFile = dstFatt.Tables("Anagrafica")

                If RappresentateFiscale = True Then

                    If dtbFile.Rows.Count > 1 Then
                        PrimoRappPresente = True
                        dtrFile = dtbFile.Rows(1)

                        On Error Resume Next
                        OLdt4.Fields("RAGIONESOCIALERF").Value = Trim(dtrFile("denominazione"))
                        OLdt4.Fields("NOMERF").Value = Trim(dtrFile("nome"))
                        OLdt4.Fields("COGNOMERF").Value = Trim(dtrFile("cognome"))


                        If IsDBNull(OLdt4.Fields("RAGIONESOCIALERF").Value) Then OLdt4.Fields("RAGIONESOCIALERF").Value = ""
                        If IsDBNull(OLdt4.Fields("NOMERF").Value) Then OLdt4.Fields("NOMERF").Value = ""
                        If IsDBNull(OLdt4.Fields("COGNOMERF").Value) Then OLdt4.Fields("COGNOMERF").Value = ""


                        ' The error number is cleared so that nothing raised under Resume Next is
                        ' still pending when the general handler is restored.
                        Err.Number = 0

                        On Error GoTo Errore_Renamed

                    End If
                End If
            End If

            OLdt4.Fields("PROGRESSIVOINVIO").Value = 0

            ' CONTROLLOSTRINGENULLE is run on the record before every Update in this method, here
            ' on the supplier row.
            CONTROLLOSTRINGENULLE(OLdt4)

            OLdt4.Update()
            OLdt4.Close()
            OLdt4 = Nothing
        End If

        ' Both values are reset here, so they are decided only by the origin-specific lookup that
        ' follows.
        ContoCosto = ""
        DetraibilitaIVA123 = 100

        Select Case PROGRAMMADIORIGINE

            Case "ENTERPRISE"

                ' For this origin, account, deductibility and account description come from
                ' clsRaccordoGestionali, keyed by the seller's VAT number and codice fiscale.
                Dim RaccordoGestionali As New clsRaccordoGestionali.RaccordoGestionali

                ContoCosto = RaccordoGestionali.ContodiCostoFornitoreEnterprise(PartitaIvaCedente, CodFiscCedente)

                DetraibilitaIVA123 = RaccordoGestionali.DetraibilitaIVAFornitoreEnterprise(PartitaIvaCedente, CodFiscCedente)

                DescrizioneConto = RaccordoGestionali.DescrizioneContoEnterprise(ContoCosto)

                RaccordoGestionali = Nothing
                ' VerificaAutoFatturaEnterprise returns a Collection, which is 1-based: item 1 is
                ' the linked id and item 2 the year. Both go into NTESTATAABACO and ANNOABACO.
                Dim TUTTO1 As Collection = basCostanti.VerificaAutoFatturaEnterprise(IDSdi)
                If TUTTO1.Count > 0 Then

                    IDAUTOFATTURA = TUTTO1(1)
                    ANNOAUTOFATTURA = TUTTO1(2)
                    If IDAUTOFATTURA <> 0 Then
                        ' A nonzero linked id undoes the earlier ContaFatture increment, so such
                        ' invoices are not counted.
                        ContaFatture = ContaFatture - 1
                    End If
                End If

            ' Other origins reuse this database's own history for the same seller within the
            ' company.
            Case Else

                Dim NtestataFatt As Long = 0

                OLdt4 = New Recordset

                ' TOP 1 with ORDER BY NTESTATA DESC picks the most recent invoice of this seller.
                ' If the seller has headers 12 and 40, CONTO comes from 40. With no history,
                ' ContoCosto stays empty.
                OLdt4.Open("SELECT TOP 1 T_DatiGenerali.CONTO, T_DatiGenerali.NTESTATA FROM T_DatiGenerali INNER JOIN T_Cessionario ON (T_DatiGenerali.CODICEAZ = T_Cessionario.CODICEAZ) AND (T_DatiGenerali.NTESTATA = T_Cessionario.NTESTATA) WHERE T_Cessionario.CODICEFISCALE='" & Replace(CodFiscCedente, "'", "''") & "' AND T_Cessionario.PARTITAIVA='" & Replace(PartitaIvaCedente, "'", "''") & "' AND T_Cessionario.CodiceAz='" & CodAnaAzienda & "' ORDER BY T_Cessionario.NTESTATA DESC", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)


                If OLdt4.EOF Then

                Else

                    If IsDBNull(OLdt4.Fields("CONTO").Value) = False Then
                        ContoCosto = OLdt4.Fields("CONTO").Value
                    End If

                    If IsDBNull(OLdt4.Fields("CONTO").Value) = False Then
                        ContoCosto = OLdt4.Fields("CONTO").Value
                    End If

                    NtestataFatt = OLdt4.Fields("NTESTATA").Value
                End If
                OLdt4.Close()
                OLdt4 = Nothing
                ' The account description is taken from the line rows of that same recent invoice.
                ' The first row the recordset returns supplies it.
                If NtestataFatt > 0 Then
                    OLdt4 = New Recordset

                    OLdt4.Open("SELECT * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & NtestataFatt & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                    If OLdt4.EOF Then

                    Else
                        If IsDBNull(OLdt4.Fields("CONTODESCRIZIONE").Value) = False Then
                            DescrizioneConto = OLdt4.Fields("CONTODESCRIZIONE").Value
                        End If
                    End If
                    OLdt4.Close()
                    OLdt4 = Nothing
                End If

                OLdt4 = New Recordset

                ' Deductibility is taken from the most recent riepilogo of this seller and falls
                ' back to 100 when there is none or the value is null.
                OLdt4.Open("SELECT TOP 1 R_DATIRIEPILOGO.DETRAIBILE FROM R_DATIRIEPILOGO INNER JOIN T_Cessionario ON (R_DATIRIEPILOGO.CODICEAZ = T_Cessionario.CODICEAZ) AND (R_DATIRIEPILOGO.NTESTATA = T_Cessionario.NTESTATA) WHERE T_Cessionario.CODICEFISCALE='" & Replace(CodFiscCedente, "'", "''") & "' AND T_Cessionario.PARTITAIVA='" & Replace(PartitaIvaCedente, "'", "''") & "' AND T_Cessionario.CodiceAz='" & CodAnaAzienda & "' ORDER BY T_Cessionario.NTESTATA DESC", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)


                If OLdt4.EOF Then

                Else
                    If IsDBNull(OLdt4.Fields("DETRAIBILE").Value) = False Then
                        DetraibilitaIVA123 = OLdt4.Fields("DETRAIBILE").Value
                    End If
                End If
                OLdt4.Close()
                OLdt4 = Nothing

        End Select


        OLdt4 = New Recordset
        ' The header T_DatiGenerali is opened on the new key, which has no rows yet, so AddNew
        ' starts from empty. Optional fields are preset to empty strings so that a missing
        ' element, whose assignment the handler skips, still leaves a value.
        OLdt4.Open("SELECT * FROM T_DatiGenerali WHERE NTESTATA=" & IDT4 & " AND CodiceAz='" & CodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        OLdt4.AddNew()
        OLdt4.Fields("TIPOAV").Value = "A"
        OLdt4.Fields("NTESTATA").Value = IDT4
        OLdt4.Fields("CODICEAZ").Value = CodAnaAzienda

        OLdt4.Fields("PROGRESSIVOINVIO").Value = 0
        OLdt4.Fields("ERRORI").Value = 0
        OLdt4.Fields("LETTO").Value = False

        OLdt4.Fields("IMPORTOBOLLO").Value = ""
        OLdt4.Fields("TIPORITENUTA").Value = ""
        OLdt4.Fields("IMPORTORITENUTA").Value = ""
        OLdt4.Fields("ALIQUOTARITENUTA").Value = ""
        OLdt4.Fields("CAUSALEPAGAMENTO").Value = ""

        OLdt4.Fields("NUMEROBOLLO").Value = ""
        OLdt4.Fields("IMPORTOTOTALEDOCUMENTO").Value = ""
        OLdt4.Fields("ARROTONDAMENTO").Value = ""
        OLdt4.Fields("CAUSALE").Value = ""

        OLdt4.Fields("ART73").Value = ""
        OLdt4.Fields("NUMEROFATTURAPRINCIPALE").Value = ""
        OLdt4.Fields("DATAFATTURAPRINCIPALE").Value = ""
        OLdt4.Fields("NORMADIRIFERIMENTO").Value = ""

        OLdt4.Fields("RIFERIMENTOFASE1").Value = ""
        OLdt4.Fields("RIFERIMENTOFASE2").Value = ""
        OLdt4.Fields("RIFERIMENTOFASE3").Value = ""
        OLdt4.Fields("RIFERIMENTOFASE4").Value = ""
        OLdt4.Fields("RIFERIMENTOFASE5").Value = ""
        OLdt4.Fields("RIFERIMENTOFASE6").Value = ""

        OLdt4.Fields("VEICOLODATA").Value = ""
        OLdt4.Fields("VEICOLOTOTALEPERCORSO").Value = ""

        OLdt4.Fields("conto").Value = ContoCosto
        ' The same deductibility is later repeated on every riepilogo row of this invoice.
        OLdt4.Fields("DETRAIBILE").Value = DetraibilitaIVA123

        ' The ShortDate round trip drops the time, so a reception timestamp in the afternoon is
        ' stored as midnight of the same day.
        OLdt4.Fields("DATARICEZIONE").Value = CDate(FormatDateTime(DATARICEZIONE, DateFormat.ShortDate))
        ' A linked autofattura id is stored here. The duplicate check reads this field on later
        ' imports to decide which warning to show.
        OLdt4.Fields("NTESTATAABACO").Value = IDAUTOFATTURA
        OLdt4.Fields("ANNOABACO").Value = ANNOAUTOFATTURA

        If VerificaTabellaImport(dstFatt, "FatturaPrincipale") = True Then
            dtbFile = dstFatt.Tables("FatturaPrincipale")
            If dtbFile.Rows.Count > 0 Then
                dtrFile = dtbFile.Rows(0)

                OLdt4.Fields("NUMEROFATTURAPRINCIPALE").Value = Trim(dtrFile("NUMEROFATTURAPRINCIPALE"))
                OLdt4.Fields("DATAFATTURAPRINCIPALE").Value = CDate(Trim(dtrFile("DATAFATTURAPRINCIPALE")))

            End If
        End If

        If VerificaTabellaImport(dstFatt, "DatiGeneraliDocumento") = True Then
            dtbFile = dstFatt.Tables("DatiGeneraliDocumento")

            If dtbFile.Rows.Count > 0 Then
                '<DatiGeneraliDocumento>

                dtrFile = dtbFile.Rows(0)

                OLdt4.Fields("TIPODOC").Value = Trim(dtrFile("TipoDocumento"))
                OLdt4.Fields("DIVISA").Value = Trim(dtrFile("Divisa"))
                ' DATA and DATAREALE both get the document date without time. DATAREALE is the
                ' column the duplicate check compares.
                OLdt4.Fields("DATA").Value = CDate(FormatDateTime(CDate(Trim(dtrFile("Data"))), DateFormat.ShortDate))

                OLdt4.Fields("DATAREALE").Value = CDate(FormatDateTime(CDate(Trim(dtrFile("Data"))), DateFormat.ShortDate))

                OLdt4.Fields("NUMERO").Value = Trim(dtrFile("Numero"))

                ' Mid with DefinedSize cuts the total to the column width. With a width of 15, a
                ' total like 1234.56 goes in unchanged and only longer strings are shortened.
                OLdt4.Fields("IMPORTOTOTALEDOCUMENTO").Value = Trim(Microsoft.VisualBasic.Mid(Trim(dtrFile("IMPORTOTOTALEDOCUMENTO")), 1, OLdt4.Fields("IMPORTOTOTALEDOCUMENTO").DefinedSize))

                OLdt4.Fields("ARROTONDAMENTO").Value = Trim(dtrFile("ARROTONDAMENTO"))

                ' CAUSALE is limited to its first 200 characters. LeggiCauisali then gets the open
                ' header record and the file path.
                OLdt4.Fields("CAUSALE").Value = Microsoft.VisualBasic.Mid(Trim(dtrFile("CAUSALE")), 1, 200)

                LeggiCauisali(OLdt4, NomeFileXml)


                OLdt4.Fields("ART73").Value = Trim(dtrFile("ART73"))
            End If
        End If

        ' The first DatiRitenuta row fills the header fields. Any further rows go to
        ' R_DatiRitenuta.
        If VerificaTabellaImport(dstFatt, "DatiRitenuta") = True Then
            dtbFile = dstFatt.Tables("DatiRitenuta")

            If dtbFile.Rows.Count > 0 Then

                dtrFile = dtbFile.Rows(0)

                OLdt4.Fields("TIPORITENUTA").Value = Trim(dtrFile("TipoRitenuta"))
                OLdt4.Fields("IMPORTORITENUTA").Value = Trim(dtrFile("IMPORTORITENUTA"))
                OLdt4.Fields("ALIQUOTARITENUTA").Value = Trim(dtrFile("ALIQUOTARITENUTA"))
                OLdt4.Fields("CAUSALEPAGAMENTO").Value = Trim(dtrFile("CAUSALEPAGAMENTO"))

            End If

            If dtbFile.Rows.Count > 1 Then
                OLdt4A = New Recordset
                OLdt4A.Open("SELECT * FROM R_DatiRitenuta WHERE NTESTATA=" & IDT4 & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                ' NRIGO here is the DataTable index, so with three ritenuta rows the header takes
                ' row 0 and R_DatiRitenuta receives NRIGO 1 and 2.
                For contatore1 = 1 To dtbFile.Rows.Count - 1
                    dtrFile = dtbFile.Rows(contatore1)

                    OLdt4A.AddNew()
                    OLdt4A.Fields("CODICEAZ").Value = CodAnaAzienda
                    OLdt4A.Fields("NTestata").Value = IDT4
                    OLdt4A.Fields("NRIGO").Value = contatore1
                    OLdt4A.Fields("TIPORITENUTA").Value = dtrFile("TipoRitenuta")
                    OLdt4A.Fields("IMPORTORITENUTA").Value = dtrFile("IMPORTORITENUTA")
                    OLdt4A.Fields("ALIQUOTARITENUTA").Value = dtrFile("ALIQUOTARITENUTA")
                    OLdt4A.Fields("CAUSALEPAGAMENTO").Value = dtrFile("CAUSALEPAGAMENTO")
                    CONTROLLOSTRINGENULLE(OLdt4A)

                    OLdt4A.Update()


                Next

                OLdt4A.Close()
                OLdt4A = Nothing
            End If
        End If

        If VerificaTabellaImport(dstFatt, "DatiBollo") = True Then

            dtbFile = dstFatt.Tables("DatiBollo")

            If dtbFile.Rows.Count > 0 Then

                dtrFile = dtbFile.Rows(0)

                OLdt4.Fields("IMPORTOBOLLO").Value = Trim(dtrFile("IMPORTOBOLLO"))
                OLdt4.Fields("NUMEROBOLLO").Value = Trim(dtrFile("BolloVirtuale"))


            End If
        End If


        If VerificaTabellaImport(dstFatt, "DatiSAL") = True Then


            dtbFile = dstFatt.Tables("DatiSAL")

            If dtbFile.Rows.Count > 0 Then
                ' At most six SAL phases fit into RIFERIMENTOFASE1 to RIFERIMENTOFASE6. With eight
                ' DatiSAL rows, rows 7 and 8 are dropped.
                For contatore1 = 1 To Math.Min(6, dtbFile.Rows.Count)
                    dtrFile = dtbFile.Rows(contatore1 - 1)
                    OLdt4.Fields("RIFERIMENTOFASE" & contatore1.ToString()).Value = Trim(dtrFile("RiferimentoFase"))
                Next
            End If

        End If

        If VerificaTabellaImport(dstFatt, "DatiVeicoli") = True Then

            dtbFile = dstFatt.Tables("DatiVeicoli")

            If dtbFile.Rows.Count > 0 Then
                dtrFile = dtbFile.Rows(0)
                OLdt4.Fields("VEICOLODATA").Value = Trim(dtrFile("Data"))
                OLdt4.Fields("VEICOLOTOTALEPERCORSO").Value = Trim(dtrFile("TotalePercorso"))
            End If

        End If


        CONTROLLOSTRINGENULLE(OLdt4)

        ' The header is saved before any detail rows are written under the same NTESTATA.
        OLdt4.Update()
        OLdt4.Close()
        OLdt4 = Nothing

        OLdt4 = New Recordset
        ' Every goods or service line of the invoice gets the same ContoCosto and the first 50
        ' characters of DescrizioneConto.
        OLdt4.Open("SELECT * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & IDT4 & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        If VerificaTabellaImport(dstFatt, "DettaglioLinee") = True Then
            dtbFile = dstFatt.Tables("DettaglioLinee")
            For contatore1 = 0 To dtbFile.Rows.Count - 1
                dtrFile = dtbFile.Rows(contatore1)


                OLdt4.AddNew()
                OLdt4.Fields("NTESTATA").Value = IDT4

                OLdt4.Fields("codiceaz").Value = CodAnaAzienda

                OLdt4.Fields("NUMEROLINEA").Value = Trim(dtrFile("NumeroLinea"))
                OLdt4.Fields("DESCRIZIONE").Value = Microsoft.VisualBasic.Mid(Trim(dtrFile("Descrizione")), 1, OLdt4.Fields("DESCRIZIONE").DefinedSize)

                OLdt4.Fields("PREZZOUNITARIO").Value = Trim(dtrFile("PrezzoUnitario"))
                ' As in the header, the optional columns are first set to empty strings and then
                ' overwritten, so a missing XML column leaves the empty value in place.
                OLdt4.Fields("TIPOCESSIONEPRESTAZIONE").Value = ""

                OLdt4.Fields("PREZZOTOTALE").Value = Trim(dtrFile("PrezzoTotale"))
                OLdt4.Fields("ALIQUOTAIVA").Value = Trim(dtrFile("AliquotaIVA"))

                OLdt4.Fields("RITENUTA").Value = ""
                OLdt4.Fields("NATURA").Value = ""
                OLdt4.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = ""
                OLdt4.Fields("QTA").Value = ""
                OLdt4.Fields("UM").Value = ""
                OLdt4.Fields("DATAINIZIOPERIODO").Value = ""
                OLdt4.Fields("DATAFINEPERIODO").Value = ""
                OLdt4.Fields("conto").Value = ContoCosto
                OLdt4.Fields("contoDESCRIZIONE").Value = Microsoft.VisualBasic.Mid(DescrizioneConto, 1, 50)

                OLdt4.Fields("TIPOCESSIONEPRESTAZIONE").Value = Trim(dtrFile("TIPOCESSIONEPRESTAZIONE"))

                OLdt4.Fields("RITENUTA").Value = Trim(dtrFile("RITENUTA"))
                OLdt4.Fields("NATURA").Value = Trim(dtrFile("NATURA"))
                OLdt4.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = Trim(dtrFile("RIFERIMENTOAMMINISTRAZIONE"))
                ' Quantity is cut to the column width. The period dates are stored in ShortDate
                ' text, and if they are missing, CDate fails and the empty preset stays.
                OLdt4.Fields("QTA").Value = Microsoft.VisualBasic.Mid(Trim(dtrFile("Quantita")), 1, OLdt4.Fields("QTA").DefinedSize)
                OLdt4.Fields("UM").Value = Trim(dtrFile("UnitaMisura"))
                OLdt4.Fields("DATAINIZIOPERIODO").Value = FormatDateTime(CDate(Trim(dtrFile("DATAINIZIOPERIODO"))), DateFormat.ShortDate)
                OLdt4.Fields("DATAFINEPERIODO").Value = FormatDateTime(CDate(Trim(dtrFile("DATAFINEPERIODO"))), DateFormat.ShortDate)
                CONTROLLOSTRINGENULLE(OLdt4)

                OLdt4.Update()
            Next


        End If

        OLdt4.Close()
        OLdt4 = Nothing
        OLdt4 = New Recordset
        OLdt4.Open("SELECT * FROM R_altriDatiGestionali WHERE NTESTATA=" & IDT4 & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        If VerificaTabellaImport(dstFatt, "AltriDatiGestionali") = True Then
            dtbFile = dstFatt.Tables("AltriDatiGestionali")
            For contatore1 = 0 To dtbFile.Rows.Count - 1
                dtrFile = dtbFile.Rows(contatore1)


                OLdt4.AddNew()


                OLdt4.Fields("CODICEAZ").Value = CodAnaAzienda
                OLdt4.Fields("NTESTATA").Value = IDT4

                OLdt4A = New Recordset
                ' The NRIGO column of the XML row is matched against NUMEROLINEA of the lines just
                ' written. If a line matches, its stored NRIGO becomes NRIGOPRINCIPALE; otherwise
                ' the raw value is kept.
                OLdt4A.Open("SELECT * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & IDT4 & " AND CODICEAZ='" & CodAnaAzienda & "' AND NUMEROLINEA='" & Replace(Trim(dtrFile("NRIGO")), "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                If OLdt4A.EOF = False Then
                    OLdt4.Fields("NRIGOPRINCIPALE").Value = OLdt4A.Fields("NRIGO").Value
                Else
                    OLdt4.Fields("NRIGOPRINCIPALE").Value = dtrFile("NRIGO")
                End If
                OLdt4A.Close()
                OLdt4A = Nothing
                ' NRIGO numbers these rows from 1 in table order, separate from the line they
                ' point to.
                OLdt4.Fields("NRIGO").Value = contatore1 + 1
                OLdt4.Fields("TIPODATO").Value = ""
                OLdt4.Fields("RIFERIMENTOTESTO").Value = ""
                OLdt4.Fields("RIFERIMENTONUMERO").Value = ""
                OLdt4.Fields("RIFERIMENTODATA").Value = ""
                OLdt4.Fields("TIPODATO").Value = Trim(Microsoft.VisualBasic.Mid(dtrFile("TIPODATO"), 1, OLdt4.Fields("TIPODATO").DefinedSize))
                OLdt4.Fields("RIFERIMENTOTESTO").Value = Trim(Microsoft.VisualBasic.Mid(dtrFile("RIFERIMENTOTESTO"), 1, OLdt4.Fields("RIFERIMENTOTESTO").DefinedSize))
                OLdt4.Fields("RIFERIMENTONUMERO").Value = Trim(Microsoft.VisualBasic.Mid(dtrFile("RIFERIMENTONUMERO"), 1, OLdt4.Fields("RIFERIMENTONUMERO").DefinedSize))
                OLdt4.Fields("RIFERIMENTODATA").Value = Trim(Microsoft.VisualBasic.Mid(dtrFile("RIFERIMENTODATA"), 1, OLdt4.Fields("RIFERIMENTODATA").DefinedSize))

                CONTROLLOSTRINGENULLE(OLdt4)

                OLdt4.Update()
            Next
            OLdt4.Close()
            OLdt4 = Nothing
        End If

        OLdt4 = New Recordset
        ' Article codes keep the raw NRIGO value of the XML row as NRIGOPRINCIPALE and get their
        ' own numbering starting at 1.
        OLdt4.Open("SELECT * FROM R_Articolifornitore WHERE NTESTATA=" & IDT4 & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        If VerificaTabellaImport(dstFatt, "CodiceArticolo") = True Then
            dtbFile = dstFatt.Tables("CodiceArticolo")
            For contatore1 = 0 To dtbFile.Rows.Count - 1
                dtrFile = dtbFile.Rows(contatore1)


                OLdt4.AddNew()



                OLdt4.Fields("CODICEAZ").Value = CodAnaAzienda
                OLdt4.Fields("NTESTATA").Value = IDT4

                OLdt4.Fields("NRIGOPRINCIPALE").Value = dtrFile("NRIGO")


                OLdt4.Fields("NRIGO").Value = contatore1 + 1

                OLdt4.Fields("CODICETIPO").Value = ""
                OLdt4.Fields("CODICEVALORE").Value = ""
                OLdt4.Fields("CODICETIPO").Value = Trim(dtrFile("CODICETIPO"))
                OLdt4.Fields("CODICEVALORE").Value = Trim(dtrFile("CODICEVALORE"))
                CONTROLLOSTRINGENULLE(OLdt4)

                OLdt4.Update()
            Next
        End If
        OLdt4.Close()
        OLdt4 = Nothing


        OLdt4 = New Recordset
        OLdt4.Open("SELECT * FROM R_Cassa_previdenziale WHERE NTESTATA=" & IDT4 & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        If VerificaTabellaImport(dstFatt, "DatiCassaPrevidenziale") = True Then

            dtbFile = dstFatt.Tables("DatiCassaPrevidenziale")

            For contatore1 = 0 To dtbFile.Rows.Count - 1

                dtrFile = dtbFile.Rows(contatore1)

                OLdt4.AddNew()
                OLdt4.Fields("CODICEAZ").Value = CodAnaAzienda
                OLdt4.Fields("NTestata").Value = IDT4
                ' Unlike the other detail tables, cassa rows are numbered from 0 here, taken
                ' straight from the loop index.
                OLdt4.Fields("NRIGO").Value = contatore1
                OLdt4.Fields("TIPOCASSA").Value = ""
                OLdt4.Fields("ALIQUOTA").Value = ""
                OLdt4.Fields("IMPORTOCASSA").Value = ""
                OLdt4.Fields("IMPONIBILECASSA").Value = ""
                OLdt4.Fields("ALIQUOTAIVA").Value = ""
                OLdt4.Fields("RITENUTA").Value = False
                OLdt4.Fields("NATURA").Value = ""
                OLdt4.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = ""

                OLdt4.Fields("TIPOCASSA").Value = Trim(dtrFile("TipoCassa"))
                OLdt4.Fields("ALIQUOTA").Value = Trim(dtrFile("AlCassa"))
                OLdt4.Fields("IMPORTOCASSA").Value = Trim(dtrFile("ImportoContributoCassa"))

                OLdt4.Fields("IMPONIBILECASSA").Value = Trim(dtrFile("ImponibileCassa"))
                OLdt4.Fields("ALIQUOTAIVA").Value = Trim(dtrFile("AliquotaIVA"))

                OLdt4.Fields("RITENUTA").Value = False

                ' RITENUTA becomes True only when the column exists and holds exactly SI. Any
                ' other value leaves False.
                If VerificaCampoImport(dtrFile, "Ritenuta") = True Then
                    If dtrFile("Ritenuta") = "SI" Then
                        OLdt4.Fields("RITENUTA").Value = True
                    End If
                End If

                OLdt4.Fields("NATURA").Value = Trim(dtrFile("NATURA"))

                OLdt4.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = Trim(dtrFile("RIFERIMENTOAMMINISTRAZIONE"))
                CONTROLLOSTRINGENULLE(OLdt4)

                OLdt4.Update()

            Next


        End If

        OLdt4.Close()
        OLdt4 = Nothing

        OLdt4 = New Recordset
        ' Contracts, conventions, linked invoices, orders and receptions share one layout.
        ' IdDocumento goes to NUMEROORDINE, Data to DATAORDINE, and NRIGO runs from 1.
        OLdt4.Open("SELECT * FROM R_Contratti WHERE NTESTATA=" & IDT4 & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        If VerificaTabellaImport(dstFatt, "DatiContratto") = True Then
            dtbFile = dstFatt.Tables("DatiContratto")
            For contatore1 = 0 To dtbFile.Rows.Count - 1
                dtrFile = dtbFile.Rows(contatore1)

                OLdt4.AddNew()
                OLdt4.Fields("NTESTATA").Value = IDT4
                OLdt4.Fields("CODICEAZ").Value = CodAnaAzienda
                OLdt4.Fields("NRIGO").Value = contatore1 + 1

                OLdt4.Fields("RIFERIMENTONUMEROLINEA").Value = ""
                OLdt4.Fields("NUMEROORDINE").Value = ""
                OLdt4.Fields("DATAORDINE").Value = ""
                OLdt4.Fields("NUMITEM").Value = ""
                OLdt4.Fields("CODICECOMMESSACONVENZIONE").Value = ""
                OLdt4.Fields("CODICECUP").Value = ""
                OLdt4.Fields("CODICECIG").Value = ""


                OLdt4.Fields("RIFERIMENTONUMEROLINEA").Value = Trim(dtrFile("RIFERIMENTONUMEROLINEA"))
                OLdt4.Fields("NUMEROORDINE").Value = Trim(dtrFile("IdDocumento"))
                OLdt4.Fields("DATAORDINE").Value = Trim(dtrFile("Data"))

                OLdt4.Fields("NUMITEM").Value = Trim(dtrFile("NUMITEM"))
                OLdt4.Fields("CODICECOMMESSACONVENZIONE").Value = Trim(dtrFile("CODICECOMMESSACONVENZIONE"))
                OLdt4.Fields("CODICECUP").Value = Trim(dtrFile("CODICECUP"))
                OLdt4.Fields("CODICECIG").Value = Trim(dtrFile("CODICECIG"))

                CONTROLLOSTRINGENULLE(OLdt4)

                OLdt4.Update()
            Next
        End If

        OLdt4.Close()
        OLdt4 = Nothing

        OLdt4 = New Recordset
        ' Same mapping as for contracts, applied to DatiConvenzione rows.
        OLdt4.Open("SELECT * FROM R_Convenzioni WHERE NTESTATA=" & IDT4 & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        If VerificaTabellaImport(dstFatt, "DatiConvenzione") = True Then
            dtbFile = dstFatt.Tables("DatiConvenzione")
            For contatore1 = 0 To dtbFile.Rows.Count - 1
                dtrFile = dtbFile.Rows(contatore1)

                OLdt4.AddNew()
                OLdt4.Fields("NTESTATA").Value = IDT4
                OLdt4.Fields("CODICEAZ").Value = CodAnaAzienda
                OLdt4.Fields("NRIGO").Value = contatore1 + 1

                OLdt4.Fields("RIFERIMENTONUMEROLINEA").Value = ""
                OLdt4.Fields("NUMEROORDINE").Value = ""
                OLdt4.Fields("DATAORDINE").Value = ""
                OLdt4.Fields("NUMITEM").Value = ""
                OLdt4.Fields("CODICECOMMESSACONVENZIONE").Value = ""
                OLdt4.Fields("CODICECUP").Value = ""
                OLdt4.Fields("CODICECIG").Value = ""
                OLdt4.Fields("RIFERIMENTONUMEROLINEA").Value = Trim(dtrFile("RIFERIMENTONUMEROLINEA"))
                OLdt4.Fields("NUMEROORDINE").Value = Trim(dtrFile("IdDocumento"))
                OLdt4.Fields("DATAORDINE").Value = Trim(dtrFile("Data"))

                OLdt4.Fields("NUMITEM").Value = Trim(dtrFile("NUMITEM"))
                OLdt4.Fields("CODICECOMMESSACONVENZIONE").Value = Trim(dtrFile("CODICECOMMESSACONVENZIONE"))
                OLdt4.Fields("CODICECUP").Value = Trim(dtrFile("CODICECUP"))
                OLdt4.Fields("CODICECIG").Value = Trim(dtrFile("CODICECIG"))
                CONTROLLOSTRINGENULLE(OLdt4)
                OLdt4.Update()
            Next

        End If
        OLdt4.Close()
        OLdt4 = Nothing

        OLdt4 = New Recordset
        ' Same mapping as for contracts, applied to DatiFattureCollegate rows.
        OLdt4.Open("SELECT * FROM R_Fatturecollegate WHERE NTESTATA=" & IDT4 & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        If VerificaTabellaImport(dstFatt, "DatiFattureCollegate") = True Then
            dtbFile = dstFatt.Tables("DatiFattureCollegate")
            For contatore1 = 0 To dtbFile.Rows.Count - 1
                dtrFile = dtbFile.Rows(contatore1)

                OLdt4.AddNew()
                OLdt4.Fields("NTESTATA").Value = IDT4
                OLdt4.Fields("CODICEAZ").Value = CodAnaAzienda
                OLdt4.Fields("NRIGO").Value = contatore1 + 1

                OLdt4.Fields("RIFERIMENTONUMEROLINEA").Value = ""
                OLdt4.Fields("NUMEROORDINE").Value = ""
                OLdt4.Fields("DATAORDINE").Value = ""
                OLdt4.Fields("NUMITEM").Value = ""
                OLdt4.Fields("CODICECOMMESSACONVENZIONE").Value = ""
                OLdt4.Fields("CODICECUP").Value = ""
                OLdt4.Fields("CODICECIG").Value = ""
                OLdt4.Fields("RIFERIMENTONUMEROLINEA").Value = Trim(dtrFile("RIFERIMENTONUMEROLINEA"))
                OLdt4.Fields("NUMEROORDINE").Value = Trim(dtrFile("IdDocumento"))
                OLdt4.Fields("DATAORDINE").Value = Trim(dtrFile("Data"))

                OLdt4.Fields("NUMITEM").Value = Trim(dtrFile("NUMITEM"))
                OLdt4.Fields("CODICECOMMESSACONVENZIONE").Value = Trim(dtrFile("CODICECOMMESSACONVENZIONE"))
                OLdt4.Fields("CODICECUP").Value = Trim(dtrFile("CODICECUP"))
                OLdt4.Fields("CODICECIG").Value = Trim(dtrFile("CODICECIG"))
                CONTROLLOSTRINGENULLE(OLdt4)
                OLdt4.Update()
            Next

        End If
        OLdt4.Close()
        OLdt4 = Nothing

        OLdt4 = New Recordset

        ' Same mapping as for contracts, applied to DatiOrdineAcquisto rows.
        OLdt4.Open("SELECT * FROM R_Ordini WHERE NTESTATA=" & IDT4 & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        If VerificaTabellaImport(dstFatt, "DatiOrdineAcquisto") = True Then

            dtbFile = dstFatt.Tables("DatiOrdineAcquisto")

            For contatore1 = 0 To dtbFile.Rows.Count - 1
                dtrFile = dtbFile.Rows(contatore1)

                OLdt4.AddNew()
                OLdt4.Fields("NTESTATA").Value = IDT4
                OLdt4.Fields("CODICEAZ").Value = CodAnaAzienda
                OLdt4.Fields("NRIGO").Value = contatore1 + 1

                OLdt4.Fields("RIFERIMENTONUMEROLINEA").Value = ""
                OLdt4.Fields("NUMEROORDINE").Value = ""
                OLdt4.Fields("DATAORDINE").Value = ""
                OLdt4.Fields("NUMITEM").Value = ""
                OLdt4.Fields("CODICECOMMESSACONVENZIONE").Value = ""
                OLdt4.Fields("CODICECUP").Value = ""
                OLdt4.Fields("CODICECIG").Value = ""
                OLdt4.Fields("RIFERIMENTONUMEROLINEA").Value = Trim(dtrFile("RIFERIMENTONUMEROLINEA"))
                OLdt4.Fields("NUMEROORDINE").Value = Trim(dtrFile("IdDocumento"))
                OLdt4.Fields("DATAORDINE").Value = Trim(dtrFile("Data"))

                OLdt4.Fields("NUMITEM").Value = Trim(dtrFile("NUMITEM"))
                OLdt4.Fields("CODICECOMMESSACONVENZIONE").Value = Trim(dtrFile("CODICECOMMESSACONVENZIONE"))
                OLdt4.Fields("CODICECUP").Value = Trim(dtrFile("CODICECUP"))
                OLdt4.Fields("CODICECIG").Value = Trim(dtrFile("CODICECIG"))
                CONTROLLOSTRINGENULLE(OLdt4)
                OLdt4.Update()
            Next

        End If
        OLdt4.Close()
        OLdt4 = Nothing

        OLdt4 = New Recordset
        ' Same mapping as for contracts, applied to DatiRicezione rows.
        OLdt4.Open("SELECT * FROM R_Ricezioni WHERE NTESTATA=" & IDT4 & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        If VerificaTabellaImport(dstFatt, "DatiRicezione") = True Then

            dtbFile = dstFatt.Tables("DatiRicezione")

            For contatore1 = 0 To dtbFile.Rows.Count - 1
                dtrFile = dtbFile.Rows(contatore1)


                OLdt4.AddNew()
                OLdt4.Fields("NTESTATA").Value = IDT4
                OLdt4.Fields("CODICEAZ").Value = CodAnaAzienda
                OLdt4.Fields("NRIGO").Value = contatore1 + 1

                OLdt4.Fields("RIFERIMENTONUMEROLINEA").Value = ""
                OLdt4.Fields("NUMEROORDINE").Value = ""
                OLdt4.Fields("DATAORDINE").Value = ""
                OLdt4.Fields("NUMITEM").Value = ""
                OLdt4.Fields("CODICECOMMESSACONVENZIONE").Value = ""
                OLdt4.Fields("CODICECUP").Value = ""
                OLdt4.Fields("CODICECIG").Value = ""
                OLdt4.Fields("RIFERIMENTONUMEROLINEA").Value = Trim(dtrFile("RIFERIMENTONUMEROLINEA"))
                OLdt4.Fields("NUMEROORDINE").Value = Trim(dtrFile("IdDocumento"))
                OLdt4.Fields("DATAORDINE").Value = Trim(dtrFile("Data"))

                OLdt4.Fields("NUMITEM").Value = Trim(dtrFile("NUMITEM"))
                OLdt4.Fields("CODICECOMMESSACONVENZIONE").Value = Trim(dtrFile("CODICECOMMESSACONVENZIONE"))
                OLdt4.Fields("CODICECUP").Value = Trim(dtrFile("CODICECUP"))
                OLdt4.Fields("CODICECIG").Value = Trim(dtrFile("CODICECIG"))
                CONTROLLOSTRINGENULLE(OLdt4)
                OLdt4.Update()
            Next
        End If
        OLdt4.Close()
        OLdt4 = Nothing


        If VerificaTabellaImport(dstFatt, "DatiDDT") = True Then

            dtbFile = dstFatt.Tables("DatiDDT")

            For contatore1 = 0 To dtbFile.Rows.Count - 1

                dtrFile = dtbFile.Rows(contatore1)

                OLdt4 = New Recordset
                ' A new R_DDT row is added only when no row with the same number and date exists
                ' under this header, so a DDT that appears twice yields one row.
                OLdt4.Open("SELECT * FROM R_DDT WHERE NTESTATA=" & IDT4 & " AND CODICEAZ='" & CodAnaAzienda & "' AND NUMERODDT='" & Replace(dtrFile("NUMERODDT") & "", "'", "''") & "' AND DATADDT='" & Replace(dtrFile("DATADDT") & "", "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                If OLdt4.EOF = True Then

                    OLdt4.AddNew()
                    OLdt4.Fields("NTESTATA").Value = IDT4
                    OLdt4.Fields("CODICEAZ").Value = CodAnaAzienda
                    OLdt4.Fields("NRIGO").Value = contatore1 + 1

                    OLdt4.Fields("NUMERODDT").Value = ""
                    OLdt4.Fields("DATADDT").Value = ""
                    OLdt4.Fields("NUMERODDT").Value = dtrFile("NUMERODDT")
                    OLdt4.Fields("DATADDT").Value = Mid(dtrFile("DATADDT"), 1, OLdt4.Fields("DATADDT").DefinedSize)


                    CONTROLLOSTRINGENULLE(OLdt4)

                    OLdt4.Update()
                End If

                ' IDDDT is read from the row found or just saved. It links that DDT's line
                ' references in R_LINEADDT.
                idddt = OLdt4.Fields("IDDDT").Value
                OLdt4.Close()
                OLdt4 = Nothing
                ' ddtlist exists only for ordinary invoices. For simplified ones the line links
                ' are skipped.
                If Not ddtlist Is Nothing Then

                    For contatore As Integer = 0 To ddtlist.Count - 1
                        ddtitem = ddtlist(contatore)
                        If Not ddtitem.RiferimentoNumeroLinea Is Nothing Then
                            If ddtitem.RiferimentoNumeroLinea.Count > 0 Then
                                For contatore2 As Integer = 0 To ddtitem.RiferimentoNumeroLinea.Count - 1
                                    ' Only DDT items whose number and date equal the current
                                    ' DatiDDT row contribute line references to this IDDDT.
                                    If ddtitem.NumeroDDT = dtrFile("NUMERODDT") Then
                                        If ddtitem.DataDDT = dtrFile("DATADDT") Then

                                            OLdt4A = New Recordset
                                            ' A line reference already stored for this DDT is not
                                            ' added again. NumeroLineaDDT advances only when a row
                                            ' is actually inserted.
                                            OLdt4A.Open("SELECT * FROM R_LINEADDT WHERE NTESTATA=" & IDT4 & " AND CODICEAZ='" & CodAnaAzienda & "' AND IDDDT=" & idddt & " AND RIFERIMENTONUMEROLINEADDT='" & Replace(Trim(ddtitem.RiferimentoNumeroLinea(contatore2).ToString()), "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

                                            If OLdt4A.EOF Then
                                                OLdt4A.AddNew()
                                                OLdt4A.Fields("NTESTATA").Value = IDT4
                                                OLdt4A.Fields("CODICEAZ").Value = CodAnaAzienda
                                                OLdt4A.Fields("NRIGO").Value = NumeroLineaDDT
                                                OLdt4A.Fields("IDDDT").Value = idddt
                                                OLdt4A.Fields("RIFERIMENTONUMEROLINEADDT").Value = ""
                                                OLdt4A.Fields("RIFERIMENTONUMEROLINEADDT").Value = Trim(ddtitem.RiferimentoNumeroLinea(contatore2).ToString())

                                                CONTROLLOSTRINGENULLE(OLdt4A)

                                                OLdt4A.Update()
                                                NumeroLineaDDT = NumeroLineaDDT + 1
                                            End If
                                            OLdt4A.Close()
                                            OLdt4A = Nothing
                                        End If
                                    End If
                                Next
                            End If
                        End If

                    Next
                End If

            Next

        End If
        OLdt4 = New Recordset


        ' ScontoMaggiorazione rows for which VerificaCampoImportSconti reports no NRigo are
        ' treated as document-level and stored in R_Sconti.
        OLdt4.Open("SELECT * FROM R_Sconti WHERE NTESTATA=" & IDT4 & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        If VerificaTabellaImport(dstFatt, "ScontoMaggiorazione") = True Then

            dtbFile = dstFatt.Tables("ScontoMaggiorazione")

            For contatore1 = 0 To dtbFile.Rows.Count - 1
                dtrFile = dtbFile.Rows(contatore1)
                If VerificaCampoImportSconti(dtrFile, "NRigo") = False Then
                    OLdt4.AddNew()
                    OLdt4.Fields("CODICEAZ").Value = CodAnaAzienda
                    OLdt4.Fields("NTestata").Value = IDT4
                    OLdt4.Fields("NRIGO").Value = contatore1 + 1
                    OLdt4.Fields("TIPOSCONTO").Value = ""
                    OLdt4.Fields("PERCENTUALESCONTO").Value = ""
                    OLdt4.Fields("IMPORTOSCONTO").Value = ""


                    OLdt4.Fields("TIPOSCONTO").Value = Trim(dtrFile("Tipo"))
                    OLdt4.Fields("PERCENTUALESCONTO").Value = Trim(dtrFile("Percentuale"))
                    OLdt4.Fields("IMPORTOSCONTO").Value = Trim(dtrFile("Importo"))
                    CONTROLLOSTRINGENULLE(OLdt4)
                    OLdt4.Update()
                End If

            Next

        End If
        OLdt4.Close()
        OLdt4 = Nothing

        OLdt4 = New Recordset

        ' The same table is read a second time. Rows that carry NRigo go to R_ScontiMaggiorazione
        ' and are tied to a goods line.
        OLdt4.Open("SELECT * FROM R_ScontiMaggiorazione WHERE NTESTATA=" & IDT4 & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        If VerificaTabellaImport(dstFatt, "ScontoMaggiorazione") = True Then

            dtbFile = dstFatt.Tables("ScontoMaggiorazione")

            For contatore1 = 0 To dtbFile.Rows.Count - 1
                dtrFile = dtbFile.Rows(contatore1)
                If VerificaCampoImportSconti(dtrFile, "NRigo") = True Then

                    OLdt4.AddNew()
                    OLdt4.Fields("CODICEAZ").Value = CodAnaAzienda
                    OLdt4.Fields("NTESTATA").Value = IDT4
                    ' RestitiusciNrRIgoPerSconti gets the header number and the XML line
                    ' reference. It runs after the R_DATIBENISERVIZI rows have been saved.
                    OLdt4.Fields("NRIGOPRINCIPALE").Value = RestitiusciNrRIgoPerSconti(IDT4, Trim(dtrFile("NRIGO")))
                    OLdt4.Fields("NRIGO").Value = contatore1 + 1
                    OLdt4.Fields("TIPOSCONTO").Value = ""
                    OLdt4.Fields("PERCENTUALESCONTO").Value = ""
                    OLdt4.Fields("IMPORTOSCONTO").Value = ""


                    OLdt4.Fields("TIPOSCONTO").Value = Trim(dtrFile("Tipo"))
                    OLdt4.Fields("PERCENTUALESCONTO").Value = Trim(dtrFile("Percentuale"))
                    OLdt4.Fields("IMPORTOSCONTO").Value = Trim(dtrFile("Importo"))
                    CONTROLLOSTRINGENULLE(OLdt4)
                    OLdt4.Update()
                End If

            Next

        End If
        OLdt4.Close()
        OLdt4 = Nothing

        Dim contatore10 As Short = 1
        OLdt4 = New Recordset

        OLdt4.Open("SELECT * FROM T_DatiPagamento WHERE NTESTATA=" & IDT4 & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        If VerificaTabellaImport(dstFatt, "DatiPagamento") = True Then

            dtbFile = dstFatt.Tables("DatiPagamento")

            ' Only the first DatiPagamento row is read, so every DettaglioPagamento row takes its
            ' CondizioniPagamento.
            dtrFile = dtbFile.Rows(0)

            If VerificaTabellaImport(dstFatt, "DettaglioPagamento") = True Then

                dtbDettaglioPagamento = dstFatt.Tables("DettaglioPagamento")

                For contatore1 = 0 To dtbDettaglioPagamento.Rows.Count - 1

                    dtrDettaglioPagamento = dtbDettaglioPagamento.Rows(contatore1)

                    OLdt4.AddNew()
                    OLdt4.Fields("CODICEAZ").Value = CodAnaAzienda
                    OLdt4.Fields("NTestata").Value = IDT4
                    ' contatore10 numbers the payment rows from 1 in detail order.
                    OLdt4.Fields("nrigo").Value = contatore10

                    OLdt4.Fields("CONDIZIONIPAGAMENTO").Value = ""
                    OLdt4.Fields("BENEFICIARIO").Value = ""
                    OLdt4.Fields("MODALITAPAGAMENTO").Value = ""
                    OLdt4.Fields("DATARIFPAGAMENTO").Value = ""
                    OLdt4.Fields("GGTERMINIPAG").Value = ""
                    OLdt4.Fields("DATASCADPAGAMENTO").Value = ""

                    OLdt4.Fields("IMPORTOPAG").Value = ""
                    OLdt4.Fields("CODUFFPOSTALE").Value = ""
                    OLdt4.Fields("COGNOMEQ").Value = ""
                    OLdt4.Fields("NOMEQ").Value = ""
                    OLdt4.Fields("CFQ").Value = ""

                    OLdt4.Fields("TITOLOQ").Value = ""
                    OLdt4.Fields("ISTITUTOFINANZIARIO").Value = ""
                    OLdt4.Fields("IBAN").Value = ""
                    OLdt4.Fields("ABI").Value = ""
                    OLdt4.Fields("CAB").Value = ""
                    OLdt4.Fields("BIC").Value = ""
                    ' The early-payment discount defaults to the text 0 instead of an empty
                    ' string.
                    OLdt4.Fields("SCONTOPAGAMENTOANTICIPATO").Value = "0"

                    OLdt4.Fields("DATALIMITEPAGAMENTOANTICIPATO").Value = ""
                    OLdt4.Fields("PENALITA").Value = ""
                    OLdt4.Fields("DATADECORRENZAPENALE").Value = ""
                    OLdt4.Fields("CODICEPAGAMENTO").Value = ""


                    OLdt4.Fields("CONDIZIONIPAGAMENTO").Value = Trim(dtrFile("CondizioniPagamento"))
                    OLdt4.Fields("BENEFICIARIO").Value = Trim(dtrDettaglioPagamento("BENEFICIARIO"))
                    OLdt4.Fields("MODALITAPAGAMENTO").Value = Trim(dtrDettaglioPagamento("MODALITAPAGAMENTO"))
                    OLdt4.Fields("DATARIFPAGAMENTO").Value = Microsoft.VisualBasic.Mid(Trim(dtrDettaglioPagamento("DataRiferimentoTerminiPagamento")), 1, OLdt4.Fields("DATARIFPAGAMENTO").DefinedSize)
                    OLdt4.Fields("GGTERMINIPAG").Value = Trim(dtrDettaglioPagamento("GiorniTerminiPagamento"))
                    OLdt4.Fields("DATASCADPAGAMENTO").Value = Microsoft.VisualBasic.Mid(Trim(dtrDettaglioPagamento("DataScadenzaPagamento")), 1, OLdt4.Fields("DATASCADPAGAMENTO").DefinedSize)


                    OLdt4.Fields("IMPORTOPAG").Value = Trim(Microsoft.VisualBasic.Mid(dtrDettaglioPagamento("ImportoPagamento"), 1, OLdt4.Fields("IMPORTOPAG").DefinedSize))
                    OLdt4.Fields("CODUFFPOSTALE").Value = Trim(dtrDettaglioPagamento("CodUfficioPostale"))
                    OLdt4.Fields("COGNOMEQ").Value = Trim(dtrDettaglioPagamento("CognomeQuietanzante"))
                    OLdt4.Fields("NOMEQ").Value = Trim(dtrDettaglioPagamento("NomeQuietanzante"))
                    OLdt4.Fields("CFQ").Value = Trim(dtrDettaglioPagamento("CFQuietanzante"))

                    OLdt4.Fields("TITOLOQ").Value = Trim(dtrDettaglioPagamento("TitoloQuietanzante"))
                    OLdt4.Fields("ISTITUTOFINANZIARIO").Value = Trim(dtrDettaglioPagamento("IstitutoFinanziario"))
                    OLdt4.Fields("IBAN").Value = Trim(dtrDettaglioPagamento("IBAN"))
                    OLdt4.Fields("ABI").Value = Trim(dtrDettaglioPagamento("ABI"))
                    OLdt4.Fields("CAB").Value = Trim(dtrDettaglioPagamento("CAB"))
                    OLdt4.Fields("BIC").Value = Trim(dtrDettaglioPagamento("BIC"))
                    OLdt4.Fields("SCONTOPAGAMENTOANTICIPATO").Value = Trim(dtrDettaglioPagamento("SCONTOPAGAMENTOANTICIPATO"))

                    OLdt4.Fields("DATALIMITEPAGAMENTOANTICIPATO").Value = Trim(dtrDettaglioPagamento("DATALIMITEPAGAMENTOANTICIPATO"))
                    OLdt4.Fields("PENALITA").Value = Trim(dtrDettaglioPagamento("PenalitaPagamentiRitardati"))
                    OLdt4.Fields("DATADECORRENZAPENALE").Value = Trim(dtrDettaglioPagamento("DataDecorrenzaPenale"))
                    OLdt4.Fields("CODICEPAGAMENTO").Value = Trim(dtrDettaglioPagamento("CodicePagamento"))
                    CONTROLLOSTRINGENULLE(OLdt4)

                    OLdt4.Update()
                    contatore10 = contatore10 + 1
                Next

            End If

        End If
        OLdt4.Close()
        OLdt4 = Nothing

        OLdt4 = New Recordset

        OLdt4.Open("SELECT * FROM R_DATIRIEPILOGO WHERE NTESTATA=" & IDT4 & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        If VerificaTabellaImport(dstFatt, "DatiRiepilogo") = True Then

            dtbFile = dstFatt.Tables("DatiRiepilogo")

            For contatore1 = 0 To dtbFile.Rows.Count - 1
                dtrFile = dtbFile.Rows(contatore1)
                OLdt4.AddNew()
                OLdt4.Fields("NTESTATA").Value = IDT4
                OLdt4.Fields("CODICEAZ").Value = CodAnaAzienda

                OLdt4.Fields("NRIGO").Value = contatore1 + 1
                OLdt4.Fields("ALIQUOTAIVA").Value = Trim(dtrFile("AliquotaIVA"))

                OLdt4.Fields("IMPONIBILEIMPORTO").Value = Trim(Microsoft.VisualBasic.Mid((dtrFile("ImponibileImporto")), 1, OLdt4.Fields("IMPONIBILEIMPORTO").DefinedSize))
                OLdt4.Fields("IMPOSTA").Value = Trim(Microsoft.VisualBasic.Mid((dtrFile("Imposta")), 1, OLdt4.Fields("IMPOSTA").DefinedSize))

                OLdt4.Fields("NATURA").Value = ""
                OLdt4.Fields("SPESEACCESSORIE").Value = ""
                OLdt4.Fields("ARROTONDAMENTO").Value = ""
                OLdt4.Fields("ESIGIBILITAIVA").Value = ""
                OLdt4.Fields("RIFERIMENTONORMATIVO").Value = ""
                OLdt4.Fields("NATURA").Value = Trim(dtrFile("Natura"))
                OLdt4.Fields("SPESEACCESSORIE").Value = Trim(dtrFile("SpeseAccessorie"))
                OLdt4.Fields("ARROTONDAMENTO").Value = Microsoft.VisualBasic.Mid(Trim(dtrFile("Arrotondamento")), 1, OLdt4.Fields("ARROTONDAMENTO").DefinedSize)
                OLdt4.Fields("ESIGIBILITAIVA").Value = Trim(dtrFile("EsigibilitaIVA"))
                OLdt4.Fields("RIFERIMENTONORMATIVO").Value = Trim(dtrFile("RiferimentoNormativo"))
                OLdt4.Fields("forzatura").Value = False
                ' Each riepilogo row stores the deductibility found for this seller, so later
                ' imports from the same seller can read it back.
                OLdt4.Fields("DETRAIBILE").Value = DetraibilitaIVA123
                CONTROLLOSTRINGENULLE(OLdt4)

                OLdt4.Update()
            Next
        Else
            ' Simplified invoices have no DatiRiepilogo. Row i of DatiIVA is paired by index with
            ' row i of DatiBeniServizi. With two of each, riepilogo row 1 takes the first rate and
            ' the first amount.
            If FatturaSemplificata = True Then
                If VerificaTabellaImport(dstFatt, "DatiIVA") = True Then

                    dtbFile = dstFatt.Tables("DatiIVA")

                    For contatore1 = 0 To dtbFile.Rows.Count - 1


                        dtrFile = dtbFile.Rows(contatore1)

                        dtbDettaglioPagamento = dstFatt.Tables("DatiBeniServizi")
                        dtrDettaglioPagamento = dtbDettaglioPagamento.Rows(contatore1)

                        OLdt4.AddNew()
                        OLdt4.Fields("NTESTATA").Value = IDT4
                        OLdt4.Fields("CODICEAZ").Value = CodAnaAzienda

                        OLdt4.Fields("NRIGO").Value = contatore1 + 1
                        OLdt4.Fields("ALIQUOTAIVA").Value = Trim(Microsoft.VisualBasic.Mid(dtrFile("Aliquota"), 1, OLdt4.Fields("ALIQUOTAIVA").DefinedSize))

                        ' The taxable amount and the description come from the paired
                        ' DatiBeniServizi row, and the rate and tax from DatiIVA.
                        OLdt4.Fields("IMPONIBILEIMPORTO").Value = Trim(Microsoft.VisualBasic.Mid(dtrDettaglioPagamento("Importo"), 1, OLdt4.Fields("IMPONIBILEIMPORTO").DefinedSize))
                        OLdt4.Fields("IMPOSTA").Value = Trim(Microsoft.VisualBasic.Mid(dtrFile("Imposta"), 1, OLdt4.Fields("IMPOSTA").DefinedSize))

                        OLdt4.Fields("NATURA").Value = ""
                        OLdt4.Fields("SPESEACCESSORIE").Value = ""
                        OLdt4.Fields("ARROTONDAMENTO").Value = ""
                        OLdt4.Fields("ESIGIBILITAIVA").Value = ""
                        OLdt4.Fields("RIFERIMENTONORMATIVO").Value = ""


                        OLdt4.Fields("NATURA").Value = ""
                        OLdt4.Fields("SPESEACCESSORIE").Value = ""
                        OLdt4.Fields("ARROTONDAMENTO").Value = ""
                        OLdt4.Fields("ESIGIBILITAIVA").Value = ""
                        OLdt4.Fields("RIFERIMENTONORMATIVO").Value = ""
                        OLdt4.Fields("DESCRIZIONE").Value = dtrDettaglioPagamento("Descrizione")
                        OLdt4.Fields("forzatura").Value = False
                        OLdt4.Fields("DETRAIBILE").Value = DetraibilitaIVA123
                        CONTROLLOSTRINGENULLE(OLdt4)

                        OLdt4.Update()

                    Next
                End If

            End If
        End If

        OLdt4.Close()
        OLdt4 = Nothing

        OLdt4 = New Recordset

        ' T_TRASPORTO holds one row per header. If the XML has several DatiTrasporto rows, each
        ' one overwrites the same record.
        OLdt4.Open("SELECT * FROM T_TRASPORTO WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & IDT4 & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        If VerificaTabellaImport(dstFatt, "DatiTrasporto") = True Then

            dtbFile = dstFatt.Tables("DatiTrasporto")

            For contatore1 = 0 To dtbFile.Rows.Count - 1

                dtrFile = dtbFile.Rows(contatore1)
                ' AddNew happens only while the recordset is at EOF, which is before the first row
                ' is added.
                If OLdt4.EOF = True Then
                    OLdt4.AddNew()
                End If

                OLdt4.Fields("CODICEAZ").Value = CodAnaAzienda
                OLdt4.Fields("NTESTATA").Value = IDT4

                OLdt4.Fields("TITOLOVETTORE").Value = ""
                OLdt4.Fields("RAGIONEOSCIALEVETTORE").Value = ""
                OLdt4.Fields("NOMEVETTORE").Value = ""
                OLdt4.Fields("COGNOMEVETTORE").Value = ""
                OLdt4.Fields("PARTITAIVAVETTORE").Value = ""
                OLdt4.Fields("CODICEFISCALEVETTORE").Value = ""
                OLdt4.Fields("NAZIONEVETTORE").Value = ""
                OLdt4.Fields("CODEORIVETTORE").Value = ""
                OLdt4.Fields("NUMEROLICENZAGUIDA").Value = ""

                OLdt4.Fields("MEZZOTRASPORTO").Value = ""
                OLdt4.Fields("CAUSALETRASPORTO").Value = ""
                OLdt4.Fields("NUMEROCOLLI").Value = ""
                OLdt4.Fields("DESCRIZIONE").Value = ""
                OLdt4.Fields("UMP").Value = ""
                OLdt4.Fields("PESOLORDO").Value = ""
                OLdt4.Fields("PESONETTO").Value = ""
                OLdt4.Fields("DATARITIRO").Value = ""
                OLdt4.Fields("ORARITIRO").Value = ""
                OLdt4.Fields("DATAINIZIOTRASPORTO").Value = ""
                OLdt4.Fields("TIPORESA").Value = ""
                OLdt4.Fields("INDIRIZZORESA").Value = ""
                OLdt4.Fields("NUMEROCIVICORESA").Value = ""
                OLdt4.Fields("COMUNERESA").Value = ""
                OLdt4.Fields("CAPRESA").Value = ""
                OLdt4.Fields("PROVINCIARESA").Value = ""
                OLdt4.Fields("NAZIONERESA").Value = ""
                OLdt4.Fields("DATACONSEGNA").Value = ""
                OLdt4.Fields("ORACONSEGNA").Value = ""



                OLdt4.Fields("MEZZOTRASPORTO").Value = Trim(dtrFile("MezzoTrasporto"))
                OLdt4.Fields("CausaleTrasporto").Value = Trim(dtrFile("CausaleTrasporto"))
                OLdt4.Fields("NumeroColli").Value = Trim(dtrFile("NumeroColli"))
                OLdt4.Fields("Descrizione").Value = Trim(dtrFile("Descrizione"))
                OLdt4.Fields("UMP").Value = Trim(dtrFile("UnitaMisuraPeso"))
                OLdt4.Fields("PesoLordo").Value = Trim(dtrFile("PesoLordo"))

                OLdt4.Fields("PesoNetto").Value = Trim(dtrFile("PesoNetto"))
                ' DataOraRitiro is split into a ShortDate part and a ShortTime part, and
                ' DataOraConsegna is split the same way below.
                OLdt4.Fields("DATARITIRO").Value = FormatDateTime(CDate(Trim(dtrFile("DataOraRitiro"))), DateFormat.ShortDate)
                OLdt4.Fields("ORARITIRO").Value = FormatDateTime(CDate(Trim(dtrFile("DataOraRitiro"))), DateFormat.ShortTime)
                OLdt4.Fields("DataInizioTrasporto").Value = Trim(dtrFile("DataInizioTrasporto"))
                OLdt4.Fields("TipoResa").Value = Trim(dtrFile("TipoResa"))

                OLdt4.Fields("DATACONSEGNA").Value = FormatDateTime(CDate(Trim(dtrFile("DataOraConsegna"))), DateFormat.ShortDate)
                OLdt4.Fields("ORACONSEGNA").Value = FormatDateTime(CDate(Trim(dtrFile("DataOraConsegna"))), DateFormat.ShortTime)

                ' Every IndirizzoResa row is written into the same fields, so the last row is the
                ' one kept.
                If VerificaTabellaImport(dstFatt, "IndirizzoResa") = True Then
                    dtbDettaglioPagamento = dstFatt.Tables("IndirizzoResa")

                    For contatore As Integer = 0 To dtbDettaglioPagamento.Rows.Count - 1
                        dtrDettaglioPagamento = dtbDettaglioPagamento.Rows(contatore)
                        OLdt4.Fields("IndirizzoRESA").Value = Trim(dtrDettaglioPagamento("Indirizzo"))
                        OLdt4.Fields("NumeroCivicoRESA").Value = Trim(dtrDettaglioPagamento("NumeroCivico"))
                        OLdt4.Fields("CAPRESA").Value = Trim(dtrDettaglioPagamento("CAP"))
                        OLdt4.Fields("ComuneRESA").Value = Trim(dtrDettaglioPagamento("Comune"))
                        OLdt4.Fields("ProvinciaRESA").Value = Trim(dtrDettaglioPagamento("Provincia"))
                        OLdt4.Fields("NazioneRESA").Value = Trim(dtrDettaglioPagamento("Nazione"))
                    Next
                End If
                ' The carrier's VAT entry is the fourth IdFiscaleIVA row (index 3), or the fifth
                ' (index 4) when a representative block adds a row ahead of it.
                If RappresentateFiscale = False Then
                    If VerificaTabellaImport(dstFatt, "IdFiscaleIVA") = True Then

                        dtbDettaglioPagamento = dstFatt.Tables("IdFiscaleIVA")

                        If dtbDettaglioPagamento.Rows.Count > 3 Then

                            dtrDettaglioPagamento = dtbDettaglioPagamento.Rows(3)

                            OLdt4.Fields("NAZIONEVETTORE").Value = Trim(dtrDettaglioPagamento("IdPaese"))
                            OLdt4.Fields("PARTITAIVAVETTORE").Value = Trim(dtrDettaglioPagamento("IdCodice"))

                        End If
                    End If
                Else
                    If VerificaTabellaImport(dstFatt, "IdFiscaleIVA") = True Then

                        dtbDettaglioPagamento = dstFatt.Tables("IdFiscaleIVA")

                        If dtbDettaglioPagamento.Rows.Count > 4 Then

                            dtrDettaglioPagamento = dtbDettaglioPagamento.Rows(4)

                            OLdt4.Fields("NAZIONEVETTORE").Value = Trim(dtrDettaglioPagamento("IdPaese"))
                            OLdt4.Fields("PARTITAIVAVETTORE").Value = Trim(dtrDettaglioPagamento("IdCodice"))

                        End If
                    End If
                End If
                ' As with the delivery address, the last DatiAnagraficiVettore row wins.
                If VerificaTabellaImport(dstFatt, "DatiAnagraficiVettore") = True Then
                    dtbDettaglioPagamento = dstFatt.Tables("DatiAnagraficiVettore")

                    For contatore As Integer = 0 To dtbDettaglioPagamento.Rows.Count - 1
                        dtrDettaglioPagamento = dtbDettaglioPagamento.Rows(contatore)


                        OLdt4.Fields("CODICEFISCALEVETTORE").Value = Trim(dtrDettaglioPagamento("CodiceFiscale"))
                        OLdt4.Fields("NUMEROLICENZAGUIDA").Value = Trim(dtrDettaglioPagamento("NUMEROLICENZAGUIDA"))
                    Next
                End If
                ' The carrier's names use the same 3 or 4 index rule, applied to Anagrafica.
                If RappresentateFiscale = False Then

                    If VerificaTabellaImport(dstFatt, "Anagrafica") = True Then
                        dtbDettaglioPagamento = dstFatt.Tables("Anagrafica")
                        If dtbDettaglioPagamento.Rows.Count > 3 Then

                            dtrDettaglioPagamento = dtbDettaglioPagamento.Rows(3)

                            OLdt4.Fields("TITOLOVETTORE").Value = Trim(dtrDettaglioPagamento("Titolo"))
                            OLdt4.Fields("RAGIONEOSCIALEVETTORE").Value = Trim(dtrDettaglioPagamento("Denominazione"))
                            OLdt4.Fields("NOMEVETTORE").Value = Trim(dtrDettaglioPagamento("Nome"))
                            OLdt4.Fields("COGNOMEVETTORE").Value = Trim(dtrDettaglioPagamento("Cognome"))
                            OLdt4.Fields("CODEORIVETTORE").Value = Trim(dtrDettaglioPagamento("CodEORI"))


                        End If
                    End If

                Else

                    If VerificaTabellaImport(dstFatt, "Anagrafica") = True Then
                        dtbDettaglioPagamento = dstFatt.Tables("Anagrafica")
                        If dtbDettaglioPagamento.Rows.Count > 4 Then

                            dtrDettaglioPagamento = dtbDettaglioPagamento.Rows(4)

                            OLdt4.Fields("TITOLOVETTORE").Value = Trim(dtrDettaglioPagamento("Titolo"))
                            OLdt4.Fields("RAGIONEOSCIALEVETTORE").Value = Trim(dtrDettaglioPagamento("Denominazione"))
                            OLdt4.Fields("NOMEVETTORE").Value = Trim(dtrDettaglioPagamento("Nome"))
                            OLdt4.Fields("COGNOMEVETTORE").Value = Trim(dtrDettaglioPagamento("Cognome"))
                            OLdt4.Fields("CODEORIVETTORE").Value = Trim(dtrDettaglioPagamento("CodEORI"))

                        End If
                    End If

                End If


            Next

            CONTROLLOSTRINGENULLE(OLdt4)
            ' Update runs only when a record is current. Without any DatiTrasporto rows no record
            ' is added, so nothing is saved.
            If OLdt4.EOF = False Then
                OLdt4.Update()
            End If


        End If

        OLdt4.Close()
        OLdt4 = Nothing

        OLdt4 = New Recordset
        ' ALLEGATIDOC is filtered only on NTESTATA. The rows added get only NTESTATA and NOMEFILE.
        OLdt4.Open("SELECT * FROM ALLEGATIDOC WHERE NTESTATA=" & IDT4 & " ORDER BY NTESTATA", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        If VerificaTabellaImport(dstFatt, "Allegati") = True Then
            Dim num As Integer
            Dim nomeallegato As String
            dtbFile = dstFatt.Tables("Allegati")
            For num = 0 To dtbFile.Rows.Count - 1
                contatore1 = 0
                dtrFile = dtbFile.Rows(num)

                OLdt4.AddNew()
                nomeallegato = dtrFile("NomeAttachment")
                ' The extension is added from FormatoAttachment only when the name has none. This
                ' happens before the collision check.
                If System.IO.Path.GetExtension(nomeallegato) = "" Then
                    ' The extension from FormatoAttachment is added only to a name without one, so
                    ' a name ending in .pdf keeps it and a bare name gets the format appended.
                    nomeallegato = nomeallegato & "." & dtrFile("FormatoAttachment")
                End If
                ' Slashes and backslashes are removed so the name cannot point into a subfolder of
                ' CartellaAllegati.
                nomeallegato = Replace(nomeallegato, "/", "")
                nomeallegato = Replace(nomeallegato, "\", "")
                Dim nomebase As String = nomeallegato
                ' On a name clash the loop tries numbered prefixes until one is free. If
                ' fattura.pdf exists, it tries Copia di 1 fattura.pdf, then Copia di 2
                ' fattura.pdf, and so on.
                If System.IO.File.Exists(CartellaAllegati & "\" & nomeallegato) Then
                    Do While System.IO.File.Exists(CartellaAllegati & "\" & nomeallegato) = True
                        contatore1 = contatore1 + 1
                        nomeallegato = ("Copia di " & contatore1.ToString() & " ") & nomebase
                        nomeallegato = Replace(nomeallegato, "/", "")
                        nomeallegato = Replace(nomeallegato, "\", "")
                    Loop

                End If

                OLdt4.Fields("NTESTATA").Value = IDT4
                OLdt4.Fields("NOMEFILE").Value = nomeallegato
                OLdt4.Update()
                ' The stored NOMEFILE is used as the disk name, so the database row and the file
                ' on disk match. The content is the base64 Attachment decoded to bytes.
                System.IO.File.WriteAllBytes(CartellaAllegati & "\" & OLdt4.Fields("NOMEFILE").Value, System.Convert.FromBase64String(dtrFile("Attachment")))

            Next

            CONTROLLOSTRINGENULLE(OLdt4)

            OLdt4.Update()
        End If
        OLdt4.Close()
        OLdt4 = Nothing


        ' Archiving and bookkeeping happen only when a header number was taken, which means the
        ' supplier block above ran.
        If IDT4 > 0 Then

            Dim rigaFileDT As DataRow() = DTFileImport.Select("NOMEFILE='" & System.IO.Path.GetFileName(NomeFileXml) & "'")
            Dim DTROW As DataRow
            If rigaFileDT.Count > 0 Then
                DTROW = rigaFileDT(0)
                DTROW.BeginEdit()
                ' IMPORTATO is set on the DTFileImport row matched by file name, the same row that
                ' got DATA and NUMERO at the start.
                DTROW("IMPORTATO") = True
                DTROW.EndEdit()

            End If


            If IO.Directory.Exists(CartellaFile) = False Then
                IO.Directory.CreateDirectory(CartellaFile)
            End If

            Dim nomefile As String = System.IO.Path.GetFileName(NomeFileXml)
            Dim nomefileFin As String = CartellaFile & "\" & nomefile

            Dim nomefifep7m As String = System.IO.Path.GetFileName(NomeFileOriginale)
            Dim nomefileFINp7m As String = CartellaFile & "\" & nomefifep7m

            ' Existing archive copies are deleted first, so a re-import replaces the archived XML
            ' instead of failing in File.Copy.
            If IO.File.Exists(nomefileFin) = True Then
                Kill(nomefileFin)

            End If
            If IO.File.Exists(nomefileFin) = False Then
                System.IO.File.Copy(NomeFileXml, nomefileFin)
            End If

            ' NomeFileOriginale is set only for .p7m input. In that case the signed envelope is
            ' archived next to the extracted XML.
            If System.IO.File.Exists(nomefileFINp7m) = True Then
                Kill(nomefileFINp7m)
            End If

            If IO.File.Exists(nomefileFINp7m) = False Then
                System.IO.File.Copy(NomeFileOriginale, nomefileFINp7m)
            End If

            OLdt4 = New Recordset
            ' FILECREATIACQ is upserted by company and header. IDENTIFICATIVOSDI and EC are set
            ' only when the row is created, while NOMEFILE, NomeFileMT and IDSdi are written every
            ' time.
            OLdt4.Open("SELECT * FROM FILECREATIACQ WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & IDT4 & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            If OLdt4.EOF = True Then
                OLdt4.AddNew()
                OLdt4.Fields("CODICEAZ").Value = CodAnaAzienda
                OLdt4.Fields("NTESTATA").Value = IDT4

                OLdt4.Fields("IDENTIFICATIVOSDI").Value = IDSDI123
                OLdt4.Fields("EC").Value = ""
            End If
            OLdt4.Fields("NOMEFILE").Value = System.IO.Path.GetFileName(nomefileFin)
            OLdt4.Fields("NomeFileMT").Value = NomeFileMT
            OLdt4.Fields("IDSdi").Value = IDSdi


            ' ControlloBitNulli is applied to this record where the other tables use
            ' CONTROLLOSTRINGENULLE.
            ControlloBitNulli(OLdt4)
            OLdt4.Update()
            OLdt4.Close()
            OLdt4 = Nothing

        End If
        Cursor.Current = Cursors.Default

        ' Reached even after errors the handler resumed past, so True marks a run that completed,
        ' not one without faults.
        ImportaFileXmlACQ = True
        Exit Function
Errore_Renamed:
        ' Errors 5, 13 and 91 are skipped without logging. In VB these are raised by, for example,
        ' reading a DataRow column that does not exist, converting DBNull to a string, and using a
        ' table that is Nothing.
        Select Case Err.Number

            Case 5, 13, 91

                Err.Number = 0

                Resume Next

        End Select
        ' Any other error is passed to GestioneErroreNet with the method name and False. Execution
        ' then resumes at the next statement, so the import continues.
        GestioneErroreNet(Err.Number, Err.Description, "ImportaFileXmlACQ", False)

        Err.Number = 0

        Resume Next

        Cursor.Current = Cursors.Default
    End Function


End Class
