''' <summary>
''' Reads and updates values in backupftpa.xml, a per-user file under the local application data
''' folder, and retires the electronic invoicing licence recorded in it. DisabilitaLicenzaFE gets
''' the GUID through LeggiDatoXmlFE, asks the remote service how many deactivations that GUID has
''' had, requests the deactivation, and deletes the XML file on success, so later reads return an
''' empty string. LeggiDatoXmlFE and ScriviDatoXmlFE use the same path and the same lookup: every
''' element with the parent tag name, then its direct children, compared ignoring case after
''' ConvertiNomeNodo. Errors are shown in a message box instead of being raised to the caller.
''' </summary>
Module basFE

	Public Function LeggiDatoXmlFE(ByVal NomeNodoPadre As String, ByVal NomeNodo As String) As String
		'---------------------------------------------------------------------------------------------------------
		'Cerca All'interno del FatturaElettronica un nodo Padre, e al suo interno legge il nodo specificato
		'---------------------------------------------------------------------------------------------------------
		Dim Percorso As String
		Dim NodoPadre As Xml.XmlNode
		Dim Nodo01 As Xml.XmlNode

		Percorso = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ZallaFen\"

		' Callers get this empty value when the file is missing, when no node matches or when an
		' exception occurs; frmStart treats an empty GUID as nothing to deactivate.
		LeggiDatoXmlFE = ""
		Try

			'Correzione aa.gg.
			NomeNodo = ConvertiNomeNodo(NomeNodo)

			If Not System.IO.File.Exists(Percorso & "backupftpa.xml") Then
				Exit Function
			End If

			'Esamina tutti i nodi padri
			Dim xmlDoc As New Xml.XmlDocument
			xmlDoc.Load(Percorso & "backupftpa.xml")
			Dim NodoPadri As Xml.XmlNodeList = xmlDoc.GetElementsByTagName(NomeNodoPadre)
			' The loops visit every parent with the tag and do not stop at a match, so the last
			' match in document order wins; for example, two FatturaElettronica nodes that each
			' hold a GUID give the second GUID.
			For i As Integer = 0 To NodoPadri.Count - 1
				NodoPadre = NodoPadri.Item(i)
				'Leggi tutti i nodi di dati
				For Each Nodo01 In NodoPadre.ChildNodes
					' Only direct children are checked, not deeper descendants, and case is
					' ignored, so "guid" matches "GUID".
					If UCase(Nodo01.Name) = UCase(NomeNodo) Then
						LeggiDatoXmlFE = Nodo01.InnerText
					End If
				Next
			Next

		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Information, NameOf(LeggiDatoXmlFE))
		End Try


	End Function

	Public Function DisabilitaLicenzaFE() As Boolean
		Dim Guid As String
		Dim Elemento As Integer
		Dim TipoProgramma As String
		Dim Connessione As String

		DisabilitaLicenzaFE = False
		Dim Posizione As String = "0"
		' An empty TipoServer setting means a local Access install, unless the drive check below
		' turns it into a network install.
		TipoProgramma = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "")
		Connessione = ""
		Try

			If TipoProgramma = "" Then
				TipoProgramma = "ACCESS"
			End If
			Connessione = GetSetting("FatturaPAUI", "Costanti", "Connessione", "")
			Try
				' A connection on a network drive counts as a network install, and so does one
				' that names no drive of this machine (a UNC path or an empty setting).
				If New IO.DriveInfo(Connessione).DriveType = IO.DriveType.Network Then
					TipoProgramma = "RETE"
				End If
			Catch ex As Exception
				TipoProgramma = "RETE"
			End Try

			' Any other type, such as RETE or a server type, returns False here without calling
			' the service.
			If TipoProgramma <> "ACCESS" Then
				MsgBox("Funzione non prevista per le installazioni in rete o SQL Server, inviare la richiesta di disattivazione a assistenza@licenze.example", MsgBoxStyle.Information, "Controllo:")
				Exit Function
			End If

			Guid = LeggiDatoXmlFE("FatturaElettronica", "GUID")
			Dim Servizio As New Registrazione.WBFE.ServizioFattElettronica()
			Dim Disattivato As Integer
			Dim Percorso As String
			If Len(Guid) > 0 Then
				'Controlla che si possa disattivare, quante volte lo ha fatto prima
				Posizione = "1"
				Elemento = Servizio.NumeroDisattivazioni(Guid)
				Posizione = "2"
				' A count of 3 still proceeds; only 4 or more is refused.
				If Elemento > 3 Then
					MsgBox("Non è possibile disattivare la licenza automaticamente più di 3 volte, inviare la richiesta di disattivazione a assistenza@licenze.example", MsgBoxStyle.Information, "Controllo:")
					Exit Function
				End If
				Disattivato = Servizio.DisattivazioneLicenza(Guid)
				Posizione = "3"
				' Zero from the service means success; any other value is shown as the error code
				' and the result stays False.
				If Disattivato = 0 Then
					Posizione = "4"
					Percorso = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ZallaFen\"
					' True is returned only when the file existed and was deleted; if the service
					' succeeds but the file is already gone, the result is still False.
					If System.IO.File.Exists(Percorso & "backupftpa.xml") Then
						System.IO.File.Delete(Percorso & "backupftpa.xml")
						DisabilitaLicenzaFE = True
					End If
					Posizione = "5"
				Else
					MsgBox("Impossibile disabilitare la licenza, errore " & Disattivato)
				End If
			End If

			Servizio = Nothing

		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Information, "DisabilitaLicenzaFE " & Posizione)
		End Try

	End Function

	Public Sub ScriviDatoXmlFE(ByVal NomeNodoPadre As String, ByVal NomeNodo As String, ByVal Valore As String)
		'-----------------------------------------------------------
		'Scrive un dato all'interno della configurazione
		'-----------------------------------------------------------
		Dim Percorso As String
		Dim NodoPadre As Xml.XmlNode
		Dim Nodo01 As Xml.XmlNode

		Try

			'Correzione 
			NomeNodo = ConvertiNomeNodo(NomeNodo)

			'Controlla se sa controllo
			Percorso = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ZallaFen\"
			If Not System.IO.File.Exists(Percorso & "backupftpa.xml") Then
				Exit Sub
			End If

			If Not System.IO.File.Exists(Percorso & "backupftpa.xml") Then
				Exit Sub
			End If

			'Apre il documento
			Dim xmlDoc As New Xml.XmlDocument
			xmlDoc.Load(Percorso & "backupftpa.xml")

			Dim NodoPadri As Xml.XmlNodeList = xmlDoc.GetElementsByTagName(NomeNodoPadre)
			For i As Integer = 0 To NodoPadri.Count - 1
				NodoPadre = NodoPadri.Item(i)
				'Esamina i nodi Nodo01 = figli di nodoPadre
				For Each Nodo01 In NodoPadre.ChildNodes
					' Exit For leaves only the child loop, so the first matching child of each
					' parent is changed and later parents are still visited.
					If UCase(Nodo01.Name) = UCase(NomeNodo) Then
						'Modifica il nodo corrente
						Nodo01.InnerText = Valore
						Exit For
					End If
				Next
			Next
			' The file is saved even when nothing matched, and a missing node is not created.
			xmlDoc.Save(Percorso & "backupftpa.xml")


		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Information, NameOf(ScriviDatoXmlFE))
		End Try

	End Sub

End Module
