Imports System.Runtime.Serialization
Imports Galtarix.Analytics.Capture.Common
Imports Galtarix.Analytics.Capture.Common.Ixbedor.EventListener
Imports Galtarix.Capture.SDK.Data
Imports Galtarix.Capture.SDK.Workflow
Imports Galtarix.Analytics.Capture10_1.WorkflowAgent
Imports Microsoft.Win32

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the capture host's installation leaves behind, set once for the test process: the capture
''' registry key, a server folder with AcConfig.xml, and the settings file the tests write.
''' </summary>
Public Module TestHost
    Public ReadOnly ServerPath As String = Path.Combine(Path.GetTempPath(), "galtarix-tests-" & Process.GetCurrentProcess().Id)
    Private ReadOnly TestFolder As String = Path.GetDirectoryName(GetType(TestHost).Assembly.Location)
    Public ReadOnly SampleData As String = Path.Combine(TestFolder, "SampleData.xml")

    Sub New()
        Directory.CreateDirectory(Path.Combine(ServerPath, "Config"))
        File.WriteAllText(Path.Combine(ServerPath, "Config", "AcConfig.xml"), "<ACConfig><ACIServer RemoteSite=""0"" /></ACConfig>")
        Using key = Registry.LocalMachine.CreateSubKey("SOFTWARE\Galtarix Image Products\Ascent Capture\3.0")
            key.SetValue("ServerPath", ServerPath)
            key.SetValue("StationID", "TEST-STATION")
            key.SetValue("SiteID", "7")
            key.SetValue("SiteName", "Head Office")
        End Using
    End Sub

    ''' <summary>
    ''' Settings pointing at url, with a file edit applied to the XML as a user would make it.
    ''' </summary>
    Public Sub WriteConfig(url As String, Optional edit As Func(Of String, String) = Nothing)
        Dim settingsFile = Path.Combine(ServerPath, "Config", "KA4CConfig.xml")
        File.Delete(settingsFile)
        Dim config = GaltarixAnalyticsForCaptureConfig.Read()
        config.Url = url
        config.Username = "analyst"
        config.Password = "s3cret"
        config.Write()
        ' Mono's HTTP client, reusing a kept-alive connection to a listener in this process, now
        ' and then waits out the whole timeout: the tests connect afresh each call.
        Dim xml = File.ReadAllText(settingsFile).Replace("<KeepAliveEnabled>true<", "<KeepAliveEnabled>false<")
        File.WriteAllText(settingsFile, If(edit Is Nothing, xml, edit(xml)))
    End Sub

    ''' <summary>
    ''' One workflow step of the named batch, with its history entry recorded as the host does.
    ''' </summary>
    Public Function NewStep(document As XmlDocument, batchName As String, currentModule As String, nextModule As String, nextState As String) As ACWorkflowData
        Dim batch = document.SelectSingleNode("/CaptureData/Runtime/Batch[@Name='" & batchName & "']")
        Dim entry = DirectCast(batch("BatchHistoryEntries").AppendChild(document.CreateElement("BatchHistoryEntry")), XmlElement)
        entry.SetAttribute("ModuleID", currentModule)
        entry.SetAttribute("UserID", "jdoe")
        entry.SetAttribute("StationID", "TEST-STATION")
        entry.SetAttribute("StartDateTime", "2026-12-03T08:00:00")
        entry.SetAttribute("EndDateTime", "2026-12-03T08:05:00")
        Dim data As New ACWorkflowData(New ACDataElement(batch.ParentNode), New ACDataElement(document.SelectSingleNode("/CaptureData/Setup")))
        data.CurrentModule = New ACWorkflowItem(currentModule, currentModule)
        data.NextModule = New ACWorkflowItem(nextModule, nextModule)
        data.NextSite = New ACWorkflowItem("Head Office")
        data.NextState = New ACWorkflowItem(nextState)
        Return data
    End Function

    ''' <summary>
    ''' Calls the workflow agent the way the capture host does.
    ''' </summary>
    Public Sub RunStep(data As IACWorkflowData)
        Dim agent As IACWorkflowAgent = New EventSenderWorkflowAgent()
        agent.ProcessWorkflow(data)
    End Sub

    Public Function FreePort() As Integer
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        FreePort = DirectCast(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
    End Function

    Public Function CopySample() As String
        CopySample = Path.Combine(ServerPath, Guid.NewGuid().ToString() & ".xml")
        File.Copy(SampleData, CopySample)
    End Function

    ''' <summary>
    ''' Runs the capture host stand-in over a data file, as a user runs it, and returns what it printed.
    ''' </summary>
    Public Function RunHost(data As String, ParamArray args As String()) As String
        Dim start As New ProcessStartInfo("mono", String.Join(" ", {Path.Combine(TestFolder, "CaptureHost.exe"), args(0),
            "--data", data, "--server", ServerPath, "--station", "TEST-STATION", "--site-id", "7"}.Concat(args.Skip(1)).Select(Function(a) """" & a & """")))
        start.UseShellExecute = False
        start.RedirectStandardOutput = True
        Using host = Process.Start(start)
            RunHost = host.StandardOutput.ReadToEnd()
            host.WaitForExit()
        End Using
    End Function

    Public Function LoadSample() As XmlDocument
        Dim document As New XmlDocument()
        document.Load(SampleData)
        Return document
    End Function

    ''' <summary>
    ''' The sessions kept in the batch's custom storage, joined from their numbered parts.
    ''' </summary>
    Public Function PendingSessions(data As ACWorkflowData) As Session()
        Dim count = CInt(data.BatchCustomStorageString("Galtarix.Analytics.Capture.PendingData"))
        Dim text = String.Concat(Enumerable.Range(1, count).Select(Function(i) data.BatchCustomStorageString("Galtarix.Analytics.Capture.PendingData" & i)))
        Using reader = XmlReader.Create(New StringReader(text))
            Return DirectCast(New DataContractSerializer(GetType(Session())).ReadObject(reader), Session())
        End Using
    End Function
End Module
