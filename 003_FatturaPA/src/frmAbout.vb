Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices.ComTypes
Imports System
Imports System.Runtime.InteropServices.Marshal

Public Class frmAbout


    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' GetSetting returns the given default when a key is missing, so TipoServer falls back to
        ' "ACCESS" and the other three to empty strings.
        Dim NomeServerSQL As String = GetSetting("FatturaPAUI", "Costanti", "NomeServerSQL", "")
        Dim NomeDBSQL As String = GetSetting("FatturaPAUI", "Costanti", "NomeDBSQL", "")
        Dim TipoServer As String = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        Dim Connessione As String = GetSetting("FatturaPAUI", "Costanti", "Connessione", "")


        If My.Application.Info.Title <> "" Then
            ApplicationTitle.Text = My.Application.Info.Title
        Else
            ApplicationTitle.Text = "Fatturazione Elettronica"
        End If

        Version.Text = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
        Copyright.Text = My.Application.Info.Copyright
        Dim Processo As Process
        Processo = Process.GetCurrentProcess()
        Dim pid As Integer

        pid = Processo.Id
        lblPID.Text = "Pid: " & pid


        ' Replace removes a fixed network-share prefix from CartellaDtb, so only the rest of the
        ' path is shown.
        lblCartellaLocale.Text = "Cartella locale: " & Replace(CartellaDtb, "\\192.168.1.3\DatabaseNuvola\", "")
        lblCartellaTMP.Text = "Cartella temporanea: " & CartellaTMP

        ' Any TipoServer other than "ACCESS" counts as a server connection: with TsPlus set only
        ' the database name is shown, otherwise the server and database names.
        Select Case TipoServer
            Case "ACCESS"
                lblConnessione.Text = "Connessione:  " & Connessione
            Case Else
                If Not TsPlus Then
                    lblConnessione.Text = "Connessione: " & NomeServerSQL & " " & NomeDBSQL
                Else
                    lblConnessione.Text = "Connessione:  " & NomeDBSQL
                End If
        End Select

        ' An empty PROGRAMMADIORIGINE adds the UtenteDemo value to the user line.
        If PROGRAMMADIORIGINE = "" Then
            lblUtente.Text = "Utente: " & UtenteUI & " Demo " & UtenteDemo
        Else
            lblUtente.Text = "Utente: " & UtenteUI & ""
        End If
        ' lblGuid shows "Demo" when GuidWB is empty, and is blank whenever TsPlus is set.
        If Not TsPlus Then
            lblGuid.Text = GuidWB
            If Len(lblGuid.Text) = 0 Then
                lblGuid.Text = "Demo"
            End If
        Else
            lblGuid.Text = ""
        End If

    End Sub


    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked


        ApriSito("https://www.esempio.example")

    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked

        ApriSito("mailto:info@esempio.example")

    End Sub

    Private Sub PushButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)


        ApriSito("https://www.esempio.example")

    End Sub

    Private Sub PushButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)


        ApriSito("https://www.esempio.example")


    End Sub

    Private Sub LinkLabel3_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel3.LinkClicked
        Try
            ' The form stays disabled while the dialog is open; re-enabling after the Try restores
            ' it even when creating or showing the dialog throws, since the Catch discards the
            ' exception.
            Me.Enabled = False

            Dim frmAvvisoPrivacy As New FatturaPA.frmAvvisoPrivacy
            frmAvvisoPrivacy.ShowDialog(Me)

        Catch ex As Exception

        End Try

        Me.Enabled = True
    End Sub

    Private Sub lblPID_Click(sender As Object, e As EventArgs) Handles lblPID.Click

    End Sub


    Private Sub LinkLabel4_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel4.LinkClicked
        ' The reference is released as soon as ApriFormContatori returns.
        Dim clsContaDocumenti As New clsContaDocumenti.clsFatturaPA
        clsContaDocumenti.ApriFormContatori()
        clsContaDocumenti = Nothing

    End Sub

End Class
