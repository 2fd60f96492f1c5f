' Missing project code: the endpoint behavior that clsInvioSDI adds to the SDI clients; it puts a
' BasicAuthenticationInspector on the client, which writes the Authorization header.
Public Class BasicAuthenticationBehavior
    Implements System.ServiceModel.Description.IEndpointBehavior

    ''' <summary>
    ''' Set once in the constructor and handed to each inspector created in ApplyClientBehavior.
    ''' </summary>
    Private ReadOnly _username As String
    Private ReadOnly _password As String

    Public Sub New(username As String, password As String)
        _username = username
        _password = password
    End Sub

    ''' <summary>
    ''' Nothing to add to the binding: authentication happens only in the message inspector.
    ''' </summary>
    Public Sub AddBindingParameters(endpoint As System.ServiceModel.Description.ServiceEndpoint, bindingParameters As System.ServiceModel.Channels.BindingParameterCollection) Implements System.ServiceModel.Description.IEndpointBehavior.AddBindingParameters
    End Sub

    ''' <summary>
    ''' Runs when a client built on the endpoint opens. Each client runtime gets its own inspector
    ''' carrying the same user name and password, and that inspector writes the header on outgoing
    ''' messages.
    ''' </summary>
    Public Sub ApplyClientBehavior(endpoint As System.ServiceModel.Description.ServiceEndpoint, clientRuntime As System.ServiceModel.Dispatcher.ClientRuntime) Implements System.ServiceModel.Description.IEndpointBehavior.ApplyClientBehavior
        clientRuntime.MessageInspectors.Add(New BasicAuthenticationInspector(_username, _password))
    End Sub

    ''' <summary>
    ''' Used only on clients, so the service side is left unchanged.
    ''' </summary>
    Public Sub ApplyDispatchBehavior(endpoint As System.ServiceModel.Description.ServiceEndpoint, endpointDispatcher As System.ServiceModel.Dispatcher.EndpointDispatcher) Implements System.ServiceModel.Description.IEndpointBehavior.ApplyDispatchBehavior
    End Sub

    ''' <summary>
    ''' No check of the endpoint is made; any binding is accepted.
    ''' </summary>
    Public Sub Validate(endpoint As System.ServiceModel.Description.ServiceEndpoint) Implements System.ServiceModel.Description.IEndpointBehavior.Validate
    End Sub
End Class
