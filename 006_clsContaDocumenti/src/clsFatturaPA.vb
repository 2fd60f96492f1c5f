''' <summary>
''' The document counters: frmAbout opens the screen through ApriFormContatori; frmContatori asks
''' for the number of documents of each year and document type, issued (V) and received (A).
''' </summary>
Public Class clsFatturaPA

    Private Base As ADODB.Connection

    Public Sub ApriFormContatori()
        Using frm As New frmContatori
            frm.ShowDialog()
        End Using
    End Sub

    ''' <summary>Opens the program's database, found as the program finds it (registry FatturaPAUI\Costanti).</summary>
    Public Sub ApriConnessione()
        Base = New ADODB.Connection
        Base.Open(CostruisciConnessione())
    End Sub

    Public Sub ChiudiConnessione()
        Base.Close()
        Base = Nothing
    End Sub

    ''' <summary>The documents dated (DATAREALE) in the year, issued and received.</summary>
    Public Function RestituisciNrDocPerAnno(Anno As Integer) As Long
        Return Conta("SELECT COUNT(*) FROM T_DATIGENERALI WHERE YEAR(DATAREALE)=?", Anno)
    End Function

    ''' <summary>The documents of the year with type TipoDoc (TD01...), issued (TipoAV "V") or received ("A").</summary>
    Public Function RestituisciNrDocPerAnnoeTipo(Anno As Integer, TipoDoc As String, TipoAV As String) As Long
        Return Conta("SELECT COUNT(*) FROM T_DATIGENERALI WHERE YEAR(DATAREALE)=? AND TIPODOC=? AND TIPOAV=?", Anno, TipoDoc, TipoAV)
    End Function

    Private Function Conta(Sql As String, ParamArray Valori() As Object) As Long
        Dim Cmd As New ADODB.Command
        Cmd.ActiveConnection = Base
        Cmd.CommandText = Sql
        For Each v In Valori
            If TypeOf v Is Integer Then
                Cmd.Parameters.Append(Cmd.CreateParameter("", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , v))
            Else
                Cmd.Parameters.Append(Cmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, v))
            End If
        Next
        Dim Rs As New ADODB.Recordset
        Rs.Open(Cmd, , ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        Conta = CLng(Rs.Fields(0).Value)
        Rs.Close()
    End Function

    ''' <summary>
    ''' The connection string the program builds (003 basModulo CostruisciConnessione), read only:
    ''' Access (Dati.mdb at the Connessione path, a file or its folder) or SQL Server.
    ''' </summary>
    Private Function CostruisciConnessione() As String
        Dim TipoServer As String = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        If Trim(TipoServer) <> "" AndAlso TipoServer <> "ACCESS" Then
            Return "Provider=sqloledb;Data Source=" & GetSetting("FatturaPAUI", "Costanti", "NomeServerSQL", "") & ";Initial Catalog=" & GetSetting("FatturaPAUI", "Costanti", "NomeDBSQL", "") & ";User Id=<DB_USER>;Password=<DB_PASSWORD>;"
        End If
        Dim ConnessioneDTB As String = GetSetting("FatturaPAUI", "Costanti", "Connessione", "")
        If Trim(ConnessioneDTB) = "" Then ConnessioneDTB = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ZallaFen\FatturaPA\Dati.mdb"
        If File.Exists(ConnessioneDTB) = False Then ConnessioneDTB = ConnessioneDTB & "\Dati.mdb"
        Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & ConnessioneDTB & ";Mode=ReadWrite|Share Deny None;Persist Security Info=False;Jet OLEDB:Database Password=<DB_PASSWORD>;"
    End Function

End Class
