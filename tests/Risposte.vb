<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Answers the message boxes and modal forms that the program opens while a test drives it.
' Under Mono a MessageBox is a Form: a timer on the test's (UI) thread finds the open dialog,
' keeps its text and clicks the button the test named.
Public Class Risposte
    Implements IDisposable

    Private WithEvents Orologio As New Timer With {.Interval = 100}
    Private ReadOnly Attese As New Queue(Of String)
    Private ReadOnly Note As New HashSet(Of Form)
    ''' <summary>The texts of the dialogs answered, in order (title, then every label's text).</summary>
    Public ReadOnly Visti As New List(Of String)

    ''' <summary>Answers the next dialogs, in order, with the buttons named (e.g. "OK", "Yes", "No").</summary>
    Public Sub New(ParamArray pulsanti() As String)
        For Each f As Form In Application.OpenForms
            Note.Add(f)
        Next
        For Each p In pulsanti
            Attese.Enqueue(p)
        Next
        Orologio.Start()
    End Sub

    Private Sub Orologio_Tick(sender As Object, e As EventArgs) Handles Orologio.Tick
        If Attese.Count = 0 Then Return
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Note.Contains(f) OrElse Not f.Visible OrElse Not f.Modal Then Continue For
            Dim b = Pulsanti(f).FirstOrDefault(Function(x) x.Text.Replace("&", "") = Attese.Peek())
            If b Is Nothing Then Continue For
            Visti.Add(f.Text & ": " & String.Join(" ", Testi(f)))
            Attese.Dequeue()
            b.PerformClick()
            Return
        Next
    End Sub

    Private Shared Function Pulsanti(c As Control) As IEnumerable(Of Button)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) If(TypeOf x Is Button, {DirectCast(x, Button)}, Pulsanti(x)))
    End Function

    Private Shared Function Testi(c As Control) As IEnumerable(Of String)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) If(TypeOf x Is Button, {}, {x.Text}.Concat(Testi(x)))).Where(Function(t) t <> "")
    End Function

    ''' <summary>How many of the named answers are still waiting for their dialog.</summary>
    Public ReadOnly Property Restanti As Integer
        Get
            Return Attese.Count
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        Orologio.Stop()
        Orologio.Dispose()
    End Sub
End Class
