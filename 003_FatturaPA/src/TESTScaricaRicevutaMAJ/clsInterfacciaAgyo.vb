Namespace TESTScaricaRicevutaMAJ

    ''' <summary>
    ''' Takes the base AsyncCompletedEventArgs, so completion carries only Error and Cancelled and
    ''' no result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")> _
    Public Delegate Sub WLCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

End Namespace


Namespace TestSdIRiceviFileMA

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")> _
    Public Delegate Sub RiceviFileCompletedEventHandler(ByVal sender As Object, ByVal e As RiceviFileCompletedEventArgs)

End Namespace
