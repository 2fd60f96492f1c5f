' Stand-in for the remote web services that the program calls: the SDI exchange (RiceviFile,
' NotificaEsito), the relay services SdIRiceviFileMA and ScaricaRicevutaMA, the error report
' service ServizioErroriZallaFen, the licence services (ServizioFattElettronica and the two
' ServizioAttivazioni...), LiveUpdate and the public-administration index (ServiziIPA).
' A SOAP 1.1/1.2 server on 127.0.0.1 that keeps what it receives in a folder and answers from it.
' Use: mono Servizi.exe <folder> [port]   (port 8765 by default)
Module Servizi
    Private Cartella As String
    Private Const Tempuri As String = "http://tempuri.org/"
    Private Const NsMessaggi As String = "http://www.fatturapa.gov.it/sdi/messaggi/v1.0"

    Sub Main(args As String())
        If args.Length < 1 Then
            Console.WriteLine("Uso: mono Servizi.exe <cartella> [porta]")
            Environment.Exit(2)
        End If
        Cartella = Path.GetFullPath(args(0))
        Dim Porta As Integer = If(args.Length > 1, CInt(args(1)), 8765)
        Directory.CreateDirectory(Cartella)
        Dim Ascolto As New HttpListener
        Ascolto.Prefixes.Add("http://127.0.0.1:" & Porta & "/")
        Ascolto.Start()
        Console.WriteLine("Servizi: http://127.0.0.1:" & Porta & "/ cartella " & Cartella)
        ' One request at a time, so the folder needs no locking.
        Do
            Dim C As HttpListenerContext = Ascolto.GetContext()
            Try
                Rispondi(C)
            Catch ex As Exception
                Console.WriteLine("Errore: " & ex.Message)
                Try : C.Response.Abort() : Catch : End Try
            End Try
        Loop
    End Sub

    Private Sub Rispondi(C As HttpListenerContext)
        Dim Testo As String = ""
        Dim Tipo As String = "text/plain; charset=utf-8"
        Dim Stato As Integer = 200
        If C.Request.HttpMethod <> "POST" Then
            Testo = "Servizi locali, cartella " & Cartella
        Else
            Dim Corpo As String
            Using R As New StreamReader(C.Request.InputStream, Encoding.UTF8)
                Corpo = R.ReadToEnd()
            End Using
            ' MTOM (WCF clients with WSMessageEncoding.Mtom): the envelope is taken out of the MIME part.
            Dim Mtom As Boolean = If(C.Request.ContentType, "").StartsWith("multipart/related")
            If Mtom Then Corpo = Regex.Match(Corpo, "<(\w+:)?Envelope[\s>][\s\S]*</(\w+:)?Envelope>").Value
            Dim Doc As New XmlDocument
            Doc.LoadXml(Corpo)
            Dim Busta As XmlElement = Doc.DocumentElement
            Dim Soap12 As Boolean = Busta.NamespaceURI = "http://www.w3.org/2003/05/soap-envelope"
            Tipo = If(Soap12, "application/soap+xml; charset=utf-8", "text/xml; charset=utf-8")
            Dim Body As XmlElement = Busta.ChildNodes.OfType(Of XmlElement)().First(Function(E) E.LocalName = "Body")
            Dim Op As XmlElement = Body.ChildNodes.OfType(Of XmlElement)().First()
            Dim Contenuto As String
            Try
                Contenuto = Esegui(C.Request.Url.AbsolutePath.ToLowerInvariant(), Op)
                Console.WriteLine(C.Request.Url.AbsolutePath & " " & Op.LocalName)
            Catch ex As Exception
                Console.WriteLine(C.Request.Url.AbsolutePath & " " & Op.LocalName & " errore: " & ex.Message)
                Stato = 500
                If Soap12 Then
                    Contenuto = "<soap:Fault><soap:Code><soap:Value>soap:Receiver</soap:Value></soap:Code><soap:Reason><soap:Text xml:lang=""it"">" & X(ex.Message) & "</soap:Text></soap:Reason></soap:Fault>"
                Else
                    Contenuto = "<soap:Fault><faultcode>soap:Server</faultcode><faultstring>" & X(ex.Message) & "</faultstring></soap:Fault>"
                End If
            End Try
            Testo = "<soap:Envelope xmlns:soap=""" & Busta.NamespaceURI & """ xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema""><soap:Body>" & Contenuto & "</soap:Body></soap:Envelope>"
            If Mtom Then
                Testo = "--confine" & vbCrLf & "Content-ID: <radice>" & vbCrLf & "Content-Transfer-Encoding: 8bit" & vbCrLf & "Content-Type: application/xop+xml;charset=utf-8;type=""" & Tipo.Split(";"c)(0) & """" & vbCrLf & vbCrLf & Testo & vbCrLf & "--confine--" & vbCrLf
                Tipo = "multipart/related; type=""application/xop+xml""; boundary=""confine""; start=""<radice>""; start-info=""" & Tipo.Split(";"c)(0) & """"
            Else
                Testo = "<?xml version=""1.0"" encoding=""utf-8""?>" & Testo
            End If
        End If
        Dim Dati As Byte() = New UTF8Encoding(False).GetBytes(Testo)
        C.Response.StatusCode = Stato
        C.Response.ContentType = Tipo
        C.Response.ContentLength64 = Dati.Length
        C.Response.OutputStream.Write(Dati, 0, Dati.Length)
        C.Response.Close()
    End Sub

    ' Routes by the body element's name; the path decides only where names repeat (RestituisciDataset).
    Private Function Esegui(Percorso As String, Op As XmlElement) As String
        Dim Nome As String = Op.LocalName
        Dim P As Func(Of String, String) = Function(N) Parametro(Op, N)
        Select Case Nome
            ' ---- SDI exchange, direct (WCF clients SdIRiceviFileClient, SdIRiceviNotificaClient)
            Case "fileSdIAccoglienza"
                Dim Dati As Byte() = Convert.FromBase64String(P("File"))
                If Dati.Length = 0 Then
                    Return Avvolgi(Op, "rispostaSdIRiceviFile", "<DataOraRicezione>" & Now.ToString("s") & "</DataOraRicezione><Errore>EI01</Errore>")
                End If
                ' A name that breaks the rule is taken in and answered later with a discard notice (NS).
                Dim Id As String = Ricevi(P("NomeFile"), Dati, "", Not NomeValido(P("NomeFile")))
                Return Avvolgi(Op, "rispostaSdIRiceviFile", "<IdentificativoSdI>" & Id & "</IdentificativoSdI><DataOraRicezione>" & Now.ToString("s") & "</DataOraRicezione>")
            Case "fileSdI"
                Dim NomeN As String = Path.GetFileName(P("NomeFile"))
                Dim Dati As Byte() = Convert.FromBase64String(P("File"))
                Dim Esito As String = "ES00"
                ' Only a non-empty file named ..._EC_xxx.xml is kept and answered ES01, and
                ' anything else gets ES00. The real exchange also checks the buyer's outcome
                ' notice against the invoice it refers to, which this stub never does.
                If Dati.Length > 0 AndAlso Regex.IsMatch(NomeN, "_EC_[A-Za-z0-9]{1,3}\.xml$", RegexOptions.IgnoreCase) Then
                    Directory.CreateDirectory(Sotto("notifiche"))
                    File.WriteAllBytes(Path.Combine(Sotto("notifiche"), NomeN), Dati)
                    File.AppendAllText(Path.Combine(Sotto("notifiche"), "notifiche.log"), Now.ToString("s") & "|" & P("IdentificativoSdI") & "|" & NomeN & vbLf)
                    Esito = "ES01"
                End If
                Return Avvolgi(Op, "rispostaNotificaEsito", "<Esito>" & Esito & "</Esito>")

            ' ---- relay, send (SdIRiceviFileMA, SdIRiceviFileMA2)
            Case "RiceviFile"
                Dim NomeR As String = P("NomeFile")
                Dim Dati As Byte() = Convert.FromBase64String(P("FileB"))
                Dim Errore As String = ""
                If Dati.Length = 0 Then
                    Errore = "EI01"
                ElseIf Not NomeValido(NomeR) Then
                    Errore = "00001 Nome file non valido"
                ElseIf File.Exists(Path.Combine(Sotto("inviati"), NomeR)) Then
                    Errore = "00002 Nome file duplicato"
                End If
                Dim IdR As String = ""
                If Errore = "" Then IdR = Ricevi(NomeR, Dati, P("mPartitaIVA") & "|" & P("mCodiceDest") & "|" & P("mPivaCessionario") & "|" & P("Versione"), False)
                Return Risultato(Nome, Json("DataOraRicezione", Now.ToString("yyyy-MM-dd HH:mm:ss"), "IdentificativoSdI", IdR, "ErroresDI", Errore))

            ' ---- relay, receipts (ScaricaRicevutaMA: MAJ, MAJ2, TEST)
            Case "RestituisciRicevutaAlfa"
                Dim Sigla As String = P("SiglaRicevuta")
                Dim Prefissi As String() = {P("IDCodice") & "_" & P("ProgressivioInvioAlfa") & "_" & Sigla & "_", P("IDCodice") & "_" & P("ProgressivioInvioAlfa") & "_" & If(Sigla = "ATF", "AT", Sigla) & "_"}
                Directory.CreateDirectory(Sotto("ricevute"))
                For Each F As String In Directory.GetFiles(Sotto("ricevute")).OrderBy(Function(S) S)
                    If Prefissi.Any(Function(Pr) Path.GetFileName(F).StartsWith(Pr, StringComparison.OrdinalIgnoreCase)) Then
                        Return Risultato(Nome, Json("FileB", Convert.ToBase64String(File.ReadAllBytes(F)), "NomeFile", Path.GetFileName(F)))
                    End If
                Next
                Return Risultato(Nome, Json("FileB", Nothing, "NomeFile", ""))
            Case "ControlloRicevuta"
                ' The receipt is collected: it moves to ricevute/ritirate and is not returned again.
                Dim NomeC As String = Path.GetFileName(P("NomeFile"))
                Dim Origine As String = Path.Combine(Sotto("ricevute"), NomeC)
                If NomeC <> "" AndAlso File.Exists(Origine) Then
                    Directory.CreateDirectory(Sotto("ricevute", "ritirate"))
                    File.Copy(Origine, Path.Combine(Sotto("ricevute", "ritirate"), NomeC), True)
                    File.Delete(Origine)
                End If
                Return Vuoto(Nome)
            Case "SalvaLOGXMLNEW", "SalvaLOGXML", "SalvaLOG"
                File.AppendAllText(Path.Combine(Cartella, "log.txt"), String.Join("|", Now.ToString("s"), Nome, P("GuidP"), P("DATAORA"), P("IDENTIFICATIVO"), P("NOMEFILE"), P("CodiceDest"), P("PartivaIVACessionario"), P("VERSIONE") & P("Versione"), (P("FileXML").Length * 3 \ 4).ToString()) & vbLf)
                Return Vuoto(Nome)
            Case "ContaFattureACQ", "ContaFattureACQDEV"
                Return Risultato(Nome, FattureInArrivo(P("PartitaIVA"), False).Count.ToString())
            Case "VerificaRicevuteVen"
                Return Risultato(Nome, RicevuteDaRitirare(P("PIVA"), P("ANNO")).ToString())
            Case "ControlloAutorizzazioniInvio"
                ' The relay's authorisation to send belongs to the licence: refused, like the licence services.
                Licenze(Nome, P("LIC"))
                Return Risultato(Nome, "false")
            Case "SalvaGUIDPIVA"
                ' The licence GUID registered with a VAT number: a line of guidpiva.txt.
                File.AppendAllText(Path.Combine(Cartella, "guidpiva.txt"), String.Join("|", P("GuidP"), P("PartitaIVA"), P("Elimina")) & vbLf)
                Return Vuoto(Nome)
            Case "VerificaPartitaIVAGuid"
                Return Risultato(Nome, If(P("GuidP") <> "" AndAlso P("PartitaIVA") <> "", "true", "false"))
            Case "VerificaFattureACQ", "VerificaFattureACQNEW", "VerificaFattureACQV3", "VerificaFattureACQDEV"
                ' JSON list of {FileB, NomeFile, DataRegistrazione, ID, IdSDI} for inbox/<VAT number>/.
                Dim Voci As New List(Of String)
                For Each F As String In FattureInArrivo(P("PartitaIVA"), False)
                    Dim MT As String = Metadati(F)
                    Dim IdSdI As String = CodiceFile(F).ToString()
                    If MT <> "" Then
                        Dim M As Match = Regex.Match(File.ReadAllText(MT), "<IdentificativoSdI>\s*([^<\s]+)")
                        If M.Success Then IdSdI = M.Groups(1).Value
                    End If
                    Voci.Add(Json("FileB", Convert.ToBase64String(File.ReadAllBytes(F)), "NomeFile", Path.GetFileName(F), "DataRegistrazione", File.GetLastWriteTime(F).ToString("s"), "ID", CodiceFile(F), "IdSDI", IdSdI))
                Next
                Return Risultato(Nome, "[" & String.Join(",", Voci) & "]")
            Case "SpostaFileACQ"
                ' The downloaded invoice (and its metadata) moves to inbox/<VAT number>/scaricate.
                For Each F As String In FattureInArrivo(P("PartitaIVA"), False).Where(Function(S) CodiceFile(S).ToString() = P("ID"))
                    Dim Dest As String = Path.Combine(Path.GetDirectoryName(F), "scaricate")
                    Directory.CreateDirectory(Dest)
                    For Each G As String In {F, Metadati(F)}.Where(Function(S) S <> "")
                        File.Copy(G, Path.Combine(Dest, Path.GetFileName(G)), True)
                        File.Delete(G)
                    Next
                Next
                Return Vuoto(Nome)
            Case "ScaricaMT"
                For Each F As String In FattureInArrivo(P("PartitaIVA"), True).Where(Function(S) CodiceFile(S).ToString() = P("IDRIGO"))
                    Dim MT As String = Metadati(F)
                    If MT <> "" Then Return Risultato(Nome, Json("FileB", Convert.ToBase64String(File.ReadAllBytes(MT)), "NomeFile", Path.GetFileName(MT)))
                Next
                Return Risultato(Nome, Json("FileB", Nothing, "NomeFile", ""))

            ' ---- error reports (ServizioErroriZallaFen)
            Case "SendMailServizioErroriZallaFen"
                Directory.CreateDirectory(Sotto("mail"))
                Dim Mail As String = "From: programma@localhost" & vbCrLf & "To: errori@localhost" & vbCrLf & "Date: " & DateTime.UtcNow.ToString("r") & vbCrLf &
                    "Subject: Segnalazione errore" & vbCrLf & "Content-Type: text/plain; charset=utf-8" & vbCrLf & vbCrLf & P("TestoErrore") & vbCrLf
                File.WriteAllText(Path.Combine(Sotto("mail"), Now.ToString("yyyyMMdd-HHmmss-fff") & ".eml"), Mail)
                Return Risultato(Nome, "true")

            ' ---- licence activation and release: every request is logged and refused
            Case "VerificaLicenza", "PubblicaGUIDCliente", "PubblicaGUIDClienteNew", "PubblicaGUIDClienteGestionale"
                Licenze(Nome, P("GUID"))
                Return Risultato(Nome, "false")
            Case "CodiceAttivazione", "CodiceAttivazioneGestionale"
                Licenze(Nome, P("GUID"))
                Return Risultato(Nome, "")
            Case "AttivaLicenza", "RinnovaLicenza", "DisattivazioneLicenza", "ForzaNrDisattivazioni"
                ' 1 = "impossibile attivare / disabilitare" for the callers.
                Licenze(Nome, P("GUID"))
                Return Risultato(Nome, "1")
            Case "NumeroDisattivazioni"
                ' The refused releases already asked for this GUID.
                Dim Registro As String = Path.Combine(Cartella, "licenze.log")
                Dim N As Integer = If(File.Exists(Registro), File.ReadAllLines(Registro).Count(Function(L) L.EndsWith("|DisattivazioneLicenza|" & P("GUID"))), 0)
                Licenze(Nome, P("GUID"))
                Return Risultato(Nome, N.ToString())

            ' ---- updates (LiveUpdate) and licence-service queries
            Case "RestituisciDataset"
                If Percorso.Contains("liveupdate") Then Return Risultato(Nome, DataSetXml(Aggiornamenti(P("Qry"), P("TableName"))), True)
                Licenze(Nome, "")
                Return Risultato(Nome, DataSetXml(New DataSet("NewDataSet")), True)

            ' ---- public-administration index (ServiziIPA): T_Cessionario rows from ipa/*.xml
            Case "CercaPerCodiceFiscale", "CercaPerCodiceAmm"
                Dim Chiave As String = Op.ChildNodes.OfType(Of XmlElement)().Select(Function(E) E.InnerText).FirstOrDefault()
                Dim Colonna As String = If(Nome = "CercaPerCodiceFiscale", "CODICEFISCALE", "CODICEDESTINATARIOPA")
                Dim DsIPA As New DataSet("NewDataSet")
                Dim T As DataTable = DsIPA.Tables.Add("T_Cessionario")
                For Each C As String In {"CODICEFISCALE", "PARTITAIVA", "RAGIONESOCIALE", "CODICEDESTINATARIOPA", "PROVINCIA", "COMUNE", "CAP", "INDIRIZZO"}
                    T.Columns.Add(C)
                Next
                If Directory.Exists(Sotto("ipa")) Then
                    For Each F As String In Directory.GetFiles(Sotto("ipa"), "*.xml")
                        Dim Letto As New DataSet
                        Letto.ReadXml(F)
                        For Each R As DataRow In Letto.Tables.Cast(Of DataTable)().SelectMany(Function(Tb) Tb.Rows.Cast(Of DataRow)())
                            If R.Table.Columns.Contains(Colonna) AndAlso String.Equals(Convert.ToString(R(Colonna)).Trim(), Chiave.Trim(), StringComparison.OrdinalIgnoreCase) Then
                                T.Rows.Add(T.Columns.Cast(Of DataColumn)().Select(Function(Cl) If(R.Table.Columns.Contains(Cl.ColumnName), R(Cl.ColumnName), "")).ToArray())
                            End If
                        Next
                    Next
                End If
                Return Risultato(Nome, DataSetXml(DsIPA), True)
        End Select
        Throw New Exception("Operazione non prevista: " & Nome)
    End Function

    ' Stores a sent file, gives it the next identifier and leaves its receipt (RC, or NS when Scarto) in ricevute/.
    Private Function Ricevi(NomeFile As String, Dati As Byte(), Dettagli As String, Scarto As Boolean) As String
        NomeFile = Path.GetFileName(NomeFile)
        Dim Contatore As String = Path.Combine(Cartella, "contatore.txt")
        Dim Id As Long = If(File.Exists(Contatore), CLng(File.ReadAllText(Contatore).Trim()), 0) + 1
        File.WriteAllText(Contatore, Id.ToString())
        Directory.CreateDirectory(Sotto("inviati"))
        Directory.CreateDirectory(Sotto("ricevute"))
        File.WriteAllBytes(Path.Combine(Sotto("inviati"), NomeFile), Dati)
        File.AppendAllText(Path.Combine(Sotto("inviati"), "inviati.log"), Id & "|" & Now.ToString("s") & "|" & NomeFile & "|" & Dettagli & vbLf)
        Dim Base As String = Regex.Replace(NomeFile, "\.xml(\.p7m)?$", "", RegexOptions.IgnoreCase)
        Dim Hash As String = BitConverter.ToString(Security.Cryptography.SHA256.Create().ComputeHash(Dati)).Replace("-", "").ToLowerInvariant()
        Dim Comune As String = "<IdentificativoSdI>" & Id & "</IdentificativoSdI><NomeFile>" & X(NomeFile) & "</NomeFile><Hash>" & Hash & "</Hash><DataOraRicezione>" & Now.ToString("s") & "</DataOraRicezione>"
        Dim Ricevuta As String
        If Scarto Then
            Ricevuta = "<ns:NotificaScarto xmlns:ns=""" & NsMessaggi & """ versione=""1.0"">" & Comune & "<ListaErrori><Errore><Codice>00001</Codice><Descrizione>Nome file non valido</Descrizione></Errore></ListaErrori><MessageId>" & Id & "</MessageId></ns:NotificaScarto>"
        Else
            Dim Dest As Match = Regex.Match(Encoding.UTF8.GetString(Dati), "<CodiceDestinatario>\s*([^<\s]*)")
            Ricevuta = "<ns:RicevutaConsegna xmlns:ns=""" & NsMessaggi & """ versione=""1.0"">" & Comune & "<DataOraConsegna>" & Now.ToString("s") & "</DataOraConsegna><Destinatario><Codice>" & X(Dest.Groups(1).Value) & "</Codice><Descrizione></Descrizione></Destinatario><MessageId>" & Id & "</MessageId></ns:RicevutaConsegna>"
        End If
        ' The receipt is written at once, and only a bad file name leads to a discard. The real
        ' exchange also discards on content checks such as format or signature, and sends the
        ' delivery receipt only once the recipient has the file.
        File.WriteAllText(Path.Combine(Sotto("ricevute"), Base & If(Scarto, "_NS_001.xml", "_RC_001.xml")), "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbLf & Ricevuta & vbLf)
        Return Id.ToString()
    End Function

    ' The exchange's naming rule: country code, VAT or fiscal code, "_", progressive, .xml or .xml.p7m.
    Private Function NomeValido(NomeFile As String) As Boolean
        Return Regex.IsMatch(NomeFile, "^[A-Za-z]{2}[A-Za-z0-9]{11,16}_[A-Za-z0-9]{1,5}\.xml(\.p7m)?$", RegexOptions.IgnoreCase)
    End Function

    ' Receipts not yet collected for sends of this VAT number (by the send log or the file name) in the given year.
    Private Function RicevuteDaRitirare(PIVA As String, Anno As String) As Integer
        If Not Directory.Exists(Sotto("ricevute")) Then Return 0
        Dim Registro As String = Path.Combine(Sotto("inviati"), "inviati.log")
        Dim Righe As String() = If(File.Exists(Registro), File.ReadAllLines(Registro), New String() {})
        Return Directory.GetFiles(Sotto("ricevute")).Count(Function(F)
                                                                Dim N As String = Path.GetFileName(F)
                                                                Dim Parti As String() = N.Split("_"c)
                                                                If Parti.Length < 3 OrElse File.GetLastWriteTime(F).Year.ToString() <> Anno Then Return False
                                                                Dim Base As String = Parti(0) & "_" & Parti(1) & "."
                                                                Return Parti(0).Length > 2 AndAlso Parti(0).Substring(2) = PIVA OrElse Righe.Any(Function(L) L.Split("|"c).Length > 3 AndAlso L.Split("|"c)(2).StartsWith(Base, StringComparison.OrdinalIgnoreCase) AndAlso L.Split("|"c)(3) = PIVA)
                                                            End Function)
    End Function

    ' Invoices waiting in inbox/<VAT number>/ (and with Anche, those already downloaded); metadata files excluded.
    Private Function FattureInArrivo(PIVA As String, Anche As Boolean) As List(Of String)
        Dim Elenco As New List(Of String)
        Dim Dir As String = Sotto("inbox", Path.GetFileName(PIVA))
        If PIVA = "" OrElse Not Directory.Exists(Dir) Then Return Elenco
        Elenco.AddRange(Directory.GetFiles(Dir))
        If Anche AndAlso Directory.Exists(Path.Combine(Dir, "scaricate")) Then Elenco.AddRange(Directory.GetFiles(Path.Combine(Dir, "scaricate")))
        Return Elenco.Where(Function(F) Regex.IsMatch(F, "\.xml(\.p7m)?$", RegexOptions.IgnoreCase) AndAlso Not Path.GetFileName(F).Contains("_MT_")).OrderBy(Function(F) Path.GetFileName(F)).ToList()
    End Function

    ' The metadata file next to an invoice: <name>_MT_nnn.xml, or "" when there is none.
    Private Function Metadati(Fattura As String) As String
        Dim Base As String = Regex.Replace(Path.GetFileName(Fattura), "\.xml(\.p7m)?$", "", RegexOptions.IgnoreCase)
        Return Directory.GetFiles(Path.GetDirectoryName(Fattura), Base & "_MT_*").FirstOrDefault()
    End Function

    ' A stable number for a received file, from its name (the ID the download passes back).
    Private Function CodiceFile(F As String) As Long
        Dim H As Long = 17
        For Each Ch As Char In Path.GetFileName(F).ToLowerInvariant()
            H = (H * 31 + AscW(Ch)) Mod 2147483647L
        Next
        Return H
    End Function

    ' LiveUpdate: "SELECT * FROM <Table> WHERE ... ORDER BY ..." over update/<Table>.txt (first line the column names, ";" separated).
    Private Function Aggiornamenti(Qry As String, NomeTabella As String) As DataSet
        Dim M As Match = Regex.Match(Qry, "FROM\s+(\w+)(?:\s+WHERE\s+(.*?))?(?:\s+ORDER\s+BY\s+(.*?))?\s*;?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Dim Ds As New DataSet("NewDataSet")
        Dim T As DataTable = Ds.Tables.Add(If(NomeTabella <> "", NomeTabella, M.Groups(1).Value))
        Dim Dir As String = Sotto("update")
        Dim F As String = If(Directory.Exists(Dir), Directory.GetFiles(Dir).FirstOrDefault(Function(S) String.Equals(Path.GetFileName(S), M.Groups(1).Value & ".txt", StringComparison.OrdinalIgnoreCase)), Nothing)
        If F Is Nothing Then Return Ds
        Dim Righe As String()() = File.ReadAllLines(F).Where(Function(L) L.Trim() <> "").Select(Function(L) L.Split(";"c)).ToArray()
        Dim Valori = Righe.Skip(1).ToArray()
        For I As Integer = 0 To Righe(0).Length - 1
            Dim K As Integer = I
            Dim Lungo As Long, Data As Date
            Dim Tipo As Type = GetType(String)
            If Valori.All(Function(V) Long.TryParse(V(K), Lungo)) Then
                Tipo = GetType(Long)
            ElseIf Valori.All(Function(V) Date.TryParseExact(V(K), {"yyyy-MM-dd", "dd/MM/yyyy"}, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, Data)) Then
                Tipo = GetType(Date)
            End If
            T.Columns.Add(Righe(0)(I).Trim(), Tipo)
        Next
        For Each V As String() In Valori
            T.Rows.Add(V.Select(Function(S, I) If(T.Columns(I).DataType Is GetType(Date), CObj(Date.ParseExact(S, {"yyyy-MM-dd", "dd/MM/yyyy"}, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None)), CObj(S))).ToArray())
        Next
        Dim Scelte As DataRow() = T.Select(M.Groups(2).Value, M.Groups(3).Value)
        Dim Risultato As DataTable = T.Clone()
        For Each R As DataRow In Scelte
            Risultato.ImportRow(R)
        Next
        Ds.Tables.Remove(T)
        Ds.Tables.Add(Risultato)
        Return Ds
    End Function

    Private Sub Licenze(Operazione As String, Guid As String)
        File.AppendAllText(Path.Combine(Cartella, "licenze.log"), Now.ToString("s") & "|" & Operazione & "|" & Guid & vbLf)
    End Sub

    ' A DataSet as an ASMX service writes it: inline schema followed by the diffgram, out of the tempuri namespace.
    Private Function DataSetXml(Ds As DataSet) As String
        Ds.AcceptChanges()
        Dim Schema As New StringWriter, Dati As New StringWriter
        Ds.WriteXmlSchema(Schema)
        Ds.WriteXml(Dati, XmlWriteMode.DiffGram)
        Return Regex.Replace(Schema.ToString(), "^<\?xml[^>]*\?>", "") & Regex.Replace(Dati.ToString(), "^<\?xml[^>]*\?>", "").Replace("<diffgr:diffgram ", "<diffgr:diffgram xmlns="""" ")
    End Function

    ' Text of the first element named N anywhere under the operation element ("" when absent).
    Private Function Parametro(Op As XmlElement, N As String) As String
        Dim E As XmlElement = Op.GetElementsByTagName("*").OfType(Of XmlElement)().FirstOrDefault(Function(El) El.LocalName = N)
        Return If(E Is Nothing, "", E.InnerText)
    End Function

    Private Function Risultato(Op As String, Valore As String, Optional Xml As Boolean = False) As String
        Return "<" & Op & "Response xmlns=""" & Tempuri & """><" & Op & "Result>" & If(Xml, Valore, X(Valore)) & "</" & Op & "Result></" & Op & "Response>"
    End Function

    ' A WCF reply element in the namespace the request element used (the types namespace, or none as Mono's client sends it).
    Private Function Avvolgi(Op As XmlElement, Nome As String, Interno As String) As String
        If Op.NamespaceURI = "" Then Return "<" & Nome & ">" & Interno & "</" & Nome & ">"
        Return "<t:" & Nome & " xmlns:t=""" & Op.NamespaceURI & """>" & Interno & "</t:" & Nome & ">"
    End Function

    Private Function Vuoto(Op As String) As String
        Return "<" & Op & "Response xmlns=""" & Tempuri & """ />"
    End Function

    ' A JSON object from name/value pairs: strings quoted, numbers as they are, Nothing as null.
    Private Function Json(ParamArray Coppie As Object()) As String
        Dim Parti As New List(Of String)
        For I As Integer = 0 To Coppie.Length - 1 Step 2
            Dim V As Object = Coppie(I + 1)
            Dim T As String
            If V Is Nothing Then
                T = "null"
            ElseIf TypeOf V Is String Then
                T = """" & CStr(V).Replace("\", "\\").Replace("""", "\""").Replace(vbCr, "\r").Replace(vbLf, "\n").Replace(vbTab, "\t") & """"
            Else
                T = Convert.ToString(V, Globalization.CultureInfo.InvariantCulture)
            End If
            Parti.Add("""" & CStr(Coppie(I)) & """:" & T)
        Next
        Return "{" & String.Join(",", Parti) & "}"
    End Function

    Private Function Sotto(ParamArray Parti As String()) As String
        Return Path.Combine({Cartella}.Concat(Parti).ToArray())
    End Function

    Private Function X(S As String) As String
        Return Security.SecurityElement.Escape(If(S, ""))
    End Function
End Module
