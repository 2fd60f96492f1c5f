''' <summary>
''' The buyer's outcome notice (EC01 acceptance, EC02 refusal) of a received invoice: written by
''' quaviRel (Crea_EC_, archived in CartellaDtb\Filexml_EC_\progressive) with the company's next send
''' progressive, sent to the exchange system (clsInvioSDI.InviaNotificaASDI) and, once accepted,
''' recorded on FILECREATIACQ (EC, PROGRESSIVOINVIO) for "Visualizza notifica di esito committente".
''' </summary>
Public Class frmNotificaEsitoCommittente
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled by the caller before the dialog is shown; txtData must hold text that CDate can read,
    ''' or the send stops in the Catch with an error report.
    ''' </summary>
    Friend txtIDentificativoSdi As New TextBox With {.ReadOnly = True}
    Friend txtData As New TextBox With {.ReadOnly = True}
    Friend txtnumero As New TextBox With {.ReadOnly = True}
    ''' <summary>
    ''' Hidden key of the received invoice; together with CodAnaAzienda it picks the FILECREATIACQ
    ''' row that is updated after a successful send.
    ''' </summary>
    Friend txtNtestata As New TextBox With {.Visible = False}
    ''' <summary>
    ''' DropDownList keeps Text to one of the two items, so its first four characters are always
    ''' EC01 or EC02.
    ''' </summary>
    Private ReadOnly cmbEsito As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly txtDescrizione As New TextBox With {.Multiline = True, .Height = 60}

    Public Sub New()
        Text = "Notifica di esito committente"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        ClientSize = New Size(420, 250)
        cmbEsito.Items.AddRange({"EC01 - Accettazione", "EC02 - Rifiuto"})
        cmbEsito.SelectedIndex = 0
        Dim Y As Integer = 12
        ' Each row puts a label 3 pixels below Y and the control at x 136, then moves Y down by
        ' the control's height plus 8; the 60-pixel description box takes 68.
        For Each Voce In {New KeyValuePair(Of String, Control)("Identificativo SdI:", txtIDentificativoSdi), New KeyValuePair(Of String, Control)("Numero fattura:", txtnumero),
                          New KeyValuePair(Of String, Control)("Data fattura:", txtData), New KeyValuePair(Of String, Control)("Esito:", cmbEsito), New KeyValuePair(Of String, Control)("Descrizione:", txtDescrizione)}
            Controls.Add(New Label With {.Text = Voce.Key, .Location = New Point(12, Y + 3), .Width = 120})
            Voce.Value.Location = New Point(136, Y)
            Voce.Value.Width = 270
            Controls.Add(Voce.Value)
            Y += Voce.Value.Height + 8
        Next
        Dim Invia As New Button With {.Text = "Invia", .Location = New Point(236, 214)}
        ' Its DialogResult alone closes the dialog, with no handler; as CancelButton it also
        ' answers Esc.
        Dim Chiudi As New Button With {.Text = "Chiudi", .DialogResult = DialogResult.Cancel, .Location = New Point(324, 214)}
        AddHandler Invia.Click, AddressOf Invia_Click
        Controls.AddRange({txtNtestata, Invia, Chiudi})
        CancelButton = Chiudi
    End Sub

    Private Sub Invia_Click(sender As Object, e As EventArgs)
        Try
            Dim Esito As String = Mid(cmbEsito.Text, 1, 4)
            ' A refusal needs a reason; an acceptance may go with an empty description.
            If Esito = "EC02" AndAlso Len(Trim(txtDescrizione.Text)) = 0 Then
                MsgBox("Indicare il motivo del rifiuto", MsgBoxStyle.Information, "Controllo:")
                Exit Sub
            End If
            Dim IdCodice As String = PartitaIVAAz
            Dim Rs As New ADODB.Recordset
            Rs.Open(ComandoRicevute("SELECT IDCODICE FROM AZIENDE WHERE CODICEAZ=?", CodAnaAzienda), , 1, 1)
            ' The empty-string concatenation turns a NULL IDCODICE into "", so a missing or blank
            ' code keeps the VAT number.
            If Not Rs.EOF AndAlso Len(Rs.Fields("IDCODICE").Value & "") > 0 Then IdCodice = Rs.Fields("IDCODICE").Value
            Rs.Close()
            ' The company's next send progressive, as the invoice files take it.
            Dim Progressivo As Long
            Rs = New ADODB.Recordset
            Rs.Open(ComandoRicevute("SELECT * FROM PROGRESSIVOINVIO WHERE CODICEFISCALE=?", IdCodice), , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            ' A company with no row starts from 0, so its first notice gets progressive 1.
            If Rs.EOF Then
                Rs.AddNew()
                Rs.Fields("CODICEFISCALE").Value = IdCodice
                Rs.Fields("NRPROGRESSIVOINVIO").Value = 0
            End If
            ' A NULL counter also counts as 0; a stored 41 gives 42, which is written back at
            ' once.
            Progressivo = CLng(If(IsDBNull(Rs.Fields("NRPROGRESSIVOINVIO").Value), 0, Rs.Fields("NRPROGRESSIVOINVIO").Value)) + 1
            Rs.Fields("NRPROGRESSIVOINVIO").Value = Progressivo
            ' Saved before the file is built or sent, so every attempt that reaches this line
            ' takes a new number even if it stops later.
            Rs.Update()
            Rs.Close()

            Dim Xml As New clsFIleFattureXml
            Xml.ApriFileXML(StrConnessione, CodAnaAzienda, CartellaDtb, PathAllegati, UtenteUI)
            Dim FileEC As String = Xml.Crea_EC_("IT" & IdCodice, Progressivo, txtIDentificativoSdi.Text, txtnumero.Text, CDate(txtData.Text), Esito, Trim(txtDescrizione.Text))
            ' An empty path means no file was written; the dialog stays open and nothing is sent.
            If Len(FileEC) = 0 Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            Dim Inviata As Boolean = New clsInvioSDI().InviaNotificaASDI(FileEC, txtIDentificativoSdi.Text, Progressivo)
            Me.Cursor = Cursors.Default
            ' A refused send leaves FILECREATIACQ as it was and the dialog open.
            If Not Inviata Then Exit Sub
            Rs = New ADODB.Recordset
            Rs.Open(ComandoRicevute("SELECT EC, PROGRESSIVOINVIO FROM FILECREATIACQ WHERE CODICEAZ=? AND NTESTATA=?", CodAnaAzienda, txtNtestata.Text), , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            ' Without a matching row nothing is recorded, yet the success message still follows.
            If Not Rs.EOF Then
                ' Only the file name is stored, not its folder.
                Rs.Fields("EC").Value = IO.Path.GetFileName(FileEC)
                Rs.Fields("PROGRESSIVOINVIO").Value = Progressivo
                Rs.Update()
            End If
            Rs.Close()
            MsgBox("Notifica di esito inviata", MsgBoxStyle.Information, "Controllo:")
            Close()
        Catch ex As Exception
            ' The cursor is reset here because an exception during the send skips the reset above.
            Me.Cursor = Cursors.Default
            GestioneErroreNet(0, ex.Message, "frmNotificaEsitoCommittente", False)
        End Try
    End Sub
End Class
