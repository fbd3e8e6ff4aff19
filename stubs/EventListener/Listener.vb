' Stand-in for the analytics event listener: hosts the project's own IPADService contract over SOAP
' (BasicHttpBinding), accepts one login, and writes what arrives to a folder. It is not the real server.
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports Galtarix.Analytics.Capture.Common.Ixbedor.EventListener

<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single)>
Public Class Listener
    Implements IPADService

    Public Const ServicePath As String = "GaltarixAnalyticsForCapture/eventListener.svc"

    Private ReadOnly _login As String
    Private ReadOnly _password As String
    Private ReadOnly _secureFields As String()
    Private ReadOnly _folder As String

    Public Sub New(login As String, password As String, secureFields As String(), folder As String)
        _login = login
        _password = password
        _secureFields = secureFields
        _folder = folder
        Directory.CreateDirectory(folder)
    End Sub

    ''' <summary>
    ''' Opens the service on http://127.0.0.1:port/ and the service path; it answers until closed.
    ''' </summary>
    Public Shared Function Start(port As Integer, login As String, password As String, secureFields As String(), folder As String) As ServiceHost
        Dim host As New ServiceHost(New Listener(login, password, secureFields, folder))
        Dim binding As New BasicHttpBinding()
        binding.MaxReceivedMessageSize = Integer.MaxValue
        binding.ReaderQuotas.MaxStringContentLength = Integer.MaxValue
        binding.ReaderQuotas.MaxArrayLength = Integer.MaxValue
        host.AddServiceEndpoint(GetType(IPADService), binding, String.Format("http://127.0.0.1:{0}/{1}", port, ServicePath))
        host.Open()
        Return host
    End Function

    Public Function Check(login As String, password As String) As String Implements IPADService.Check
        If login = _login AndAlso password = _password Then Return "OK"
        Return String.Format("The login '{0}' is refused.", login)
    End Function

    Public Function GetSecureFields() As String() Implements IPADService.GetSecureFields
        Return _secureFields
    End Function

    Public Sub SendSession(login As String, password As String, session As Session) Implements IPADService.SendSession
        Receive(login, password, session)
    End Sub

    Public Sub SendSessionEx(login As String, password As String, session As Session, version As String) Implements IPADService.SendSessionEx
        Receive(login, password, session)
    End Sub

    Public Sub OnPublish(login As String, password As String, p As Publish) Implements IPADService.OnPublish
        Save(login, password, p)
        Console.WriteLine("Publish: batch class '{0}', classes {1}, queues {2}", p.BatchClass,
                          String.Join(", ", p.Classes.Select(Function(c) c.Class)), String.Join(", ", TryCast(p, Publish2100)?.Queues))
    End Sub

    Private Sub Receive(login As String, password As String, session As Session)
        Save(login, password, session)
        Dim documentFields = session.Documents.Sum(Function(d) d.Fields.Length)
        Dim batchFields = If(TryCast(session, Session121)?.BatchFields?.Length, 0)
        Console.WriteLine("Session: batch '{0}', module {1}, next module {2}, {3} documents, {4} pages, {5} fields",
                          session.BatchName, session.ModuleUniqueId, session.NextQueue, session.Documents.Length, session.Pages.Length, documentFields + batchFields)
    End Sub

    ''' <summary>
    ''' Refuses a wrong login with a fault, else writes what arrived, whole, to a new numbered file.
    ''' </summary>
    Private Sub Save(Of T)(login As String, password As String, received As T)
        If Check(login, password) <> "OK" Then Throw New FaultException(Check(login, password))
        SyncLock Me
            Dim file = Path.Combine(_folder, (Directory.GetFiles(_folder).Length + 1).ToString("D4") & ".xml")
            Using stream As New FileStream(file, FileMode.CreateNew)
                Call New DataContractSerializer(GetType(T)).WriteObject(stream, received)
            End Using
        End SyncLock
    End Sub
End Class
