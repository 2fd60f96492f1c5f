Imports System.ServiceModel.Channels
Imports System.ServiceModel.Dispatcher
Imports System.ServiceModel

Imports System.Text


''' <summary>
''' Class to add basic authentication credentials to your WCF outgoing messages
''' </summary>
Public Class BasicAuthenticationInspector
    Implements IClientMessageInspector

    Private ReadOnly _authorization As String

    ''' <summary>
    ''' Constructor that will set the HTTP header for authentication when called
    ''' </summary>
    ''' <param name="username">The username to be used for Basic HTTP authentication.</param>
    ''' <param name="password">The password to be used for Basic HTTP authentication.</param>
    Public Sub New(username As String, password As String)
        ' Encoded once per instance, so changed credentials need a new inspector. Example:
        ' username "a" and password "b" give "a:b", sent as "Basic YTpi".
        _authorization = "Basic " + Convert.ToBase64String(Encoding.UTF8.GetBytes(String.Format("{0}:{1}", username, password)))
    End Sub

    ''' <summary>
    ''' Not used but must be implemented
    ''' </summary>
    ''' <param name="reply"></param>
    ''' <param name="correlationState"></param>
    Public Sub AfterReceiveReply(ByRef reply As Message, correlationState As Object) Implements IClientMessageInspector.AfterReceiveReply
    End Sub

    ''' <summary>
    ''' Sets the HTTP header for basic authentication
    ''' </summary>
    ''' <param name="messaggio"></param>
    ''' <param name="channel"></param>
    ''' <returns></returns>
    Public Function BeforeSendRequest(ByRef messaggio As Message, channel As IClientChannel) As Object Implements IClientMessageInspector.BeforeSendRequest
        ' Reuses the HTTP property already on the message, so headers set earlier stay with it.
        ' When none exists, a new one is added under its standard name.
        Dim prop As HttpRequestMessageProperty = messaggio.Properties.Values.OfType(Of HttpRequestMessageProperty)().FirstOrDefault()

        If prop IsNot Nothing Then
            prop.Headers.Add("Authorization", _authorization)
        Else
            prop = New HttpRequestMessageProperty()
            prop.Headers.Add("Authorization", _authorization)
            messaggio.Properties.Add(HttpRequestMessageProperty.Name, prop)
        End If

        ' The return value comes back as correlationState in AfterReceiveReply, which ignores it.
        Return messaggio
    End Function
End Class
