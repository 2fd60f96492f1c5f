Imports clsConservazioneDF

' Preservation (001): a package is built from the selected invoices and uploaded to the company's FTP
' server (CREDENZIALIDF), here Debian's pyftpdlib at the port the code uses (990), on a loopback address
' of its own (127.0.0.x), so that two test runs on one machine do not share a server.
Public Class ConservazioneTest
    Implements IDisposable

    ''' <summary>
    ''' One folder per instance holds the database, the temp folder and the FTP root, and it is
    ''' deleted as a whole in Dispose.
    ''' </summary>
    Private ReadOnly Cartella As String = Path.Combine(Path.GetTempPath(), "conservazione-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The server serves this folder, so uploaded files can be checked directly on disk.
    ''' </summary>
    Private ReadOnly RadiceFtp As String = Path.Combine(Cartella, "ftp")
    Private ReadOnly Server As Diagnostics.Process
    ''' <summary>
    ''' Seeding from a new GUID's hash keeps instances created in the same tick from drawing the
    ''' same address; Next(2, 255) yields 2 to 254, which stays clear of 127.0.0.1.
    ''' </summary>
    Private ReadOnly Host As String = "127.0.0." & New Random(Guid.NewGuid().GetHashCode()).Next(2, 255)

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(RadiceFtp, "conservazione"))
        Directory.CreateDirectory(Path.Combine(Cartella, "tmp"))
        ' The user and password given here must match the CREDENZIALIDF row written below; -w lets
        ' the user write, which the upload needs.
        Server = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("/usr/bin/python3", "-m pyftpdlib -i " & Host & " -p 990 -w -d " & RadiceFtp & " -u utente -P segreto") With {.UseShellExecute = False, .RedirectStandardError = True})
        ' Standard error is redirected and drained by an empty handler, so a full pipe cannot
        ' block the server while it logs.
        AddHandler Server.ErrorDataReceived, Sub(s, e)
                                              End Sub
        Server.BeginErrorReadLine()
        ' Polls with plain TCP connects every 200 ms; after 10 seconds the last connection error
        ' is rethrown and the constructor fails.
        Dim t0 = Now
        Do
            Try
                Using c As New Net.Sockets.TcpClient(Host, 990)
                End Using
                Exit Do
            Catch ex As Exception
                If (Now - t0).TotalSeconds > 10 Then Throw
                Threading.Thread.Sleep(200)
            End Try
        Loop

        Dim db = Path.Combine(Cartella, "Dati.mdb")
        File.WriteAllBytes(db, {})
        ' These are shared globals read by ConservaDocumenti; the company code must equal CODICEAZ
        ' in both tables, and every test relies on the constructor having set them.
        basCostanti.StrConnessione = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & db
        basCostanti.CodAnaAzienda = "000001"
        basCostanti.CartellaDtb = Cartella
        basCostanti.CartellaTMP = Path.Combine(Cartella, "tmp")
        ' the metadata template that ships with 001, laid beside Dati.mdb as the start script lays it
        File.Copy(Path.Combine(DatiMdb.Radice, "001_clsConservazioneDF", "src", "ipdvfatture.txt"), Path.Combine(Cartella, "ipdvfatture.txt"))
        Dim cn As New ADODB.Connection
        cn.Open(basCostanti.StrConnessione)
        ' The credentials point at this instance's host and at the "conservazione" folder created
        ' under the FTP root.
        cn.Execute("CREATE TABLE CREDENZIALIDF (CODICEAZ TEXT(6), HOSTDF TEXT(50), UTENTEDF TEXT(50), PASSWORDDF TEXT(50), CARTELLA TEXT(50), CONSTRAINT PK_CREDENZIALIDF PRIMARY KEY (CODICEAZ))")
        cn.Execute("INSERT INTO CREDENZIALIDF VALUES ('000001', '" & Host & "', 'utente', 'segreto', 'conservazione')")
        cn.Execute("CREATE TABLE FILECREATIACQ (CODICEAZ TEXT(6), NTESTATA LONG, DOCFLY BIT, STATODF TEXT(50), NOMECONSERVAZIONE TEXT(255))")
        ' Header 7 starts out marked as sent (DOCFLY -1 is True, state INVIATO, an old name), so
        ' the rejection test can see it reset.
        cn.Execute("INSERT INTO FILECREATIACQ VALUES ('000001', 7, -1, 'INVIATO', 'VECCHIO')")
        cn.Close()
    End Sub

    ''' <summary>
    ''' Writes one XML file per argument, padded with that many characters, and adds a row naming
    ''' it; every row uses header 7 to tie it to the FILECREATIACQ row.
    ''' </summary>
    Private Function Documenti(ParamArray dimensioni() As Integer) As System.Data.DataTable
        Dim dt As New System.Data.DataTable
        For Each c In {"NOMEFILE", "TIPODOCUMENTO", "DATADOCUMENTO", "CODICEFISCALECESSIONARIO", "PARTITAIVACESSIONARIO", "DENOMINAZIONECESSIONARIO",
                       "CODICEFISCALEAZ", "PARTITAIVAAZ", "DENOMINAZIONEAZ", "CODICEFISCALECEDENTE", "PARTITAIVACEDENTE", "DENOMINAZIONECEDENTE", "NUMERODOCUMENTO", "NTESTATA"}
            ' Only DATADOCUMENTO is typed Date; every other column, NTESTATA included, is a
            ' string.
            dt.Columns.Add(c, If(c = "DATADOCUMENTO", GetType(Date), GetType(String)))
        Next
        For i = 0 To dimensioni.Length - 1
            ' For i from 0 to 9 this gives five-digit numbers such as IT01234567890_00000.xml, the
            ' names the first test checks.
            Dim f = Path.Combine(Cartella, "IT01234567890_0000" & i & ".xml")
            ' The file size is the padding plus 41 characters of tags, so 11 * 1024 * 1024 gives a
            ' file just over 11 MiB.
            File.WriteAllText(f, "<FatturaElettronica>" & New String("x"c, dimensioni(i)) & "</FatturaElettronica>")
            dt.Rows.Add(f, "TD01", New Date(2024, 1, 15), "RSSMRA80A01H501U", "09876543210", "Cliente & Figli", "01234567890", "01234567890", "Azienda Srl",
                        "01234567890", "01234567890", "Azienda Srl", CStr(i + 1), "7")
        Next
        Return dt
    End Function

    <Fact>
    Public Sub UnPacchettoDiDueFattureArrivaAlServerFtp()
        Dim esito As Boolean
        Using r As New Risposte()
            ' Two small files (100 and 200 characters of padding) in package PACCO1, with the last
            ' argument False.
            esito = basCostanti.ConservaDocumenti(Documenti(100, 200), "PACCO1", False)
        End Using
        Assert.True(esito)
        Dim remoto = Path.Combine(RadiceFtp, "conservazione", "PACCO1")
        Assert.True(File.Exists(Path.Combine(remoto, "IT01234567890_00000.xml")))
        Assert.True(File.Exists(Path.Combine(remoto, "IT01234567890_00001.xml")))
        Dim indice As New Xml.XmlDocument
        ' Single requires exactly one IPDV- index in the package folder.
        indice.Load(Directory.GetFiles(remoto, "IPDV-*.xml").Single())
        Assert.Equal("PDV_PACCO1", indice.SelectSingleNode("/PDV/pdvid").InnerText)
        ' One file entry for each of the two invoices.
        Assert.Equal(2, indice.SelectNodes("/PDV/files/file").Count)
    End Sub

    <Fact>
    Public Sub UnPacchettoOltreDieciMegaVieneRifiutatoERimessoInCoda()
        Dim esito As Boolean
        Using r As New Risposte("OK")
            ' A single file of over 11 MiB exceeds the ten-megabyte limit the test name speaks of;
            ' the last argument is True here.
            esito = basCostanti.ConservaDocumenti(Documenti(11 * 1024 * 1024), "PACCO2", True)
            ' The one queued answer must have been used, so exactly one message was shown.
            Assert.Equal(0, r.Restanti)
        End Using
        Assert.False(esito)
        ' The package folder is absent on the server, so nothing was uploaded.
        Assert.False(Directory.Exists(Path.Combine(RadiceFtp, "conservazione", "PACCO2")))
        Dim cn As New ADODB.Connection
        cn.Open(basCostanti.StrConnessione)
        Dim rs = cn.Execute("SELECT DOCFLY, STATODF, NOMECONSERVAZIONE FROM FILECREATIACQ WHERE NTESTATA=7")
        ' After the refusal the header's row is reset: DOCFLY is false, and the state and
        ' preservation name are emptied.
        Assert.False(CBool(rs("DOCFLY").Value))
        Assert.Equal("", rs("STATODF").Value)
        Assert.Equal("", rs("NOMECONSERVAZIONE").Value)
        rs.Close()
        cn.Close()
    End Sub

    <Fact>
    Public Sub ConCredenzialiErrateSiApronoLeCredenzialiENonSiInviaNulla()
        Dim cn As New ADODB.Connection
        cn.Open(basCostanti.StrConnessione)
        ' Only the password changes, so the message checked below shows the real host, user and
        ' folder next to the wrong password.
        cn.Execute("UPDATE CREDENZIALIDF SET PASSWORDDF='sbagliata'")
        cn.Close()
        Using r As New Risposte("OK", "Annulla")
            basCostanti.ConservaDocumenti(Documenti(100), "PACCO3", False)
            Assert.Equal(0, r.Restanti)
            ' Visti(1) is the second message shown, which lists the stored credentials.
            Assert.Equal("Credenziali conservazione: Host " & Host & " Utente utente Password sbagliata Cartella conservazione", r.Visti(1))
        End Using
        ' Joining the names of every entry below the remote folder gives "" only when nothing at
        ' all was created, not even an empty package folder.
        Assert.Equal("", String.Join(" ", Directory.GetFileSystemEntries(Path.Combine(RadiceFtp, "conservazione"), "*", SearchOption.AllDirectories).Select(AddressOf Path.GetFileName)))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Waits for the server to end before the folder it serves is deleted.
        If Not Server.HasExited Then Server.Kill()
        Server.WaitForExit()
        Directory.Delete(Cartella, True)
    End Sub
End Class
