Module basVerConnessioneInternet

	Private Declare Function InternetGetConnectedState Lib "wininet.dll" (ByRef Description As Integer, ByVal ReservedValue As Integer) As Boolean


	''' <summary>
	''' True when wininet reports any connection; the flags are ignored. It does not show that
	''' the web service is reachable.
	''' </summary>
	Public Function ConnessioneInternet() As Boolean
		Dim Flags As Integer
		Dim CheckInternet As Boolean
		' Where the system has no wininet (Mono), nothing can be told here: the service call decides.
		Try
			CheckInternet = InternetGetConnectedState(Flags, 0)
		Catch ex As DllNotFoundException
			CheckInternet = True
		End Try
		ConnessioneInternet = CheckInternet
	End Function
End Module
