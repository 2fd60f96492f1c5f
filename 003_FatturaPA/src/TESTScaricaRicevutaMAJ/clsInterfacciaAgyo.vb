' Declares callback signatures for asynchronous web-service calls, plus the event-argument class
' that delivers the outcome of a completed RiceviFile call. The class wraps the raw results array
' from the async call and exposes its first element as a string. It checks for a stored error or
' cancellation before it reads that element.
Namespace TESTScaricaRicevutaMAJ

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")> _
    Public Delegate Sub WLCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

End Namespace


Namespace TestSdIRiceviFileMA

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")> _
    Public Delegate Sub RiceviFileCompletedEventHandler(ByVal sender As Object, ByVal e As RiceviFileCompletedEventArgs)

    ' Missing generated code: the event arguments of the delegate above (as in SdIRiceviFileMA).
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RiceviFileCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Raw values from the completed call; only index 0 is ever read.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' Must come before the read, so a failed or cancelled call throws instead of
                ' returning whatever the array holds.
                Me.RaiseExceptionIfNecessary
                ' Throws InvalidCastException if the first element is not a string.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

End Namespace
