' Missing generated code of the ScaricaRicevutaMAJ web reference: the completion delegates
' of the asynchronous calls of its ScaricaRicevutaMA client.
Namespace ScaricaRicevutaMAJ

    ''' <summary>
    ''' Each delegate here fixes the handler signature for one asynchronous call: sender is the
    ''' raiser and e the completion state. The e types belong to this namespace, so a handler method
    ''' typed to the same-named args of ScaricaRIcevutaMAJ2 or TESTScaricaRicevutaMAJ does not match
    ''' these delegates.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub ControlloDatiCompletedEventHandler(ByVal sender As Object, ByVal e As ControlloDatiCompletedEventArgs)

    ''' <summary>
    ''' e is RestituisciRicevutaCompletedEventArgs of this namespace. The handler reads its Result
    ''' only once Error is Nothing and Cancelled is False.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub RestituisciRicevutaCompletedEventHandler(ByVal sender As Object, ByVal e As RestituisciRicevutaCompletedEventArgs)

    ''' <summary>
    ''' Same arrangement as RestituisciRicevuta, typed to the Alfa call's own args so that the two
    ''' handlers stay separate.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub RestituisciRicevutaAlfaCompletedEventHandler(ByVal sender As Object, ByVal e As RestituisciRicevutaAlfaCompletedEventArgs)

    ''' <summary>
    ''' Takes plain AsyncCompletedEventArgs because this call returns no value. A method with this
    ''' signature therefore fits ControlloRicevutaCompletedEventHandler in all three namespaces.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub ControlloRicevutaCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    ''' <summary>
    ''' Handler signature for ControlloAutorizzazioniInvio, typed to its args class in this
    ''' namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub ControlloAutorizzazioniInvioCompletedEventHandler(ByVal sender As Object, ByVal e As ControlloAutorizzazioniInvioCompletedEventArgs)

    ''' <summary>
    ''' This delegate and the four after it (SalvaLOGXML, SalvaLOGXMLNEW, WL and SalvaGUIDPIVA) take
    ''' plain AsyncCompletedEventArgs. Their handlers learn only whether the call completed, failed
    ''' or was cancelled.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub SalvaLOGCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub SalvaLOGXMLCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub SalvaLOGXMLNEWCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub WLCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub SalvaGUIDPIVACompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    ''' <summary>
    ''' Handler signature for LeggiGUIDPIVA, typed to its own args class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub LeggiGUIDPIVACompletedEventHandler(ByVal sender As Object, ByVal e As LeggiGUIDPIVACompletedEventArgs)

    ''' <summary>
    ''' This delegate and the next three cover four VerificaFattureACQ variants. Each variant has
    ''' its own args type, so one handler method cannot serve two of them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub VerificaFattureACQCompletedEventHandler(ByVal sender As Object, ByVal e As VerificaFattureACQCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub VerificaFattureACQNEWCompletedEventHandler(ByVal sender As Object, ByVal e As VerificaFattureACQNEWCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub VerificaFattureACQV3CompletedEventHandler(ByVal sender As Object, ByVal e As VerificaFattureACQV3CompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub VerificaFattureACQDEVCompletedEventHandler(ByVal sender As Object, ByVal e As VerificaFattureACQDEVCompletedEventArgs)

    ''' <summary>
    ''' SpostaFileACQ returns no value, so its e is the plain base class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub SpostaFileACQCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    ''' <summary>
    ''' Handler signature for VerificaPartitaIVAGuid, typed to its own args class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub VerificaPartitaIVAGuidCompletedEventHandler(ByVal sender As Object, ByVal e As VerificaPartitaIVAGuidCompletedEventArgs)

    ''' <summary>
    ''' Handler signature for ElencoFatture, typed to its own args class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub ElencoFattureCompletedEventHandler(ByVal sender As Object, ByVal e As ElencoFattureCompletedEventArgs)

    ''' <summary>
    ''' RiapriFattureAcq returns no value; its handler checks only Error and Cancelled.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub RiapriFattureAcqCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    ''' <summary>
    ''' ContaFattureACQ and ContaFattureACQDEV below use distinct args types, so their handlers are
    ''' not interchangeable.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub ContaFattureACQCompletedEventHandler(ByVal sender As Object, ByVal e As ContaFattureACQCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub ContaFattureACQDEVCompletedEventHandler(ByVal sender As Object, ByVal e As ContaFattureACQDEVCompletedEventArgs)

    ''' <summary>
    ''' Handler signature for TestBooleano, typed to its own args class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub TestBooleanoCompletedEventHandler(ByVal sender As Object, ByVal e As TestBooleanoCompletedEventArgs)

    ''' <summary>
    ''' Handler signature for ElencoGIUDPIVA, typed to its own args class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub ElencoGIUDPIVACompletedEventHandler(ByVal sender As Object, ByVal e As ElencoGIUDPIVACompletedEventArgs)

    ''' <summary>
    ''' Handler signature for VerificaRicevuteVen, typed to its own args class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub VerificaRicevuteVenCompletedEventHandler(ByVal sender As Object, ByVal e As VerificaRicevuteVenCompletedEventArgs)

    ''' <summary>
    ''' AttivaAlert and AttivaAlertV2 below each have their own args type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub AttivaAlertCompletedEventHandler(ByVal sender As Object, ByVal e As AttivaAlertCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub AttivaAlertV2CompletedEventHandler(ByVal sender As Object, ByVal e As AttivaAlertV2CompletedEventArgs)

    ''' <summary>
    ''' Handler signature for VerificaAlert, typed to its own args class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub VerificaAlertCompletedEventHandler(ByVal sender As Object, ByVal e As VerificaAlertCompletedEventArgs)

    ''' <summary>
    ''' Handler signature for ScaricaMT, typed to its own args class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub ScaricaMTCompletedEventHandler(ByVal sender As Object, ByVal e As ScaricaMTCompletedEventArgs)
End Namespace
