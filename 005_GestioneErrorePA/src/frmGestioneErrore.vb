' Error dialog whose Si and No buttons record the answer in SINO, optionally send a report through
' the web service, and close with the matching DialogResult. The report carries the error text and
' an installation GUID, or "Demo". When a marker XML file exists under the common application data
' folder, the report is marked as remote; otherwise the machine code, OS name and answer are
' added. The machine code comes from the processor ID read through WMI, and a saved setting
' remembers when the fixed fallback code had to be used.
Imports System.Management

Public Class frmGestioneErrore
    Private Sub Si_Button_Click(sender As Object, e As EventArgs) Handles Si_Button.Click
        ' Set before sending because the report text includes the answer.
        SINO = "SI"
        InviaSegnalazione()
        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()

    End Sub

    Private Sub No_Button_Click(sender As Object, e As EventArgs) Handles No_Button.Click
        SINO = "NO"
        InviaSegnalazione()
        Me.DialogResult = Windows.Forms.DialogResult.No
        Me.Close()
    End Sub

    Private Sub InviaSegnalazione()
        ' Any exception from reading the GUID or calling the service is caught and discarded, so
        ' the buttons still set DialogResult and close the dialog.
        Try
            If chkInvia.Checked = True Then
                Dim GuidUnivoco As String = "Demo"
                GuidUnivoco = LeggiDatoXml("FatturaElettronica", "GUID")
                If Len(GuidUnivoco) = 0 Then GuidUnivoco = "Demo"

                Cursor.Current = Cursors.WaitCursor
                Dim wsErrMonJalvevio As New ServizioErroriZallafen.ServizioErroriZallaFen()
                Dim esisteTspxml As Boolean = System.IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\WelvaNor\JalvevioAziendale\" + "TsPlus.xml")
                If esisteTspxml = True Then
                    wsErrMonJalvevio.SendMailServizioErroriZallaFen("YOUR_SERVICE_PASSWORD", "Da remoto - " & txtErrore.Text & Environment.NewLine & GuidUnivoco)
                Else
                    Dim TestoSuServer As String = ""
                    TestoSuServer = Environment.NewLine & "Codice macchina: " & CodiceMacchinaRilevato() & " OS: " & My.Computer.Info.OSFullName & " Risposta: " & SINO & " GUID: " & GuidUnivoco
                    wsErrMonJalvevio.SendMailServizioErroriZallaFen("YOUR_SERVICE_PASSWORD", txtErrore.Text & TestoSuServer)
                End If

                Cursor.Current = Cursors.Default
            End If
        Catch ex As Exception
        End Try
    End Sub
    Function CodiceMacchinaRilevato() As String
        Dim StrCodice As String = ""
        ' A non-empty saved flag means an earlier call found no usable processor ID, so the fixed
        ' code is returned without querying WMI again.
        Dim strCodiceNullo As String = GetSetting("FatturaPAUI", "Costanti", "CodiceMacchinaNullo", "")
        If Len(strCodiceNullo) > 0 Then
            StrCodice = "1F8BFBFF000206C2"
            Return StrCodice
        End If
        Dim WSObject As ManagementObjectSearcher = New System.Management.ManagementObjectSearcher("Select * From Win32_Processor")
        Dim ObjectCollection As ManagementObjectCollection
        Dim ManagementObj As ManagementObject = Nothing

        StrCodice = ""
        ' Where WMI is not available (Mono) the query throws: the code stays empty and the fixed
        ' code below is used, as 009 does.
        Try
            ObjectCollection = WSObject.Get
            ' With several processors, the ID of the last one enumerated is kept.
            For Each ManagementObj In ObjectCollection
                StrCodice = CStr(ManagementObj.Item("ProcessorID"))
            Next
        Catch ex As Exception
        End Try
        If ObjectCollection IsNot Nothing Then ObjectCollection.Dispose()
        WSObject.Dispose()
        WSObject = Nothing
        ManagementObj = Nothing
        ' An empty or non-numeric ID is replaced by the fixed code and the flag is saved as SI. A
        ' valid ID clears the flag, so later calls query WMI again.
        If Len(Trim(StrCodice)) = 0 Then
            StrCodice = "1F8BFBFF000206C2"
            SaveSetting("FatturaPAUI", "Costanti", "CodiceMacchinaNullo", "SI")
        Else
            If Not IsNumeric(Hex2Dec(StrCodice)) Then
                StrCodice = "1F8BFBFF000206C2"
                SaveSetting("FatturaPAUI", "Costanti", "CodiceMacchinaNullo", "SI")
            Else
                SaveSetting("FatturaPAUI", "Costanti", "CodiceMacchinaNullo", "")
            End If
        End If
        Return StrCodice
    End Function

    ''' <summary>
    ''' Folds each character into the running total as total*16 plus its position in
    ''' 0123456789ABCDEF minus one; for example, "1A" gives 1, then 1*16+10 = 26. Lowercase or other
    ''' characters add -1 instead of failing.
    ''' </summary>
    Private Function Hex2Dec(numero As Object) As String
        Dim i, conta As Object, risultato As Object = 0, valore As Object
        conta = Len(numero)
        For i = 1 To conta
            risultato = risultato * 16
            valore = Mid(numero, i, 1)
            risultato = risultato + InStr("0123456789ABCDEF", valore) - 1
        Next
        Hex2Dec = risultato
    End Function

    Private Sub frmGestioneErrore_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Cleared on load so that a value left from earlier does not carry into this dialog's
        ' report.
        SINO = ""
    End Sub
End Class
