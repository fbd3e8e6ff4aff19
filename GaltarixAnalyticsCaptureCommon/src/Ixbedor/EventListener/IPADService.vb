' Service contract for sending publish data and sessions to a remote service, plus a credential
' check and a query for secure fields. Every operation declares a reply action, so even the Sub
' operations are request-reply and the caller waits for the response.
Namespace Ixbedor.EventListener
''' <summary>
''' ConfigurationName is the contract name that client endpoint configuration entries must match.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 System.ServiceModel.ServiceContractAttribute(ConfigurationName:="Ixbedor.EventListener.IPADService")> _
Public Interface IPADService

    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IPADService/OnPublish", ReplyAction:="http://tempuri.org/IPADService/OnPublishResponse")> _
    Sub OnPublish(ByVal login As String, ByVal password As String, ByVal p As Publish)

    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IPADService/SendSession", ReplyAction:="http://tempuri.org/IPADService/SendSessionResponse")> _
    Sub SendSession(ByVal login As String, ByVal password As String, ByVal session As Session)

    ''' <summary>
    ''' Works like SendSession but also sends a version string with the session.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IPADService/SendSessionEx", ReplyAction:="http://tempuri.org/IPADService/SendSessionExResponse")> _
    Sub SendSessionEx(ByVal login As String, ByVal password As String, ByVal session As Session, ByVal version As String)

    ''' <summary>
    ''' Sends the login and password and returns the service's answer as a string.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IPADService/Check", ReplyAction:="http://tempuri.org/IPADService/CheckResponse")> _
    Function Check(ByVal login As String, ByVal password As String) As String

    ''' <summary>
    ''' Takes no arguments and returns a string array from the service.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IPADService/GetSecureFields", ReplyAction:="http://tempuri.org/IPADService/GetSecureFieldsResponse")> _
    Function GetSecureFields() As String()

End Interface

End Namespace
