''' <summary>
''' Deactivates the Parcellazione licence of a local installation through the remote activation
''' service, then clears its traces on this machine. The GUIDs come from LeggiDatoXmlFatturazione.
''' backup.xml is either deleted or has only its Parcellazione fields blanked, and the activation
''' date in the Access database is rewritten.
''' </summary>
Module basParcellazione

	Public Function DisabilitaLicenzaParcellazione() As Boolean
		Dim Guid As String
		Dim GuidFattura As String
		Dim Elemento As Integer
		Dim ParcLocale As String
		DisabilitaLicenzaParcellazione = False
		ParcLocale = GetSetting("Parcellazione", "Costanti", "Rete", "")
		Dim Connessione As String
		Dim Connection As New ADODB.Connection
		Dim Percorso As String
		Dim tx As String
		Try

			' Any non-empty Rete setting marks a network install, which returns False without
			' contacting the service.
			If Len(ParcLocale) > 0 Then
				MsgBox("Funzione non prevista per le installazioni in rete, inviare la richiesta di disattivazione a assistenza@licenze.example", MsgBoxStyle.Information, "Controllo:")
				Exit Function
			End If

			Guid = LeggiDatoXmlFatturazione("Parcellazione", "GUID")
			' The Fatturazione GUID decides below whether backup.xml still holds another licence
			' that must be kept.
			GuidFattura = LeggiDatoXmlFatturazione("Fatturazione", "GUID")
			Dim Servizio As New ElteRo.WBParcellazione.ServizioAttivazioniParcellazione()
			Dim Disattivato As Integer
			If Len(Guid) > 0 Then
				'Controlla che si possa disattivare, quante volte lo ha fatto prima
				Elemento = Servizio.NumeroDisattivazioni(Guid)
				If Elemento > 3 Then
					MsgBox("Non è possibile disattivare la licenza automaticamente più di 3 volte, inviare la richiesta di disattivazione a assistenza@licenze.example", MsgBoxStyle.Information, "Controllo:")
					Exit Function
				End If
				Disattivato = Servizio.DisattivazioneLicenza(Guid)
				If Disattivato = 0 Then
					'Rimuove il percorso ed eventualmente fattura eel backup.xml
					Percorso = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ZallaFen\"
					If System.IO.File.Exists(Percorso & "backup.xml") Then
						' With no Fatturazione GUID the whole file is removed; otherwise only the
						' GUID, Licenza and Codicemacchina values of Parcellazione are emptied, so
						' the Fatturazione entry survives.
						If Len(GuidFattura) = 0 Then
							System.IO.File.Delete(Percorso & "backup.xml")
						Else
							ScriviDatoXmlFatturazione("Parcellazione", "GUID", "")
							ScriviDatoXmlFatturazione("Parcellazione", "Licenza", "")
							ScriviDatoXmlFatturazione("Parcellazione", "Codicemacchina", "")
						End If
						Connessione = GetSetting("Parcellazione", "Costanti", "Connessione", "")
						' The trailing backslash is trimmed so the path has a single separator;
						' for example, "C:\Dati\" becomes "C:\Dati\DatiParcNET.mdb".
						If Connessione.EndsWith("\") Then
							Connessione = Mid(Connessione, 1, Len(Connessione) - 1)
						End If
						tx = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Connessione & "\DatiParcNET.mdb;Jet OLEDB:Database Password=DB_PASSWORD_PLACEHOLDER;"

						'Modifica la data per validità se è stato verificato almeno una volta
						Connection.ConnectionString = tx
						Connection.Open()
						' The UPDATE has no WHERE clause, so the fixed date is written into every
						' row of ATTIVAZIONEDB.
						Connection.Execute("UPDATE ATTIVAZIONEDB SET DataAttivazione=#" & DQ(CDate("21/05/2014")) & "#")
						Connection.Close()
						Connection = Nothing
						' True is returned only when backup.xml existed; without that file the
						' service deactivation still happens, but the database is not touched and
						' the result is False.
						DisabilitaLicenzaParcellazione = True
					End If
				Else
					MsgBox("Impossibile disabilitare la licenza, errore " & Disattivato)
				End If
			End If

			Servizio = Nothing

		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Information, NameOf(DisabilitaLicenzaParcellazione))
		End Try

	End Function

End Module
