<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Answers the message boxes and modal forms that the program opens while a test drives it.
' Under Mono a MessageBox is a Form: a timer on the test's (UI) thread finds the open dialog,
' keeps its text and clicks the button the test named.
Public Class Risposte
    Implements IDisposable

    Private WithEvents Orologio As New Timer With {.Interval = 100}
    Private ReadOnly Attese As New Queue(Of String)
    Private ReadOnly Note As New HashSet(Of Form)
    ''' <summary>The texts of the dialogs answered, in order (title, then the message and every label's text).</summary>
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
            Dim b = Pulsanti(f).FirstOrDefault(Function(x) If(Ripeti, Attese.Contains(x.Text.Replace("&", "")), x.Text.Replace("&", "") = Attese.Peek()))
            If b Is Nothing Then Continue For
            ' a MessageBox paints its text, kept in its msgbox_text field
            Dim testo = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Visti.Add(f.Text & ": " & If(testo Is Nothing, "", testo.GetValue(f) & " ") & String.Join(" ", Testi(f)))
            If Not Ripeti Then Attese.Dequeue()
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

    ' Answers every dialog with the first of the named buttons it shows, instead of one dialog a name.
    Private Ripeti As Boolean

    ''' <summary>Runs lavoro answering every dialog it opens with any of the named buttons; returns what the dialogs said.</summary>
    Public Shared Function Tutte(lavoro As Action, ParamArray pulsanti() As String) As List(Of String)
        Using r As New Risposte(pulsanti) With {.Ripeti = True}
            lavoro()
            Return r.Visti
        End Using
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
