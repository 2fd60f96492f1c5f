Module basModulo

    ''' <summary>The user's answer in frmGestioneErrore ("SI", "NO"), sent with the report.</summary>
    Public SINO As String = ""

    ''' <summary>
    ''' Reads a value from the licence file %LOCALAPPDATA%\ZallaFen\backupftpa.xml (written by
    ''' 009): the child NomeNodo of the node NomeNodoPadre, with the same node names (GUID is
    ''' stored as Ripristino). A missing file or node gives "".
    ''' </summary>
    Public Function LeggiDatoXml(NomeNodoPadre As String, NomeNodo As String) As String
        Dim File As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "ZallaFen", "backupftpa.xml")
        Select Case NomeNodo
            Case "Licenza" : NomeNodo = "Codbackup"
            Case "GUID" : NomeNodo = "Ripristino"
            Case "Codicemacchina" : NomeNodo = "Codripristino"
        End Select
        If Not IO.File.Exists(File) Then Return ""
        Dim Doc As New Xml.XmlDocument
        Doc.Load(File)
        Dim Dato As String = ""
        For Each nd As Xml.XmlNode In Doc.GetElementsByTagName(NomeNodoPadre)
            For Each figlio As Xml.XmlNode In nd.ChildNodes
                If UCase(figlio.Name) = UCase(NomeNodo) Then Dato = figlio.InnerText
            Next
        Next
        Return Dato
    End Function

End Module
