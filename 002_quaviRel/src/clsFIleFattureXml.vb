' Builds electronic invoice XML files and outcome notification files on disk, working from
' database rows reached through a shared ADODB connection. ApriFileXML opens that connection and
' stores company and folder settings in shared globals. CreaFile then writes a skeleton document
' whose root element depends on the document type, the recipient code, a stylesheet setting and
' the current date, and loads it into the shared docXMLFatture. CreaFileFattureXML fills that
' document through version-specific header and body builders, prunes empty elements, saves,
' archives and validates it, so it must run after CreaFile. Crea_EC_ builds a separate
' notification file on its own.
Imports System.IO
Imports System.Xml

Imports ADODB
Imports Chilkat
Imports clsRaccordoGestionali.clsRaccordoGestionali
Imports quaviRel.frmImportZip
Imports quaviRel.basGestioneErrore
Imports clsSemplificataFSM10

Partial Public Class clsFIleFattureXml

    Dim frmA As frmImportZip
    Private WithEvents zip As New Zip
    Private RappresentateFiscale As Boolean = False
    Public ContaFatture As Long
    Public DataI As Date = CDate("01/01/1980")
    Public DataF As Date = CDate("01/01/1980")
    'Imposto il valore della variabile Globale 
    Public Sub ImpostaSilenteApi(ByVal BB As Boolean)
        ' When True, CreaFileFattureXML shows no message boxes, so the class can run without user
        ' interaction.
        SilenteAPI = BB
    End Sub

    'Apri DB
    Public Sub ApriFileXML(mBaseConnStr As String, mCodAnaAzienda As String, mCartellaDtb As String, mPathAlllegati As String, mUtenteUI As String)

        Try

            ' Connection errors are passed on to the outer handler, so the settings below are
            ' stored only when the database opened.
            Try
                Base = Nothing
                Base = New ADODB.ConnectionClass
                Base.ConnectionString = mBaseConnStr
                Base.Open()
                ' Server-side cursors apply to every recordset opened later on this connection,
                ' including the keyset cursors used in CreaFile.
                Base.CursorLocation = CursorLocationEnum.adUseServer

            Catch ex As Exception
                Throw
            End Try
            ' Reset to -1 on every successful open, before the company and folder settings are
            ' replaced.
            DomandaAutofattura = -1
            UtenteUI = mUtenteUI
            CodAnaAzienda = mCodAnaAzienda
            BaseConnStr = mBaseConnStr
            CartellaDtb = mCartellaDtb
            PathAlllegati = mPathAlllegati
        Catch ex As Exception
            ' Failures are reported through GestioneErroreNet and not rethrown. The caller gets no
            ' exception and must not assume Base is open.
            GestioneErroreNet(0, ex.Message, "ApriFileXml")
        End Try

    End Sub

    ''' <summary>
    ''' Resets the shared import state. Each step has its own Try, so a failure in one step, such as
    ''' Clear on a collection that is still Nothing, does not stop the others. Afterwards
    ''' DTFileImport is a new empty table with three string columns (DATA, NUMERO, NOMEFILE) and the
    ''' boolean IMPORTATO.
    ''' </summary>
    Public Sub CancellaCollTestateImportEmesse()


        Try
            CollTestateImportEmesse.Clear()
        Catch ex As Exception

        End Try
        Try
            ' A new instance replaces the old one, so references handed out earlier by
            ' RestituisciCollTestateImportEmesse keep pointing to the old, already cleared
            ' collection.
            CollTestateImportEmesse = New Microsoft.VisualBasic.Collection
        Catch ex As Exception

        End Try
        Try

            DTFileImport = New System.Data.DataTable("FILEIMPORT")
            DTFileImport.Columns.Add("DATA", Type.GetType("System.String"))
            DTFileImport.Columns.Add("NUMERO", Type.GetType("System.String"))
            DTFileImport.Columns.Add("NOMEFILE", Type.GetType("System.String"))
            DTFileImport.Columns.Add("IMPORTATO", Type.GetType("System.Boolean"))


        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Returns the shared reference itself, so changes the caller makes to the collection are seen
    ''' by the class.
    ''' </summary>
    Public Function RestituisciCollTestateImportEmesse() As Microsoft.VisualBasic.Collection
        Return CollTestateImportEmesse
    End Function
    ''' <summary>
    ''' Returns True only when the skeleton file was written and parsed back. On any error it
    ''' returns False and the previous docXMLFatture and NomeFileXML stay unchanged.
    ''' </summary>
    Public Function CreaFile(ByVal CodiceFiscaleConNazione As String, ByVal NrProgressivo As String, ByVal ConStile As Boolean, ByVal NomeFile As String) As Boolean
        CreaFile = False
        Try

            ' Keeps the stylesheet choice in shared state for code that runs after the skeleton is
            ' created.
            FoglioStile = ConStile

            Dim mNomeFileXML As String
            Dim SwFileXML As System.IO.StreamWriter
            Dim Contenuto As String = "", Tipo As String = "", ContenutoDoc As String = "", ContenutoStile As String = "", VersioneDelPrg As String = ""
            Dim CodiceVersione As String = ""
            Dim versione As String = "", Descrizione As String = ""
            Dim versionedati As String = "10"
            Dim ContenutoTrasmissione As String = ""
            Dim CodiceDestinatarioPA As Boolean = False
            Dim RsW As New Recordset
            Dim SWFoglioStileAssoSoftware As Boolean = False
            Dim NomeFoglioStile As String = ""
            Dim SWFattura As Boolean = False
            ' Reopens the shared connection before the three lookups, so ApriFileXML must already
            ' have opened Base. If it has not, the exception ends up in the outer handler and the
            ' function returns False.
            Base.Close()
            Base.Open()
            ' CLng throws on a non-numeric progressive number, which makes the function return
            ' False. Single quotes in the company code are doubled so they cannot break the string
            ' literal.
            RsW.Open("SELECT * FROM T_CESSIONARIO WHERE PROGRESSIVOINVIO=" & CLng(NrProgressivo) & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If Not RsW.EOF Then
                If Not IsDBNull(RsW.Fields("CODICEDESTINATARIOPA").Value) Then
                    ' A non-null code exactly seven characters long selects the FPR12 root later,
                    ' for example "ABC1234". A NULL, a missing row or a six-character code leaves
                    ' FPA12.
                    If Len(RsW.Fields("CODICEDESTINATARIOPA").Value) = 7 Then CodiceDestinatarioPA = True
                End If
            End If
            RsW.Close()
            RsW = Nothing
            RsW = New Recordset
            RsW.Open("SELECT TIPODOC FROM T_DATIGENERALI WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & CLng(NrProgressivo) & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If Not RsW.EOF Then
                Select Case RsW.Fields("TIPODOC").Value
                    ' These three document types switch the root to the simplified FSM10 invoice
                    ' and bypass the FPA12/FPR12 choice.
                    Case "TD07", "TD08", "TD09"
                        SWFattura = True
                End Select
            End If
            RsW.Close()
            RsW = Nothing


            RsW = New Recordset
            RsW.Open("SELECT FOGLIOSTILE FROM AZIENDE WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If Not RsW.EOF Then
                If Not IsDBNull(RsW.Fields("FOGLIOSTILE").Value) Then
                    ' Only this exact value turns on the alternative stylesheet; any other text,
                    ' including one differing only in case, keeps the defaults below.
                    Select Case RsW.Fields("FOGLIOSTILE").Value
                        Case "AssoSoftware"
                            SWFoglioStileAssoSoftware = True
                    End Select
                End If
            End If
            RsW.Close()
            RsW = Nothing
            '-> anche il formato 1.0 è stato reso non utilizzabile come da tabella "Elenco dei controlli evidenziati dalla classe di errore 2"
            If CDate(FormatDateTime(Now, DateFormat.ShortDate)) >= CDate(FormatDateTime(CDate("02/02/2015"), DateFormat.ShortDate)) Then versionedati = "11"
            '-> dal 01/01/2017 passiamo alla 1.2 
            If CDate(FormatDateTime(Now, DateFormat.ShortDate)) >= CDate(FormatDateTime(CDate("01/01/2017"), DateFormat.ShortDate)) Then versionedati = "12"
            ' versionedati has been chosen from today's date alone, because FormatDateTime drops
            ' the time part. The checks run in ascending order, so the latest threshold reached
            ' wins.
            mNomeFileXML = NomeFile
            ' An existing file at the target path is deleted first. If deletion fails, the error
            ' is reported and the function returns False without writing anything.
            If File.Exists(mNomeFileXML) Then
                Try
                    Kill(mNomeFileXML)
                Catch ex As Exception
                    GestioneErroreNet(0, ex.Message, "CreaFile")
                    Exit Function
                End Try
            End If

            ' For "10" and "11" the opening root tag is split across versione, VersioneDelPrg,
            ' Tipo and ContenutoTrasmissione, and only the last closes it with ">". That is why
            ' they are concatenated in this order below.
            Select Case versionedati
                Case Is = "10"
                    ContenutoDoc = "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & "?>"
                    ContenutoStile = "<?xml-stylesheet type=" & Chr(34) & "text/xsl" & Chr(34) & " href=" & Chr(34) & "fatturapa_v1.0.xsl" & Chr(34) & "?>"
                    versione = "<p:FatturaElettronica versione=" & Chr(34) & "1.0" & Chr(34)
                    VersioneDelPrg = "xmlns:ds=" & Chr(34) & "http://www.w3.org/2000/09/xmldsig#" & Chr(34)
                    Tipo = "xmlns:p=" & Chr(34) & "http://www.fatturapa.gov.it/sdi/fatturapa/v1.0" & Chr(34)
                    ContenutoTrasmissione = "xmlns:xsi=" & Chr(34) & "http://www.w3.org/2001/XMLSchema-instance" & Chr(34) & ">"
                    Descrizione = "</p:FatturaElettronica>"

                Case Is = "11"
                    ContenutoDoc = "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & "?>"
                    ContenutoStile = "<?xml-stylesheet type=" & Chr(34) & "text/xsl" & Chr(34) & " href=" & Chr(34) & "fatturapa_v1.1.xsl" & Chr(34) & "?>"
                    versione = "<p:FatturaElettronica versione=" & Chr(34) & "1.1" & Chr(34)
                    VersioneDelPrg = "xmlns:ds=" & Chr(34) & "http://www.w3.org/2000/09/xmldsig#" & Chr(34)
                    Tipo = "xmlns:p=" & Chr(34) & "http://www.fatturapa.gov.it/sdi/fatturapa/v1.1" & Chr(34)
                    ContenutoTrasmissione = "xmlns:xsi=" & Chr(34) & "http://www.w3.org/2001/XMLSchema-instance" & Chr(34) & ">"
                    Descrizione = "</p:FatturaElettronica>"

                ' For "12" the root tag is complete inside versione, so VersioneDelPrg, Tipo and
                ' ContenutoTrasmissione stay empty and only add blank lines to the text.
                Case Is = "12"
                    'RICHIESTA DI ASSOSOFTWARE
                    If SWFoglioStileAssoSoftware = True Then
                        ' The alternative stylesheet name is set first, and the branches below
                        ' only assign their default names when this flag is off, so it takes
                        ' precedence.
                        NomeFoglioStile = "FoglioStileAssoSoftware.xsl"
                    End If
                    ContenutoDoc = "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & "?>"
                    If SWFattura = True Then
                        If SWFoglioStileAssoSoftware = False Then
                            NomeFoglioStile = "fatturaordinaria_v1.2.3.xsl"
                        End If
                        CodiceVersione = "FSM10"
                        ContenutoStile = "<?xml-stylesheet type=" & Chr(34) & "text/xsl" & Chr(34) & " href=" & Chr(34) & NomeFoglioStile & "" & Chr(34) & "?>"
                        ' The simplified root declares its own namespace prefix and closes itself,
                        ' so Descrizione must close the same ns2 element.
                        versione = "<ns2:FatturaElettronicaSemplificata versione=" & Chr(34) & "FSM10" & Chr(34) & " xmlns:ns2=" & Chr(34) & "http://ivaservizi.agenziaentrate.gov.it/docs/xsd/fatture/v1.0" & Chr(34) & ">"
                        Descrizione = "</ns2:FatturaElettronicaSemplificata>"
                    End If

                    If SWFattura = False Then
                        ' Example: document type TD01 with a seven-character recipient code skips
                        ' the FSM10 branch and lands in the Else part with FPR12. The same
                        ' document with a NULL code takes this first part with FPA12.
                        If CodiceDestinatarioPA = False Then
                            If SWFoglioStileAssoSoftware = False Then
                                NomeFoglioStile = "fatturapa_v1.2.3.xsl"
                            End If
                            ContenutoStile = "<?xml-stylesheet type=" & Chr(34) & "text/xsl" & Chr(34) & " href=" & Chr(34) & NomeFoglioStile & "" & Chr(34) & "?>"
                            CodiceVersione = "FPA12"
                        Else
                            If SWFoglioStileAssoSoftware = False Then
                                NomeFoglioStile = "fatturaordinaria_v1.2.3.xsl"
                            End If
                            ContenutoStile = "<?xml-stylesheet type=" & Chr(34) & "text/xsl" & Chr(34) & " href=" & Chr(34) & NomeFoglioStile & "" & Chr(34) & "?>"
                            CodiceVersione = "FPR12"
                        End If
                        ' The version code chosen above becomes the root's versione attribute, and
                        ' the root's namespaces and schema location are written inline.
                        versione = "<p:FatturaElettronica xmlns:ds=" & Chr(34) & "http://www.w3.org/2000/09/xmldsig#" & Chr(34) & " " & "xmlns:p=" & Chr(34) & "http://ivaservizi.agenziaentrate.gov.it/docs/xsd/fatture/v1.2" & Chr(34) & " " & "xmlns:xsi=" & Chr(34) & "http://www.w3.org/2001/XMLSchema-instance" & Chr(34) & " " & "versione=" & Chr(34) & CodiceVersione & Chr(34) & " " & "xsi:schemaLocation=" & Chr(34) & "http://ivaservizi.agenziaentrate.gov.it/docs/xsd/fatture/v1.2 fatturaordinaria_v1.2.xsd " & Chr(34) & ">"
                        Descrizione = "</p:FatturaElettronica>"
                    End If
            End Select
            ' With ConStile False the stylesheet processing instruction is left out, and the root
            ' element becomes the second node instead of the third.
            If ConStile = True Then
                Contenuto = ContenutoDoc & Environment.NewLine & ContenutoStile & Environment.NewLine & versione & Environment.NewLine & VersioneDelPrg & Environment.NewLine & Tipo & Environment.NewLine & ContenutoTrasmissione & Environment.NewLine & Descrizione
            Else
                Contenuto = ContenutoDoc & Environment.NewLine & versione & Environment.NewLine & VersioneDelPrg & Environment.NewLine & Tipo & Environment.NewLine & ContenutoTrasmissione & Environment.NewLine & Descrizione
            End If

            ' File.CreateText writes UTF-8 without a byte order mark, which matches the encoding
            ' in the declaration.
            SwFileXML = File.CreateText(mNomeFileXML)

            SwFileXML.WriteLine(Contenuto)

            SwFileXML.Flush()
            SwFileXML.Close()

            ' Parsing the file back puts the skeleton into the shared document, and NomeFileXML
            ' records the path that CreaFileFattureXML later saves to. Blank lines from empty
            ' parts are dropped by the default whitespace handling.
            docXMLFatture = New XmlDocument
            docXMLFatture.Load(mNomeFileXML)
            NomeFileXML = mNomeFileXML
            CreaFile = True

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "CreaFile")
        End Try
    End Function

    ''' <summary>
    ''' Builds a notification message for one received invoice and returns the archived file path,
    ''' or an empty string after a reported error.
    ''' </summary>
    Public Function Crea_EC_(ByVal CodiceFiscaleConNazione As String, ByVal NrProgressivo As Long, ByVal IdentificativoSdI As String, ByVal NumeroFattura As String, ByVal DataFattura As Date, ByVal Esito As String, ByVal Descrizione As String) As String
        Crea_EC_ = ""
        Try
            ' The temporary name combines the caller's code with a five-digit progressive number;
            ' for example "ABC" and 42 give "ABC_00042_EC_002.xml" in the TEMP folder.
            Dim NomeFileXML As String = Environment.GetEnvironmentVariable("TEMP") & "\" & CodiceFiscaleConNazione & "_" & Format(NrProgressivo, "00000") & "_EC_002.xml"
            Dim Contenuto, PigliaIntestazione, ContenutoDoc, ContenutoStile, PigliaTestoIntestazione As String
            ' The archive subfolder pads the same number to ten digits, so 42 becomes
            ' "0000000042".
            Dim CartellaArchivioEC_ As String = CartellaDtb & "\Filexml_EC_\" & Format(NrProgressivo, "0000000000")
            Dim FileEC_ As String
            'Imposto MessageIdCommittente come la data in millisecondi, minuti, secondi, giorno e ora e anno-mese-giorno che verrà mandata al SDI. 
            Dim MessageIdCommittente As String = Mid(Now.Millisecond & Now.Second & Now.Minute & Now.Hour & Now.Year & Now.Month & Now.Day, 1, 14)
            ' A short identifier is topped up with leading characters of IdentificativoSdI. If
            ' that identifier is also short, the result can still be under 14 characters.
            If Len(MessageIdCommittente) < 14 Then MessageIdCommittente = Mid(MessageIdCommittente & IdentificativoSdI, 1, 14)
            If File.Exists(NomeFileXML) Then Kill(NomeFileXML)

            ' The parent folder is created before the per-number subfolder that sits inside it.
            If Not Directory.Exists(CartellaDtb & "\Filexml_EC_\") Then Directory.CreateDirectory(CartellaDtb & "\Filexml_EC_\")
            If Not Directory.Exists(CartellaArchivioEC_) Then Directory.CreateDirectory(CartellaArchivioEC_)


            ContenutoDoc = "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & "?>"
            ContenutoStile = "<?xml-stylesheet type=" & Chr(34) & "text/xsl" & Chr(34) & " href=" & Chr(34) & "EC_v1.0.xsl" & Chr(34) & "?>"
            PigliaIntestazione = "<types:NotificaEsitoCommittente xmlns:types=" & Chr(34) & "http://www.fatturapa.gov.it/sdi/messaggi/v1.0" & Chr(34) & " xmlns:ds=" & Chr(34) & "http://www.w3.org/2000/09/xmldsig#" & Chr(34) & " xmlns:xsi=" & Chr(34) & "http://www.w3.org/2001/XMLSchema-instance" & Chr(34) & " versione=" & Chr(34) & "1.0" & Chr(34) & " xsi:schemaLocation=" & Chr(34) & "http://www.fatturapa.gov.it/sdi/messaggi/v1.0 MessaggiTypes_v1.0.xsd " & Chr(34) & ">"

            PigliaTestoIntestazione = "</types:NotificaEsitoCommittente>"

            ' The skeleton holds the declaration, the stylesheet instruction and an empty root
            ' element, in that order.
            Contenuto = ContenutoDoc & Environment.NewLine & ContenutoStile & Environment.NewLine & PigliaIntestazione & Environment.NewLine & PigliaTestoIntestazione

            Dim wr As System.IO.StreamWriter
            ' imposto il percorso del file da creare
            wr = System.IO.File.CreateText(NomeFileXML)
            ' aggiungo le righe di testo al file
            wr.WriteLine(Contenuto)
            wr.Flush()
            wr.Close()


            Dim XMLFatture As XmlDocument
            Dim COD_NODO_ROOT As XmlNode



            Dim node As XmlNode = Nothing
            Dim elem As XmlElement = Nothing

            XMLFatture = New XmlDocument

            '----- funzione per aggiungere il nodo passando solo l'ultimo parametro--
            node = XMLFatture.CreateNode("element", "RiferimentoFattura", "")
            ' The RiferimentoFattura element was created on this same XmlDocument object before
            ' Load. It remains owned by it, so it can be attached under the loaded root.
            XMLFatture.Load(NomeFileXML)
            ' Index 2 is the root element because the declaration and the stylesheet instruction
            ' come first. Changing the skeleton's line order would shift this index.
            COD_NODO_ROOT = XMLFatture.ChildNodes(2)


            ' Children are appended in this order: IdentificativoSdI, RiferimentoFattura, Esito,
            ' Descrizione, MessageIdCommittente. The saved file keeps that sequence.
            elem = XMLFatture.CreateElement("IdentificativoSdI")

            elem.InnerText = IdentificativoSdI
            COD_NODO_ROOT.AppendChild(elem)
            '-----
            COD_NODO_ROOT.AppendChild(node)

            elem = XMLFatture.CreateElement("NumeroFattura")
            elem.InnerText = NumeroFattura
            node.AppendChild(elem)


            elem = XMLFatture.CreateElement("AnnoFattura")
            ' Only the year of the invoice date is written.
            elem.InnerText = DataFattura.Year
            node.AppendChild(elem)


            elem = XMLFatture.CreateElement("PosizioneFattura")
            ' The position is always fixed at 1.
            elem.InnerText = "1"
            node.AppendChild(elem)


            elem = XMLFatture.CreateElement("Esito")
            elem.InnerText = Esito
            COD_NODO_ROOT.AppendChild(elem)


            elem = XMLFatture.CreateElement("Descrizione")
            elem.InnerText = Descrizione
            COD_NODO_ROOT.AppendChild(elem)

            elem = XMLFatture.CreateElement("MessageIdCommittente")
            elem.InnerText = MessageIdCommittente
            COD_NODO_ROOT.AppendChild(elem)

            ' The finished document is saved only in the archive folder. The temporary file keeps
            ' the bare skeleton, and the archive path is what the caller receives.
            FileEC_ = CartellaArchivioEC_ & "\" & Path.GetFileName(NomeFileXML)
            XMLFatture.Save(FileEC_)
            Crea_EC_ = FileEC_

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "Crea_EC_")
            ' After a reported error the function returns the empty string it was given at the
            ' start.
            GoTo Esci
        End Try
Esci:

    End Function

    ''' <summary>
    ''' Requires CreaFile to have created and loaded docXMLFatture and set NomeFileXML first. It
    ''' returns that file's path, or an empty string when an error occurs before the path is
    ''' assigned.
    ''' </summary>
    Public Function CreaFileFattureXML(ByVal NrProgressivo As Long, NrProgressivoAlfa As String, ByVal NrTestata As Long) As String

        CreaFileFattureXML = ""
        ' Cleared here so that the one-time warning below reacts only to characters removed by
        ' this run's builders.
        MessaggioAvvCaratteri = False
        Try
            Dim versionedati As String = "10"

            '-> anche il formato 1.0 è stato reso non utilizzabile come da tabella "Elenco dei controlli evidenziati dalla classe di errore 2"
            If CDate(FormatDateTime(Now, DateFormat.ShortDate)) >= CDate(FormatDateTime(CDate("02/02/2015"), DateFormat.ShortDate)) Then versionedati = "11"
            '-> dal 01/01/2017 passiamo alla 1.2 
            If CDate(FormatDateTime(Now, DateFormat.ShortDate)) >= CDate(FormatDateTime(CDate("01/01/2017"), DateFormat.ShortDate)) Then versionedati = "12"
            ' This third threshold exists only here. CreaFile still chooses its skeleton with
            ' "12", while the content comes from the 121 builders, which also receive NrTestata.
            If CDate(FormatDateTime(Now, DateFormat.ShortDate)) >= CDate(FormatDateTime(CDate("01/10/2020"), DateFormat.ShortDate)) Then versionedati = "121"

            ' Debug.Print writes output only in debug builds.
            Debug.Print("Inizio crea file " & versionedati)
            ' Versione dati 
            Select Case versionedati
                Case Is = "10"
                    ' Each version pairs its own header builder with its own body builder, both
                    ' working on the shared docXMLFatture.
                    Call CreaIntestazione10(NrProgressivo)
                    Call CreaCorpo10(NrProgressivo)
                Case Is = "11"
                    Call CreaIntestazione11(NrProgressivo)
                    Call CreaCorpo11(NrProgressivo)
                Case Is = "12"
                    Call CreaIntestazione12(NrProgressivo)
                    Call CreaCorpo12(NrProgressivo)
                Case "121"
                    Call CreaIntestazione121(NrProgressivo, NrTestata)
                    Call CreaCorpo121(NrProgressivo, NrTestata)
            End Select

            ' Pruning runs before the save, so elements the builders left empty never reach the
            ' file.
            CancellaNodiVuoti()
            docXMLFatture.Save(NomeFileXML)

            'rimuove il carattere &#x1F; (nessun dato da elaborare) inserito dal codice: Encoding.Unicode.GetString
            My.Computer.FileSystem.WriteAllText(NomeFileXML, My.Computer.FileSystem.ReadAllText(NomeFileXML).Replace("&#x1F;", ""), False)

            ' Archiving uses the file as just saved and cleaned, before validation.
            ArchiviaFile(NomeFileXML, NrProgressivo, NrProgressivoAlfa, "")

            ' The path is assigned before validation, so a file that fails ValidaFile is still
            ' returned to the caller.
            CreaFileFattureXML = NomeFileXML

            ' A validation failure only shows a message unless SilenteAPI is set. The file is kept
            ' and the path returned.
            If Not ValidaFile(NomeFileXML) Then
                If Not SilenteAPI Then MsgBox("File generato non conforme alle specifiche tecniche, eseguire il controllo tramite il portale fatturapa.gov.it prima di procedere all'invio", MsgBoxStyle.Information, "Controllo:")
            End If

            ' Avvertire l'utente dell'eliminazione di caratteri non riconosciuti dell'AdE,
            ' di norma comparirà SOLO una volta.
            If MessaggioAvvCaratteri Then
                ' A per-user setting stored through SaveSetting remembers that the warning was
                ' already shown.
                Dim MessaggioCaratteri As String = GetSetting("FatturaPAUI", "Run", "MessaggioCaratteri")
                If Len(MessaggioCaratteri) = 0 Then
                    ' In silent mode the message is skipped but the flag is still saved below, so
                    ' the warning will not appear in later runs either.
                    If Not SilenteAPI Then MsgBox("Il sistema di interscambio dell'agenzia delle entrate non riconosce alcuni caratteri particolari (es. < >)." & Environment.NewLine & "Tali caratteri saranno automaticamente rimossi in fase di creazione del file xml.", MsgBoxStyle.Information, "Attenzione!")
                    SaveSetting("FatturaPAUI", "Run", "MessaggioCaratteri", "SI")
                End If
            End If


        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "CreaFileFattureXML")
            ' An error raised after the path was assigned still returns that path; an earlier
            ' error returns an empty string.
            GoTo Esci
        End Try

Esci:


    End Function

    ''' <summary>
    ''' Removes every element that has no child nodes and empty text, down to nine levels below the
    ''' document node. Passes repeat until one removes nothing, so a parent emptied in one pass is
    ''' removed in the next. Example: for A containing only an empty B, pass one removes B, pass two
    ''' removes A, pass three changes nothing and stops. An element with attributes but no content
    ''' also counts as empty.
    ''' </summary>
    Private Sub CancellaNodiVuoti()
        Dim node As XmlNode
        Dim node1 As XmlNode
        Dim node2 As XmlNode
        Dim node3 As XmlNode
        Dim node4 As XmlNode
        Dim node5 As XmlNode
        Dim node6 As XmlNode
        Dim node7 As XmlNode
        Dim node8 As XmlNode
        Dim node9 As XmlNode

        Dim Rientrato As Boolean = False
        Try

            ' Rientrato starts each pass as True, and any removal sets it back to False to force
            ' another pass.
            While Not Rientrato
                Rientrato = True
                For Each node In docXMLFatture.ChildNodes
                    If node.ChildNodes.Count = 0 And Len(node.InnerText) = 0 Then
                        docXMLFatture.RemoveChild(node)
                        Rientrato = False
                    End If

                    For Each node1 In node.ChildNodes
                        If node1.ChildNodes.Count = 0 And Len(node1.InnerText) = 0 Then
                            node.RemoveChild(node1)
                            Rientrato = False
                        End If

                        For Each node2 In node1.ChildNodes
                            If node2.ChildNodes.Count = 0 And Len(node2.InnerText) = 0 Then
                                node1.RemoveChild(node2)
                                Rientrato = False
                            End If

                            For Each node3 In node2.ChildNodes
                                If node3.ChildNodes.Count = 0 And Len(node3.InnerText) = 0 Then
                                    node2.RemoveChild(node3)
                                    Rientrato = False
                                End If

                                For Each node4 In node3.ChildNodes
                                    If node4.ChildNodes.Count = 0 And Len(node4.InnerText) = 0 Then
                                        node3.RemoveChild(node4)
                                        Rientrato = False
                                    End If

                                    For Each node5 In node4.ChildNodes
                                        If node5.ChildNodes.Count = 0 And Len(node5.InnerText) = 0 Then
                                            node4.RemoveChild(node5)
                                            Rientrato = False
                                        End If

                                        For Each node6 In node5.ChildNodes
                                            If node6.ChildNodes.Count = 0 And Len(node6.InnerText) = 0 Then
                                                node5.RemoveChild(node6)
                                                Rientrato = False
                                            End If

                                            For Each node7 In node6.ChildNodes
                                                If node7.ChildNodes.Count = 0 And Len(node7.InnerText) = 0 Then
                                                    node6.RemoveChild(node7)
                                                    Rientrato = False
                                                End If

                                                For Each node8 In node7.ChildNodes
                                                    If node8.ChildNodes.Count = 0 And Len(node8.InnerText) = 0 Then
                                                        node7.RemoveChild(node8)
                                                        Rientrato = False
                                                    End If

                                                    For Each node9 In node8.ChildNodes
                                                        If node9.ChildNodes.Count = 0 And Len(node9.InnerText) = 0 Then
                                                            node8.RemoveChild(node9)
                                                            Rientrato = False
                                                        End If

                                                    Next
                                                Next
                                            Next
                                        Next
                                    Next
                                Next

                            Next
                        Next

                    Next

                Next

            End While
        Catch ex As Exception
            ' Errors are reported and the pruning stops, leaving the document partly pruned; the
            ' caller still saves it.
            GestioneErroreNet(0, ex.Message, "CancellaNodiVuoti", True)
        End Try

    End Sub

End Class
