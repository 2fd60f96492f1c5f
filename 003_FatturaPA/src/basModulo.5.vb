' Imports electronic invoices from XML, signed or zipped files, renders invoice XML as a printable
' HTML page through an XSL stylesheet, and queries a receipt-download web service. The shared
' fields NumeroWB, GuidWB and ScaricaMetaDati configure the service client. ImpostaUrlWebService
' sets NumeroWB from the database and the test flag, and ConteggioFattureSDI calls it before
' counting. Both import paths hand the file to clsFIleFattureXml, then check each issued invoice
' header it reports with ControlloFormale and, when the check passes, rebuild its XML with
' CreaFileXML. The remaining functions are standalone helpers that read the database, a file's
' text or a file name.
Imports System.Data.SqlClient
Imports System.Xml
Imports quaviRel
Imports DbQrCode

Partial Module basModulo

    Public PROGRAMMADIORIGINE As String

    ''' <summary>
    ''' Selects the service client: 0 by default, 1 when any company row has WB2 = -1, and 2 in the
    ''' test environment. It is set by ImpostaUrlWebService and read by ConteggioFattureSDI and
    ''' ServerInLinea.
    ''' </summary>
    Public NumeroWB As Short
    ''' <summary>
    ''' Loaded from ScaricaAzMT of the current company; left unchanged when that row is missing or
    ''' the column is null.
    ''' </summary>
    Public ScaricaMetaDati As Boolean
    ''' <summary>
    ''' Sent as the first argument of ContaFattureACQ when counting invoices.
    ''' </summary>
    Public GuidWB As String
    ''' <summary>
    ''' Holds the service's count of invoices to download. It is 0 while counting, or after an error
    ''' before the count arrives, and -1 when the service answered zero.
    ''' </summary>
    Public FattureDaScaricare As Long
    ''' <summary>
    ''' True only while ConteggioFattureSDI runs; it is reset after the Try block, so an error does
    ''' not leave it set.
    ''' </summary>
    Public FaseConteggioFattureDaScaricare As Boolean
    ''' <summary>
    ''' Disables the form for the whole import and re-enables it on every exit path, including the
    ''' error handler. When FileImportAuto names an existing file the dialog is skipped; when that
    ''' file does not exist the dialog is shown instead.
    ''' </summary>
    Public Sub ImportDaXmlForm(FormP As Form, FileImportAuto As String, ChiediDataRegistrazione As Boolean)
        Try

            FormP.Enabled = False

            ' Strips slashes, dots, colons, backslashes and spaces from the current time, leaving
            ' a file-name-safe text that changes every second; ApriLog later opens this log.
            NfileLOG = Now.ToString
            NfileLOG = Replace(NfileLOG, "/", "")
            NfileLOG = Replace(NfileLOG, ".", "")
            NfileLOG = Replace(NfileLOG, ":", "")
            NfileLOG = Replace(NfileLOG, "\", "")
            NfileLOG = Replace(NfileLOG, " ", "")
            NfileLOG = NfileLOG & ".txt"

            ' In demo mode nothing is imported and control jumps straight to re-enabling the form.
            If VersioneDemo(False) = True Then GoTo uscita

            Dim PathDefault As String = GetSetting("FatturaPAUI", "Costanti", "UltimaPath", "")

            ' Under TsPlus, the remembered folder is replaced by the client-drive share, and zip
            ' is listed first in the filter.
            If TsPlus = True Then
                PathDefault = "\\tsclient\webfile\" 'per leggere il file dal computer locale
            End If


            Dim myDialog As New OpenFileDialog

            If Len(PathDefault) > 0 Then
                myDialog.InitialDirectory = PathDefault
            End If
            If TsPlus = True Then
                myDialog.Filter = "File zip|*.zip|File xml|*.xml|File p7m|*.p7m"
            Else
                myDialog.Filter = "File xml|*.xml|File p7m|*.p7m|File zip|*.zip"

            End If

            Dim IDDocFatt As Long

            If FileImportAuto.Length > 0 Then
                If IO.File.Exists(FileImportAuto) = True Then
                    myDialog.FileName = FileImportAuto
                    GoTo EseguiImport
                End If
            End If

            If myDialog.ShowDialog <> DialogResult.OK Then
                GoTo uscita
            End If

EseguiImport:
            ' The zip branch extracts the archive and imports every file it holds.
            ' ChiediDataRegistrazione is passed through unchanged, no summary message is shown,
            ' and execution then ends at uscita.
            If LCase(IO.Path.GetExtension(myDialog.FileName)) = ".zip" Then
                Dim FilePXml As New clsFIleFattureXml
                FilePXml.ApriFileXML(StrConnessione, CodAnaAzienda, CartellaDTB, PathAllegati, UtenteUI)
                ' Clears the importer's collection of issued headers first, so the check loop
                ' below sees only this run's invoices.
                FilePXml.CancellaCollTestateImportEmesse()
                Dim FilePath As String = FilePXml.EstraiFileZIP(FormP, myDialog.FileName)

                FilePXml.ImportazioneFatture(FormP, False, ProgrammaDiOrigine, FilePath, ChiediDataRegistrazione, NfileLOG)
                If FilePXml.ContaFatture > 0 Then
                    'Verifica della quadratura solo per le emesse........................
                    Dim collTestateCreate As Collection = New Collection

                    collTestateCreate = FilePXml.RestituisciCollTestateImportEmesse
                    If collTestateCreate.Count > 0 Then
                        ' The VB Collection is 1-based, so the loop runs from 1 to Count
                        ' inclusive.
                        For i As Integer = 1 To collTestateCreate.Count
                            If ControlloFormale(collTestateCreate(i), True, False, True) Then
                                CreaFileXML(collTestateCreate(i), 0, False, False, False)
                            End If

                        Next
                    End If
                End If

                FilePXml = Nothing
                Call ApriLog(CType(-1, ADODB.BookmarkEnum))
                GoTo uscita
            End If

            Dim FileXml As New clsFIleFattureXml
            FileXml.ApriFileXML(StrConnessione, CodAnaAzienda, CartellaDTB, PathAllegati, UtenteUI)

            Dim DataRegistrazione As Date
            ' Either asks for the date or uses today's date. FormatDateTime returns a short-date
            ' string that converts back to today at midnight.
            If ChiediDataRegistrazione = True Then
                DataRegistrazione = FileXml.ChiediDataRicezione()
            Else
                DataRegistrazione = FormatDateTime(Now, DateFormat.ShortDate)
            End If

            ' A date in 1980 from the prompt ends the sub without importing. The form is
            ' re-enabled here because Exit Sub bypasses uscita.
            If DataRegistrazione.Year = 1980 Then
                FormP.Enabled = True
                Exit Sub
            End If

            ' Cleared for the same reason as in the zip branch: headers from an earlier import
            ' must not be re-checked.
            FileXml.CancellaCollTestateImportEmesse()

            FileXml.ImportaFileXml(myDialog.FileName, "", False, DataRegistrazione, ProgrammaDiOrigine)
            If FileXml.ContaFatture > 0 Then
                'Verifica della quadratura solo per le emesse........................
                Dim collTestateCreate As Collection = New Collection

                collTestateCreate = FileXml.RestituisciCollTestateImportEmesse
                If collTestateCreate.Count > 0 Then
                    For i As Integer = 1 To collTestateCreate.Count
                        If ControlloFormale(collTestateCreate(i), True, False, True) Then
                            CreaFileXML(collTestateCreate(i), 0, False, False, False)
                        End If
                    Next
                End If

                ' The period DataI–DataF is shown only when at least one document was imported.
                MsgBox("Import terminato. Sono stati importati nr. " & FileXml.ContaFatture & " documenti." & Environment.NewLine & "Periodo: " & FileXml.DataI & " - " & FileXml.DataF, MsgBoxStyle.Information, "Controllo:")
            Else
                MsgBox("Import terminato. Sono stati importati nr. " & FileXml.ContaFatture & " documenti.", MsgBoxStyle.Information, "Controllo:")
            End If

            FileXml = Nothing
            Call ApriLog(CType(-1, ADODB.BookmarkEnum))

uscita:
            FormP.Enabled = True


        Catch ex As Exception
            ' Any exception skips uscita, so the form is re-enabled here as well.
            GestioneErroreNet(Nothing, ex.Message, "import da xml", False)
            FormP.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Returns the gap between a VAT summary's taxable amount and the sum of line totals with the
    ''' same rate and nature, rounded to two decimals. For example, 100.00 against lines of 33.33
    ''' three times gives 0.01. On an error the value assigned so far is returned, which is 0 if the
    ''' failure came before the subtraction.
    ''' </summary>
    Public Function CalcolaArrotondamentoPerGestionali(Ntestata As Long, Imponibile As Decimal, Aliquota As String, Natura As String, Optional Ivato As Boolean = False) As Decimal
        CalcolaArrotondamentoPerGestionali = 0
        Try
            Dim RsDoc As New ADODB.Recordset
            Dim TotaleDett As New Decimal

            TotaleDett = 0


            ' When amounts are not VAT-inclusive, a header with no discount or surcharge rows
            ' returns 0 without reading the lines.
            If Ivato = False Then
                RsDoc = New ADODB.Recordset
                RsDoc.Open("SELECT * From R_ScontiMaggiorazione WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, 1, 1)
                If RsDoc.EOF = True Then
                    RsDoc.Close()
                    RsDoc = Nothing
                    GoTo uscita
                End If
                RsDoc.Close()
                RsDoc = Nothing
            End If

            RsDoc = New ADODB.Recordset
            RsDoc.Open("SELECT PREZZOTOTALE From R_DatiBeniServizi WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND ALIQUOTAIVA='" & Replace(Aliquota, "'", "''") & "' AND NATURA='" & Replace(Natura, "'", "''") & "'", Base, 1, 1)
            Do While RsDoc.EOF = False
                ' Null or non-numeric line totals are skipped rather than counted as zero.
                If IsDBNull(RsDoc(0).Value) = False Then
                    If IsNumeric(RsDoc(0).Value) = True Then
                        TotaleDett = TotaleDett + CDec(RsDoc(0).Value)
                    End If
                End If
                RsDoc.MoveNext()
            Loop
            RsDoc.Close()
            RsDoc = Nothing

            CalcolaArrotondamentoPerGestionali = Imponibile - TotaleDett
            CalcolaArrotondamentoPerGestionali = FormatNumber(CalcolaArrotondamentoPerGestionali, 2)

        Catch ex As Exception
            GestioneErroreNet(Nothing, ex.Message, "CalcolaArrotondamentoPerGestionali", False)
        End Try
uscita:
    End Function


    ''' <summary>
    ''' Returns the path of an HTML rendering written to TEMP, or the input path unchanged if
    ''' anything fails. The stylesheet is chosen by ModuloST and then FormatoTrasmissione; an
    ''' unknown module or format keeps the ordinary-invoice sheet.
    ''' </summary>
    Public Function ConvertiFileStampa(NomeFilexml As String, FormatoTrasmissione As String, ModuloST As String) As String
        ConvertiFileStampa = NomeFilexml

        Try
            ' The output name is the lowercased input file name with ".xml" replaced by ".html".
            Dim PathFilexHTML As String = Environment.GetEnvironmentVariable("TEMP") & "\" & Replace(LCase(IO.Path.GetFileName(NomeFilexml)), ".xml", ".html")
            Dim PathFoglio As String = Environment.GetEnvironmentVariable("TEMP") & "\"
            Dim myxslt As New System.Xml.Xsl.XslCompiledTransform
            Dim PathFoglioStile As String = Application.StartupPath & "\fatturaordinaria_v1.2.3.xsl"
            Dim NomeFoglio As String = "fatturaordinaria_v1.2.3.xsl"

            Select Case ModuloST
                Case "Ministeriale"
                    Select Case FormatoTrasmissione
                        Case "FPA12"
                            PathFoglioStile = Application.StartupPath & "\fatturapa_v1.2.3.xsl"
                            NomeFoglio = "fatturapa_v1.2.3.xsl"
                        Case "FPR12", "FSM10", ""
                            PathFoglioStile = Application.StartupPath & "\fatturaordinaria_v1.2.3.xsl"
                            NomeFoglio = "fatturaordinaria_v1.2.3.xsl"
                    End Select
                Case "AssoSoftware"
                    PathFoglioStile = Application.StartupPath & "\FoglioStileAssoSoftware.xsl"
                    NomeFoglio = "FoglioStileAssoSoftware.xsl"
            End Select

            PathFoglio = PathFoglio & NomeFoglio

            ' The sheet is also copied into TEMP under its bare name, replacing any earlier copy,
            ' so a file there that references it by name can find it.
            If IO.File.Exists(PathFoglio) = True Then Kill(PathFoglio)
            IO.File.Copy(PathFoglioStile, PathFoglio)

            myxslt.Load(PathFoglioStile)
            myxslt.Transform(NomeFilexml, PathFilexHTML)

            If IO.File.Exists(PathFilexHTML) = True Then
                ' When the output path still has an .xml extension, the transform result is
                ' discarded and the source XML is copied in its place. A stylesheet processing
                ' instruction is then inserted after the first '>', so a browser applies the TEMP
                ' copy of the sheet.
                If LCase(IO.Path.GetExtension(PathFilexHTML)) = ".xml" Then
                    Kill(PathFilexHTML)
                    IO.File.Copy(NomeFilexml, PathFilexHTML)

                    Dim OpenXmlFile As String = IO.File.ReadAllText(PathFilexHTML)
                    Dim Apice As Integer
                    Dim StringaXMl As String = "><?xml-stylesheet type=""text/xsl"" href=""" & NomeFoglio & """?>"

                    Apice = InStr(1, OpenXmlFile, ">")
                    If Apice > 0 Then
                        ' Skips the insertion when the file already carries a stylesheet
                        ' instruction, so it is never added twice.
                        Apice = InStr(1, OpenXmlFile, "xml-stylesheet type")
                        If Apice = 0 Then
                            OpenXmlFile = Replace(OpenXmlFile, ">", StringaXMl, 1, 1)
                            IO.File.WriteAllText(PathFilexHTML, OpenXmlFile)
                        End If
                    End If
                End If
            End If
            ConvertiFileStampa = PathFilexHTML

        Catch ex As Exception
            GestioneErroreNet(Nothing, ex.Message, "ConvertiFileStampa", False)
        End Try

uscita:

    End Function

    ''' <summary>
    ''' Reads the company's VAT number, refreshes NumeroWB and asks the selected service how many
    ''' purchase invoices are waiting. An answer of 0 becomes -1, so callers can tell "counted,
    ''' none" from the reset value 0.
    ''' </summary>
    Public Sub ConteggioFattureSDI()
        Try
            FaseConteggioFattureDaScaricare = True
            FattureDaScaricare = 0

            Dim PIvaAzienda As String = ""
            Dim RsAz As New ADODB.Recordset
            RsAz.Open("SELECT * FROM AZIENDE WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, 1, 1)
            If RsAz.EOF = False Then
                ' With no company row the VAT number is sent empty.
                PIvaAzienda = RsAz!PARTITAIVA
            End If
            RsAz.Close()
            RsAz = Nothing


            ImpostaUrlWebService()

            ' All three clients are built, but only the one matching NumeroWB is called. Any other
            ' NumeroWB value leaves the count at 0, which then becomes -1.
            Dim ScaricaWB As New FatturaPA.ScaricaRicevutaMAJ.ScaricaRicevutaMA
            Dim ScaricaWB2 As New FatturaPA.ScaricaRIcevutaMAJ2.ScaricaRicevutaMA
            Dim ScaricaWB3 As New FatturaPA.TESTScaricaRicevutaMAJ.ScaricaRicevutaMA

            Select Case NumeroWB
                Case 0
                    FattureDaScaricare = ScaricaWB.ContaFattureACQ(GuidWB, "PASSWORD_SERVIZIO", PIvaAzienda)
                Case 1
                    FattureDaScaricare = ScaricaWB2.ContaFattureACQ(GuidWB, "PASSWORD_SERVIZIO", PIvaAzienda)
                Case 2
                    FattureDaScaricare = ScaricaWB3.ContaFattureACQ(GuidWB, "PASSWORD_SERVIZIO", PIvaAzienda)
            End Select


            ScaricaWB = Nothing
            ScaricaWB2 = Nothing

            If FattureDaScaricare = 0 Then FattureDaScaricare = -1

        Catch ex As Exception
            GestioneErroreNet(Nothing, ex.Message, "ConteggioFattureSDI", True)
        End Try
        FaseConteggioFattureDaScaricare = False

    End Sub
    ''' <summary>
    ''' Returns True only when the file text contains the exact FSM10 FormatoTrasmissione element. A
    ''' namespace prefix or whitespace inside the tags will not match, and read errors return False.
    ''' </summary>
    Public Function FatturaSempificata(NomeFileXml As String) As Boolean
        FatturaSempificata = False

        Try
            Dim RicercaTesto As Long
            Dim testo As String
            FatturaSempificata = False

            testo = IO.File.ReadAllText(NomeFileXml)
            RicercaTesto = InStr(1, testo, "<FormatoTrasmissione>FSM10</FormatoTrasmissione>")

            If RicercaTesto > 0 Then
                FatturaSempificata = True
                Exit Function
            End If


        Catch ex As Exception
            GestioneErroreNet(Nothing, ex.Message, "FatturaSempificata", False)
        End Try


    End Function

    ''' <summary>
    ''' Resets NumeroWB to 0, then raises it from the database and the test flag. It uses its own
    ''' connection built from StrConnessione rather than the shared Base.
    ''' </summary>
    Public Sub ImpostaUrlWebService()
        NumeroWB = 0
        Dim BaseCn As New ADODB.Connection
        Try
            BaseCn.ConnectionString = StrConnessione
            BaseCn.Open()

            Dim RsAz As New ADODB.Recordset
            ' This query is not filtered by company: any row with WB2 = -1 selects the second
            ' service.
            RsAz.Open(ConvSQL("SELECT WB2 FROM AZIENDE WHERE WB2=-1", False, False), BaseCn, 1, 1)
            If RsAz.EOF = False Then
                NumeroWB = 1
            End If
            RsAz.Close()
            RsAz = Nothing

            ' The test environment overrides the database choice.
            If AmbienteTest = True Then
                NumeroWB = 2
            End If

            RsAz = New ADODB.Recordset
            RsAz.Open(ConvSQL("SELECT ScaricaAzMT FROM AZIENDE WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", False, False), BaseCn, 1, 1)
            If RsAz.EOF = False Then
                If IsDBNull(RsAz("ScaricaAzMT").Value) = False Then ScaricaMetaDati = RsAz("ScaricaAzMT").Value
            End If
            RsAz.Close()
            RsAz = Nothing


            BaseCn.Close()
            BaseCn = Nothing
        Catch ex As Exception
            ' On error the private connection is closed only if it is still open, so Close is not
            ' called on an unopened connection.
            If BaseCn IsNot Nothing AndAlso (BaseCn.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then BaseCn.Close()
            GestioneErroreNet(Nothing, ex.Message, "ImpostaUrlWebService", False)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the first text node at or after the first node named Tipo. The file path is set only
    ''' under TsPlus, and any error is swallowed, leaving the empty default.
    ''' </summary>
    Public Function RestituisciValoreXML(Tipo As String) As String
        RestituisciValoreXML = ""

        Dim trovato As Boolean = False

        Try
            Dim PathFileXml As String = ""
            Dim IsFree As Boolean = True

            If TsPlus = True Then
                PathFileXml = Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\WelvaNor\JalvevioAziendale\TsPlus.xml"
            End If

            Dim reader As XmlTextReader = New XmlTextReader(PathFileXml)
            reader.MoveToContent()
            'Loop through the XML file until the end.
            While reader.Read()
                ' Once a name matches, trovato stays true. If that element has no text, the next
                ' text found later in the file is returned.
                If Tipo = reader.Name Then
                    trovato = True
                End If

                If trovato = True Then
                    If reader.NodeType = XmlNodeType.Text Then
                        RestituisciValoreXML = reader.Value
                        Exit While
                    End If
                End If
            End While

            reader.Close()

        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Returns True unless building the client or calling VerificaPartitaIVAGuid throws; the call's
    ''' result is ignored, and only whether it raises an error counts.
    ''' </summary>
    Public Function ServerInLinea() As Boolean
        ServerInLinea = True
        Try
            Dim endpointAddress As System.ServiceModel.EndpointAddress
            ' xs is the client of the service chosen by NumeroWB, as in VerificaGiudAutorizzato.
            Dim xs As Object = Nothing
            ' A NumeroWB outside 0–2 leaves xs as Nothing, so the late-bound call throws and the
            ' result is False.
            Select Case NumeroWB
                Case 0
                    endpointAddress = New System.ServiceModel.EndpointAddress("https://ricevute.example/ScaricaRicevutaMA.asmx?wsdl")
                    xs = New FatturaPA.ScaricaRicevutaMAJ.ScaricaRicevutaMA
                Case 1
                    endpointAddress = New System.ServiceModel.EndpointAddress("https://www.ricevute-it.example/scaricaricevutama.asmx?wsdl")
                    xs = New FatturaPA.ScaricaRIcevutaMAJ2.ScaricaRicevutaMA
                Case 2
                    endpointAddress = New System.ServiceModel.EndpointAddress("https://www.ricevute.example/scaricaricevutama.asmx?wsdl")
                    xs = New FatturaPA.TESTScaricaRicevutaMAJ.ScaricaRicevutaMA
            End Select

            Dim WSHttpBinding As New System.ServiceModel.BasicHttpBinding(ServiceModel.BasicHttpSecurityMode.Transport)
            WSHttpBinding.Security.Transport.ClientCredentialType = ServiceModel.HttpClientCredentialType.Basic
            WSHttpBinding.MessageEncoding = ServiceModel.WSMessageEncoding.Mtom

            ' This replaces the process-wide HTTPS certificate check: a certificate is accepted
            ' only when it has no policy errors, and the rule holds for every later HTTPS request
            ' in the process.
            Net.ServicePointManager.ServerCertificateValidationCallback = Function(sende As Object, certificate As Security.Cryptography.X509Certificates.X509Certificate, chain As Security.Cryptography.X509Certificates.X509Chain, sslPolicyErrors As Net.Security.SslPolicyErrors)
                                                                              Return sslPolicyErrors = Net.Security.SslPolicyErrors.None
                                                                          End Function
            Dim Ritorno As Boolean = xs.VerificaPartitaIVAGuid("", "", "")

            xs = Nothing
        Catch ex As Exception
            ServerInLinea = False
        End Try

    End Function

    ''' <summary>
    ''' Returns the text between the first and second underscores of the name, or "0" when there are
    ''' fewer than two. For "A_B12_C.xml" the underscores sit at 2 and 6, so Mid(name, 3, 3) gives
    ''' "B12". Two adjacent underscores give an empty string.
    ''' </summary>
    Public Function RestituisciPInvioRicevuta(NomeFileXml As String) As String
        RestituisciPInvioRicevuta = "0"

        Try
            Dim Apice As Integer = InStr(1, NomeFileXml, "_")
            If Apice > 0 Then
                Dim Apice1 As Integer = InStr(Apice + 1, NomeFileXml, "_")
                If Apice1 > 0 Then
                    RestituisciPInvioRicevuta = Mid(NomeFileXml, Apice + 1, (Apice1 - Apice) - 1)
                End If
            End If


        Catch ex As Exception
            GestioneErroreNet(Nothing, ex.Message, "RestituisciPInvioRicevuta", False)
        End Try

    End Function


End Module
