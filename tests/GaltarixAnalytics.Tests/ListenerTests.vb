Imports System.Runtime.Serialization
Imports Galtarix.Analytics.Capture.Common
Imports Galtarix.Analytics.Capture.Common.Ixbedor.EventListener
Imports EventListener

''' <summary>
''' The project's own client and sender against the event listener stand-in on a free port.
''' </summary>
Public Class ListenerTests

    <Fact>
    Public Sub Check_And_SecureFields_ThroughTheProjectClient()
        Dim port = FreePort()
        ' The listener is given two secure fields, and the client must return both, in order.
        Using host = Listener.Start(port, "analyst", "s3cret", {"AccountNumber", "CustomerPIN"}, Path.Combine(ServerPath, "received-" & port))
            WriteConfig("http://127.0.0.1:" & port & "/")
            Dim config = GaltarixAnalyticsForCaptureConfig.Read()
            ' Check passes by not throwing.
            Call New EventSender(config, False).Check()
            Assert.Equal({"AccountNumber", "CustomerPIN"}, New EventSender(config, False).GetSecureFields())

            ' The change is made only in memory, yet the next sender is refused, so the sender
            ' uses the config object it is given, not the file.
            config.Password = "wrong"
            ' Any exception type is accepted here. Only its message matters: the listener's
            ' refusal text, delivered as the fault's reason.
            Dim refused = Assert.ThrowsAny(Of Exception)(Sub() Call New EventSender(config, False).Check())
            Assert.Equal("The login 'analyst' is refused.", refused.Message)
        End Using
    End Sub

    <Fact>
    Public Sub KeptSession_IsSentWholeFirst_ThenCleared()
        Dim port = FreePort()
        Dim received = Path.Combine(ServerPath, "received-" & port)
        ' The settings point at a port where nothing listens yet, so the first step keeps its
        ' session.
        WriteConfig("http://127.0.0.1:" & port & "/")
        Dim document = LoadSample()
        Dim firstStep = NewStep(document, "Batch 1", "scan.exe", "index.exe", "Ready")
        RunStep(firstStep)
        ' The kept session is read before the listener starts, for a byte comparison later.
        Dim kept = PendingSessions(firstStep).Single()

        Using host = Listener.Start(port, "analyst", "s3cret", {}, received)
            Dim nextStep = NewStep(document, "Batch 1", "index.exe", "verify.exe", "Ready")
            ' With the listener up, this step sends the kept session as well as its own, then
            ' clears the kept one.
            RunStep(nextStep)
            Assert.Empty(PendingSessions(nextStep))
        End Using

        ' The listener numbers its files 0001, 0002 and so on in order of arrival, so sorting by
        ' name gives the order they were sent.
        Dim files = Directory.GetFiles(received).OrderBy(Function(f) f).ToArray()
        Assert.Equal(2, files.Length)
        Using keptXml As New MemoryStream()
            Call New DataContractSerializer(GetType(Session)).WriteObject(keptXml, kept)
            ' The kept session is serialized again as Session, the way the listener saves it.
            ' Equal bytes mean it was sent whole and unchanged, and first.
            Assert.Equal(keptXml.ToArray(), File.ReadAllBytes(files(0)))
        End Using
        Dim sent = File.ReadAllText(files(1))
        ' The second file is the session of this step, from index.exe.
        Assert.Contains("<ModuleUniqueId>index.exe</ModuleUniqueId>", sent)
        Assert.Contains("<BatchName>Batch 1</BatchName>", sent)
    End Sub
End Class
