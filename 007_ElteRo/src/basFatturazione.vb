Module basFatturazione

	''' <summary>
	''' Returns the inner text of the NomeNodo child (a logical name, see ConvertiNomeNodo) under the
	''' NomeNodoPadre elements (Fatturazione or Parcellazione) of backup.xml, or "" when the file or
	''' the node is missing. A load error shows its message and returns "".
	''' </summary>
	Public Function LeggiDatoXmlFatturazione(ByVal NomeNodoPadre As String, ByVal NomeNodo As String) As String
		Dim Percorso As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ZallaFen\"
		LeggiDatoXmlFatturazione = ""
		Try
			NomeNodo = ConvertiNomeNodo(NomeNodo)
			If Not System.IO.File.Exists(Percorso & "backup.xml") Then
				Exit Function
			End If
			Dim xmlDoc As New Xml.XmlDocument
			xmlDoc.Load(Percorso & "backup.xml")
			For Each NodoPadre As Xml.XmlNode In xmlDoc.GetElementsByTagName(NomeNodoPadre)
				For Each Nodo01 As Xml.XmlNode In NodoPadre.ChildNodes
					If UCase(Nodo01.Name) = UCase(NomeNodo) Then
						LeggiDatoXmlFatturazione = Nodo01.InnerText
					End If
				Next
			Next
		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Information, NameOf(LeggiDatoXmlFatturazione))
		End Try
	End Function

	''' <summary>
	''' Sets the NomeNodo child (a logical name) under the NomeNodoPadre elements of backup.xml to
	''' Valore. Nothing is written when the file is missing.
	''' </summary>
	Public Sub ScriviDatoXmlFatturazione(ByVal NomeNodoPadre As String, ByVal NomeNodo As String, ByVal Valore As String)
		Dim Percorso As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ZallaFen\"
		Try
			NomeNodo = ConvertiNomeNodo(NomeNodo)
			If Not System.IO.File.Exists(Percorso & "backup.xml") Then
				Exit Sub
			End If
			Dim xmlDoc As New Xml.XmlDocument
			xmlDoc.Load(Percorso & "backup.xml")
			For Each NodoPadre As Xml.XmlNode In xmlDoc.GetElementsByTagName(NomeNodoPadre)
				For Each Nodo01 As Xml.XmlNode In NodoPadre.ChildNodes
					If UCase(Nodo01.Name) = UCase(NomeNodo) Then
						Nodo01.InnerText = Valore
						Exit For
					End If
				Next
			Next
			xmlDoc.Save(Percorso & "backup.xml")
		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Information, NameOf(ScriviDatoXmlFatturazione))
		End Try
	End Sub

	''' <summary>
	''' The Fatturazione release, as the Parcellazione one: refused for network installs (a Rete
	''' setting); at most 3 releases; when the service answers 0, backup.xml is deleted, or only its
	''' Fatturazione entries are blanked when Parcellazione also holds a GUID. True only then.
	''' </summary>
	Public Function DisabilitaLicenzaFatturazione() As Boolean
		DisabilitaLicenzaFatturazione = False
		Try
			If Len(GetSetting("Fatturazione", "Costanti", "Rete", "")) > 0 Then
				MsgBox("Funzione non prevista per le installazioni in rete, inviare la richiesta di disattivazione a assistenza@licenze.example", MsgBoxStyle.Information, "Controllo:")
				Exit Function
			End If
			Dim Guid As String = LeggiDatoXmlFatturazione("Fatturazione", "GUID")
			Dim GuidParcella As String = LeggiDatoXmlFatturazione("Parcellazione", "GUID")
			If Len(Guid) = 0 Then
				Exit Function
			End If
			Dim Servizio As New ElteRo.WBFatturazione.ServizioAttivazioniFatturazioneNet()
			If Servizio.NumeroDisattivazioni(Guid) > 3 Then
				MsgBox("Non è possibile disattivare la licenza automaticamente più di 3 volte, inviare la richiesta di disattivazione a assistenza@licenze.example", MsgBoxStyle.Information, "Controllo:")
				Exit Function
			End If
			Dim Disattivato As Integer = Servizio.DisattivazioneLicenza(Guid)
			If Disattivato <> 0 Then
				MsgBox("Impossibile disabilitare la licenza, errore " & Disattivato)
				Exit Function
			End If
			Dim Percorso As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ZallaFen\"
			If System.IO.File.Exists(Percorso & "backup.xml") Then
				If Len(GuidParcella) = 0 Then
					System.IO.File.Delete(Percorso & "backup.xml")
				Else
					ScriviDatoXmlFatturazione("Fatturazione", "GUID", "")
					ScriviDatoXmlFatturazione("Fatturazione", "Licenza", "")
					ScriviDatoXmlFatturazione("Fatturazione", "Codicemacchina", "")
				End If
				DisabilitaLicenzaFatturazione = True
			End If
		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Information, NameOf(DisabilitaLicenzaFatturazione))
		End Try
	End Function

End Module
