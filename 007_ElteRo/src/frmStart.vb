''' <summary>
''' Lets the user deactivate the licence of the program named by the first command-line argument.
''' Load stores that name in Programma and shows its GUID in txtGuid. The deactivate button checks
''' the internet connection, calls the deactivation function that matches the same name, and ends
''' the application on success.
''' </summary>
Public Class frmStart

	''' <summary>
	''' This is set only in Load; when it is unset or is not one of the three names,
	''' cmdDisattiva_Click calls no deactivation function.
	''' </summary>
	Private Programma As String

	Private Sub frmStart_Activated(sender As Object, e As EventArgs) Handles Me.Activated

	End Sub

	Private Sub frmStart_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		'Legge gli argomenti della riga di comando
		Dim Args As String()
		Args = Environment.GetCommandLineArgs()
		' Args(0) is the executable path, so the program name is the second element.
		If Args.Length > 1 Then
			Try
				Programma = Args(1).ToString()
				Select Case Programma
					Case "Fatturazione", "Parcellazione"
						txtGuid.Text = LeggiDatoXmlFatturazione(Programma, "GUID")
					Case "FatturaElettronica"
						txtGuid.Text = LeggiDatoXmlFE(Programma, "GUID")
				End Select
			Catch ex As Exception
				' Any failure while reading the GUID ends the application right after the message.
				MsgBox(ex.Message, MsgBoxStyle.Information, "frmStart_Load")
				End
			End Try
		End If
	End Sub

	Private Sub cmdEsci_Click(sender As Object, e As EventArgs) Handles cmdEsci.Click
		End
	End Sub

	Private Sub cmdDisattiva_Click(sender As Object, e As EventArgs) Handles cmdDisattiva.Click
		Try
			If Not ConnessioneInternet() Then
				MsgBox("Nessuna connessione ad internet, per disabilitare la licenza bisogna essere connessi ad internet", MsgBoxStyle.Information, "Controllo:")
				Exit Sub
			End If
			Dim variabile As Boolean = False
			' This check only tests the text box; the deactivation functions read the GUID again
			' themselves and ignore this text.
			If Len(txtGuid.Text) > 0 Then
				Select Case Programma
					Case "Fatturazione"
						variabile = DisabilitaLicenzaFatturazione()
					Case "Parcellazione"
						variabile = DisabilitaLicenzaParcellazione()
					Case "FatturaElettronica"
						variabile = DisabilitaLicenzaFE()
				End Select
				If variabile = False Then
					MsgBox("Nessuna licenza disattivata", MsgBoxStyle.Information, "Controllo:")
				Else
					MsgBox("Licenza disattivata correttamente, riattivare la licenza sul nuovo PC", MsgBoxStyle.Information, "Controllo:")
					' End follows whether or not Close and Dispose succeed, so the process always
					' terminates after a successful deactivation.
					Try
						Me.Close()
						Me.Dispose()
					Catch ex As Exception

					End Try
					End
				End If
			Else
				MsgBox("Nessuna licenza da disattivare", MsgBoxStyle.Information, "Controllo:")
			End If

		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Information, "cmdDisattiva_Click")
		End Try
	End Sub

	Private Sub txtGuid_Click(sender As Object, e As EventArgs) Handles txtGuid.Click
		Try
			txtGuid.SelectAll()
		Catch ex As Exception

		End Try
	End Sub

	Private Sub txtGuid_TextChanged(sender As Object, e As EventArgs) Handles txtGuid.TextChanged

	End Sub
End Class
