''' <summary>
''' What the activation and renewal forms share with the program that opens them: the outcome flags
''' it reads when a form closes, the link opener and the database connection string.
''' </summary>
Public Module basRegistrazione
    ''' <summary>The form has finished (any path).</summary>
    Public Uscita As Boolean
    ''' <summary>The user left without a licence (Esci, Acquista) or the renewal notice was closed.</summary>
    Public StoUscendo As Boolean
    ''' <summary>The program may go on with the licence it has.</summary>
    Public LicenzaCorretta As Boolean

    ''' <summary>Opens a web address with the system's default program.</summary>
    Public Sub ApriLink(ByVal ILink As String)
        Dim p As New Process
        p.StartInfo.FileName = ILink
        p.StartInfo.UseShellExecute = True
        Try
            p.Start()
        Catch ex As Exception
            ' (on Linux, where Mono does not open web addresses, the desktop's opener xdg-open)
            If IO.Path.DirectorySeparatorChar = "/"c Then Process.Start("xdg-open", """" & ILink & """") : Exit Sub
            MsgBox("Impossibile aprire " & ILink & Environment.NewLine & ex.Message, MsgBoxStyle.Information, "Controllo:")
        End Try
    End Sub

    ''' <summary>
    ''' The program's connection string (as 003 basModulo.CostruisciConnessione builds it, without
    ''' saving anything): Access (Dati.mdb at the Connessione path, a file or its folder) or SQL Server.
    ''' </summary>
    Public Function CostruisciConnessione() As String
        Dim TipoServer As String = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        If Trim(TipoServer) <> "" AndAlso TipoServer <> "ACCESS" Then
            Return "Provider=sqloledb;Data Source=" & GetSetting("FatturaPAUI", "Costanti", "NomeServerSQL", "") & ";Initial Catalog=" & GetSetting("FatturaPAUI", "Costanti", "NomeDBSQL", "") & ";User Id=<DB_USER>;Password=<DB_PASSWORD>;"
        End If
        Dim ConnessioneDTB As String = GetSetting("FatturaPAUI", "Costanti", "Connessione", "")
        If Trim(ConnessioneDTB) = "" Then ConnessioneDTB = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ZallaFen\FatturaPA\Dati.mdb"
        If File.Exists(ConnessioneDTB) = False Then ConnessioneDTB = ConnessioneDTB & "\Dati.mdb"
        Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & ConnessioneDTB & ";Mode=ReadWrite|Share Deny None;Persist Security Info=False;Jet OLEDB:Database Password=<DB_PASSWORD>;"
    End Function
End Module
