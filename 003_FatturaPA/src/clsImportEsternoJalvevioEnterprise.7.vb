' Two read-only lookups against the accounting data, each running a parameterized ADODB query and
' returning a default when nothing matches. The first reads a register code from LibriContabili on
' the BaseMAG connection, filtered by CodiceAzJalvevio. The second reads an invoice header number
' from T_DATIGENERALI on the Base connection, filtered by CodAnaAzienda, after calling RiapriDTB.
Imports ADODB
Imports DevExpress.XtraEditors

Partial Public Class clsImportEsternoJalvevioEnterprise
    ''' <summary>
    ''' Returns an empty string when no row matches, when the field is NULL, or when the stored code
    ''' is numeric.
    ''' </summary>
    Private Function SiglaRegistroDaNRegistroIVA(ByVal AnnoPartita As String, ByVal TipoRegistroPartita As String, ByVal NRegistroIVAPartita As Integer) As String
        Dim rs As New ADODB.Recordset
        Dim cmd As New ADODB.Command
        Dim SiglaRegistro As String

        SiglaRegistro = ""

        cmd.ActiveConnection = BaseMAG
        cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
        cmd.CommandText = "SELECT SiglaRegistro FROM LibriContabili " &
                " WHERE CodiceAz=? and Anno=? and TipoRegistro=? and NRegistro=?"
        ' Appending "" turns a Nothing value into an empty string, so the parameter is never
        ' Nothing.
        cmd.Parameters.Append(cmd.CreateParameter("CodiceAz", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, CodiceAzJalvevio & ""))
        cmd.Parameters.Append(cmd.CreateParameter("Anno", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, AnnoPartita & ""))
        cmd.Parameters.Append(cmd.CreateParameter("TipoRegistro", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, TipoRegistroPartita & ""))
        cmd.Parameters.Append(cmd.CreateParameter("NRegistro", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , NRegistroIVAPartita))

        ' Only the first matching row is read, so a forward-only read-only cursor is enough.
        rs.Open(cmd, , ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        If Not rs.EOF Then
            If Not IsDBNull(rs.Fields("SiglaRegistro").Value) Then
                SiglaRegistro = rs.Fields("SiglaRegistro").Value
            End If
            ' A purely numeric code is discarded: "12" becomes "", while "A1" is kept.
            If IsNumeric(SiglaRegistro) Then
                SiglaRegistro = ""
            End If
        End If
        rs.Close()

        Return SiglaRegistro
    End Function

    ''' <summary>
    ''' NTESTATA of the invoice imported from the Enterprise document NtestataJalvevio of year
    ''' AnnoJalvevio (NTESTATAABACO, ANNOABACO) with type TipoAV; 0 when it was never imported.
    ''' </summary>
    Private Function TrovaTestataPerJalvevio(ByVal NtestataJalvevio As Object, ByVal AnnoJalvevio As Object, ByVal TipoAV As Object) As Long
        ' Stays 0 when no row matches or when any step before the read throws.
        TrovaTestataPerJalvevio = 0
        Try
            RiapriDTB()
            Dim Cmd As New ADODB.Command
            Cmd.ActiveConnection = Base
            Cmd.CommandText = "SELECT NTESTATA FROM T_DATIGENERALI WHERE NTESTATAABACO=? AND ANNOABACO=? AND CODICEAZ=? AND TIPOAV=?"
            ' CLng throws on a non-numeric value; the Catch then reports it and the result stays
            ' 0.
            Cmd.Parameters.Append(Cmd.CreateParameter("NTESTATAABACO", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 4, CLng(NtestataJalvevio)))
            Cmd.Parameters.Append(Cmd.CreateParameter("ANNOABACO", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 4, CStr(AnnoJalvevio)))
            Cmd.Parameters.Append(Cmd.CreateParameter("CODICEAZ", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 6, CodAnaAzienda))
            Cmd.Parameters.Append(Cmd.CreateParameter("TIPOAV", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 1, CStr(TipoAV)))
            Dim Rs As New ADODB.Recordset
            Rs.Open(Cmd, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not Rs.EOF Then TrovaTestataPerJalvevio = Rs.Fields("NTESTATA").Value
            Rs.Close()
        Catch ex As Exception
            ' The error is reported and not rethrown, so callers see 0 instead of an exception.
            GestioneErroreNet(0, ex.Message, "TrovaTestataPerJalvevio", False)
        End Try
    End Function
End Class
