' The part of basModulo that the sending to the exchange system uses and that no file of the
' project held: the receipt-download guard, the relay's checks of the licence GUID, and the reading of
' a query with parameters into a table (the issued-invoice screens).

Partial Module basModulo
    ''' <summary>True while receipts are being downloaded from the exchange system.</summary>
    Public FaseScaricamentoSDI As Boolean

    ''' <summary>Asks the relay service whether GuidWB may send (the caller keeps it in GuidAutorizzato).</summary>
    Public Function VerificaGiudAutorizzato() As Boolean
        VerificaGiudAutorizzato = False
        Try
            If Len(GuidWB) = 0 Then Exit Function
            ImpostaUrlWebService()
            Select Case NumeroWB
                Case 1
                    VerificaGiudAutorizzato = New FatturaPA.ScaricaRIcevutaMAJ2.ScaricaRicevutaMA().ControlloAutorizzazioniInvio(GuidWB, "<CHIAVE_SERVIZIO>")
                Case 2
                    VerificaGiudAutorizzato = New FatturaPA.TESTScaricaRicevutaMAJ.ScaricaRicevutaMA().ControlloAutorizzazioniInvio(GuidWB, "<CHIAVE_SERVIZIO>")
                Case Else
                    VerificaGiudAutorizzato = New FatturaPA.ScaricaRicevutaMAJ.ScaricaRicevutaMA().ControlloAutorizzazioniInvio(GuidWB, "<CHIAVE_SERVIZIO>")
            End Select
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "VerificaGiudAutorizzato", True)
        End Try
    End Function

    ''' <summary>Asks the relay service whether GuidWB may work for the company's VAT number (the caller keeps it in GuidAutorizzatoPIVA).</summary>
    Public Function VerificaGiudPartitaIVAAutorizzato() As Boolean
        VerificaGiudPartitaIVAAutorizzato = False
        Try
            If Len(GuidWB) = 0 Then Exit Function
            If Len(PartitaIVAAz) = 0 Then CompilaVariabiliAz()
            ImpostaUrlWebService()
            Select Case NumeroWB
                Case 1
                    VerificaGiudPartitaIVAAutorizzato = New FatturaPA.ScaricaRIcevutaMAJ2.ScaricaRicevutaMA().VerificaPartitaIVAGuid(GuidWB, PartitaIVAAz, "<CHIAVE_SERVIZIO>")
                Case 2
                    VerificaGiudPartitaIVAAutorizzato = New FatturaPA.TESTScaricaRicevutaMAJ.ScaricaRicevutaMA().VerificaPartitaIVAGuid(GuidWB, PartitaIVAAz, "<CHIAVE_SERVIZIO>")
                Case Else
                    VerificaGiudPartitaIVAAutorizzato = New FatturaPA.ScaricaRicevutaMAJ.ScaricaRicevutaMA().VerificaPartitaIVAGuid(GuidWB, PartitaIVAAz, "<CHIAVE_SERVIZIO>")
            End Select
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "VerificaGiudPartitaIVAAutorizzato", True)
        End Try
    End Function

    ''' <summary>The rows of a query on Base whose ? parameters take Valori in order (text or numbers).</summary>
    Public Function TabellaParametri(ByVal Sql As String, ParamArray Valori() As Object) As DataTable
        Dim Cmd As New ADODB.Command
        Cmd.ActiveConnection = Base
        Cmd.CommandText = Sql
        For Each V As Object In Valori
            Cmd.Parameters.Append(Cmd.CreateParameter("", If(TypeOf V Is String, ADODB.DataTypeEnum.adVarWChar, ADODB.DataTypeEnum.adInteger), ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(CStr(V))), V))
        Next
        Dim Rs As New ADODB.Recordset
        Rs.Open(Cmd, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
        Dim Dt As New DataTable
        For I As Integer = 0 To Rs.Fields.Count - 1
            Dt.Columns.Add(Rs.Fields(I).Name, GetType(Object))
        Next
        Do Until Rs.EOF
            Dim Riga As DataRow = Dt.NewRow()
            For I As Integer = 0 To Rs.Fields.Count - 1
                Riga(I) = If(Rs.Fields(I).Value, DBNull.Value)
            Next
            Dt.Rows.Add(Riga)
            Rs.MoveNext()
        Loop
        Rs.Close()
        Return Dt
    End Function
End Module
