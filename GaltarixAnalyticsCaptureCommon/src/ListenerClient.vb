Imports Galtarix.Analytics.Capture.Common.Ixbedor.EventListener

Imports System
Imports System.Net
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.ServiceModel.Description
Imports Galtarix.Analytics.Capture.Setup

''' <summary>
''' WCF client for the event listener. It builds its own factory and channel from the config and
''' must be disposed to release them.
''' </summary>
Public Class ListenerClient
    Implements IDisposable
    Implements IPADService

    Private ReadOnly _channelFactory As ChannelFactory(Of IPADService)
    Private ReadOnly _ixbedorService As IPADService

    Public Sub New(config As GaltarixAnalyticsForCaptureConfig)

        Dim basicHttpBinding = New BasicHttpBinding()

        ' An https URL, matched case-insensitively, switches on transport security. Any other URL
        ' keeps the binding's default of no security.
        If config.Url.StartsWith("https", StringComparison.InvariantCultureIgnoreCase) Then
            basicHttpBinding.Security.Mode = BasicHttpSecurityMode.Transport
        End If
        ' Replies larger than 500000 bytes are rejected, while the reader quotas are lifted to
        ' their maximum.
        basicHttpBinding.MaxBufferSize = 500000
        basicHttpBinding.MaxReceivedMessageSize = 500000
        basicHttpBinding.ReaderQuotas.MaxArrayLength = Int32.MaxValue
        basicHttpBinding.ReaderQuotas.MaxDepth = Int32.MaxValue
        basicHttpBinding.ReaderQuotas.MaxStringContentLength = Int32.MaxValue
        basicHttpBinding.ReaderQuotas.MaxBytesPerRead = Int32.MaxValue
        basicHttpBinding.ReaderQuotas.MaxNameTableCharCount = Int32.MaxValue
        ' Set the transfer mode which determines how data is passed
        ' between services. Options are buffered and streamed (for large
        ' data transfers). Default is buffered.
        basicHttpBinding.TransferMode = TransferMode.Buffered
        ' Set the timeout. This is how long an attempt to access a web
        ' service should wait prior to throwing an exception. Default
        ' is one minute; use the TimeSpan class to define the units of
        ' time for the timeout.
        basicHttpBinding.ReceiveTimeout = TimeSpan.FromSeconds(config.RequestTimeoutSeconds)
        ' Both directions use the same RequestTimeoutSeconds value.
        basicHttpBinding.SendTimeout = TimeSpan.FromSeconds(config.RequestTimeoutSeconds)

        Dim customBinding = New CustomBinding(basicHttpBinding)

        ' -- Set keep-alive to false to disable persistent connections. This line is the reason to use customBinding
        customBinding.Elements.Find(Of HttpTransportBindingElement)().KeepAliveEnabled = config.KeepAliveEnabled

        ' The endpoint is the combination of Url and ServicePath.
        _channelFactory = New ChannelFactory(Of IPADService)(customBinding, New EndpointAddress(config.WebServiceUri))

        ' Change the DataContractSerializerOperationBehavior
        For Each operation As OperationDescription In _channelFactory.Endpoint.Contract.Operations
            Dim dataContractSerializerOperationBehavior As DataContractSerializerOperationBehavior = operation.Behaviors.Find(Of DataContractSerializerOperationBehavior)()
            If dataContractSerializerOperationBehavior IsNot Nothing Then
                dataContractSerializerOperationBehavior.MaxItemsInObjectGraph = Int32.MaxValue
            End If
        Next

        ' Each client has exactly one channel.
        _ixbedorService = _channelFactory.CreateChannel()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If _channelFactory IsNot Nothing Then
            Try
                If _channelFactory.State <> CommunicationState.Faulted Then
                    _channelFactory.Close()
                End If
            Finally
                ' Abort runs if Close was skipped because the factory was faulted, or if Close
                ' threw. An exception from Close still propagates after Abort.
                If _channelFactory.State <> CommunicationState.Closed Then
                    _channelFactory.Abort()
                End If
            End Try
        End If
    End Sub

    Public Sub SendSession(login As String, password As String, session As Session) Implements IPADService.SendSession
        _ixbedorService.SendSession(login, password, session)
    End Sub

    Public Sub SendSessionEx(login As String, password As String, session As Session, version As String) Implements IPADService.SendSessionEx
        _ixbedorService.SendSessionEx(login, password, session, version)
    End Sub

    Public Function Check(login As String, password As String) As String Implements IPADService.Check
        Return _ixbedorService.Check(login, password)
    End Function

    Public Function GetSecureFields() As String() Implements IPADService.GetSecureFields
        Return _ixbedorService.GetSecureFields()
    End Function

    Public Sub OnPublish(login As String, password As String, publish As Publish) Implements IPADService.OnPublish
        _ixbedorService.OnPublish(login, password, publish)
    End Sub

End Class
