Imports System.Runtime.Serialization
Imports Galtarix.Analytics.Capture.Common.Ixbedor.EventListener
Imports EventListener

''' <summary>
''' Batch steps run by the capture host stand-in, as a user runs it, over a copy of the sample data.
''' </summary>
Public Class CaptureHostTests
    Private ReadOnly _data As String = Path.Combine(ServerPath, Guid.NewGuid().ToString() & ".xml")

    Public Sub New()
        File.Copy(SampleData, _data)
    End Sub

    Private Function RunHost(ParamArray args As String()) As String
        Dim start As New ProcessStartInfo("mono", String.Join(" ", {Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CaptureHost.exe"), "workflow",
            "--data", _data, "--server", ServerPath, "--station", "TEST-STATION", "--site-id", "7"}.Concat(args).Select(Function(a) """" & a & """")))
        start.UseShellExecute = False
        start.RedirectStandardOutput = True
        Using host = Process.Start(start)
            RunHost = host.StandardOutput.ReadToEnd()
            host.WaitForExit()
        End Using
    End Function

    <Fact>
    Public Sub Workflow_SendsTheBatchToTheListener()
        Dim port = FreePort()
        Dim received = Path.Combine(ServerPath, "received-" & port)
        Using listener = EventListener.Listener.Start(port, "analyst", "s3cret", {}, received)
            WriteConfig("http://127.0.0.1:" & port & "/")
            Assert.Contains("Done: batch 'Batch 2' from scan.exe to index.exe (Ready).", RunHost("--batch", "Batch 2", "--next", "index.exe"))
        End Using

        Using stream = File.OpenRead(Directory.GetFiles(received).Single())
            Dim session = DirectCast(New DataContractSerializer(GetType(Session)).ReadObject(stream), Session20)
            Assert.Equal("Batch 2", session.BatchName)
            Assert.Equal("TEST-STATION", session.StationId)
            Assert.Equal({"Letter", "Invoice"}, session.Documents.Select(Function(d) d.FormType))
            Assert.Equal({"10", "11", "12"}, session.Pages.Select(Function(p) p.PageId))
            Assert.Equal({"Subject", "Sender"}, session.Documents(0).Fields.Select(Function(f) f.FieldName))
            Assert.Equal({"South", "2026-12-02"}, session.BatchFields.Select(Function(f) f.Value))
        End Using
    End Sub

    <Fact>
    Public Sub Workflow_ListenerDownAtExport_SendsBatchToQualityControl()
        WriteConfig("http://127.0.0.1:" & FreePort() & "/", Function(xml) xml.
            Replace("<SendBatchToQCOnError>false<", "<SendBatchToQCOnError>true<").
            Replace("<AlwaysSendBatchToQCOnError>false<", "<AlwaysSendBatchToQCOnError>true<").
            Replace("<MaxRetriesWebService>10<", "<MaxRetriesWebService>0<").
            Replace("<RetrySecondsWebService>10<", "<RetrySecondsWebService>0<"))
        Assert.Contains("Sent to Quality Control: Error sending data:", RunHost("--batch", "Batch 1", "--next", "release.exe"))
        Assert.Contains("NextModuleID=""qc.exe""", File.ReadAllText(_data))
    End Sub

    <Fact>
    Public Sub Workflow_SettingsThatStopSending()
        Dim port = FreePort()
        Dim received = Path.Combine(ServerPath, "received-" & port)
        Using listener = EventListener.Listener.Start(port, "analyst", "s3cret", {}, received)
            WriteConfig("http://127.0.0.1:" & port & "/", Function(xml) xml.Replace("<DisableWFA>false<", "<DisableWFA>true<"))
            Assert.Contains("Done:", RunHost("--next", "index.exe"))
            Assert.DoesNotContain("PendingData", File.ReadAllText(_data))

            WriteConfig("http://127.0.0.1:" & port & "/", Function(xml) xml.Replace("<DisableSendingFromRemoteSite>false<", "<DisableSendingFromRemoteSite>true<"))
            Assert.Contains("Done:", RunHost("--next", "index.exe", "--remote-site", "1"))
            Assert.Contains("Galtarix.Analytics.Capture.PendingData1", File.ReadAllText(_data))
        End Using
        Assert.Empty(Directory.GetFiles(received))
    End Sub
End Class
