' Stands in for Chilkat's progress event arguments (PercentDoneEventArgs, ProgressInfoEventArgs) and Chilkat.Cert.
Namespace Chilkat

    Public Class PercentDoneEventArgs
        Inherits EventArgs
        Public Property PercentDone As Integer
        Public Property Abort As Boolean
        Public Sub New(percento As Integer)
            PercentDone = percento
        End Sub
    End Class

    Public Class ProgressInfoEventArgs
        Inherits EventArgs
        Public Property Name As String
        Public Property Value As String
        Public Sub New(nome As String, valore As String)
            Name = nome
            Value = valore
        End Sub
    End Class

    ' The program only creates a Cert next to Crypt2; nothing is read from it.
    Public Class Cert
    End Class

End Namespace
