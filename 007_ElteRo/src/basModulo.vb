Module basModulo

	''' <summary>
	''' The node names kept in the licence files for the logical names the code asks for: Licenza is
	''' Codbackup, GUID is Ripristino, Codicemacchina is Codripristino; any other name gives "".
	''' </summary>
	Public Function ConvertiNomeNodo(ByVal NomeNodo As String) As String
		Select Case NomeNodo
			Case "Licenza"
				Return "Codbackup"
			Case "GUID"
				Return "Ripristino"
			Case "Codicemacchina"
				Return "Codripristino"
		End Select
		Return ""
	End Function

	''' <summary>
	''' A date as Jet SQL reads it between #…# (month first); the caller adds the #.
	''' </summary>
	Public Function DQ(ByVal DataVB As Date) As String
		Return Format(DataVB, "MM/dd/yyyy")
	End Function

End Module
