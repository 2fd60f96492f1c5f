Module BasInternet

    '' dichiarazione API per test connessione internet
    Private Declare Function InternetGetConnectedState Lib "wininet.dll" _
    (ByRef Description As Integer, _
    ByVal ReservedValue As Integer) As Boolean


    '' test connessione internet
    Public Function ConnessioneInternet() As Boolean

        Dim st As Integer

        ' Only the returned flag is used; the connection flags written into st are ignored.
        ' Where the system has no wininet (Mono), nothing can be told here: the service call decides.
        Try
            Return InternetGetConnectedState(st, 0)
        Catch ex As DllNotFoundException
            Return True
        End Try

    End Function

End Module
