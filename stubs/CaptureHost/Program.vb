' Stand-in for the capture host: writes the host's settings where the project reads them, then runs
' one verb over the data file (setup and batches). It is not the capture host itself.
Imports Galtarix.Analytics.Capture.Common
Imports Galtarix.Analytics.Capture.Common.CaptureInterface
Imports Galtarix.Capture.SDK.Data
Imports Galtarix.Capture.SDK.Workflow
Imports Microsoft.Win32

Module Program
    Private ReadOnly Options As New Dictionary(Of String, String) From {
        {"--data", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleData.xml")}, {"--server", "server"},
        {"--station", "ST1"}, {"--site-id", "1"}, {"--site-name", "Head Office"}, {"--remote-site", "0"},
        {"--batch", "Batch 1"}, {"--module", "scan.exe"}, {"--module-name", "Scan"}, {"--next", "release.exe"},
        {"--next-name", "Export"}, {"--state", "Ready"}, {"--error", ""}, {"--features", ""},
        {"--batch-class", "Invoices"}, {"--menu", ""}, {"--publish", ""}, {"--rename", ""}}

    <STAThread>
    Function Main(args As String()) As Integer
        Dim i = 1
        While i < args.Length
            If Not Options.ContainsKey(args(i)) Then Throw New ArgumentException("Unknown option " & args(i))
            ' --publish takes no value and --rename takes two: the old and the new name.
            Dim count = If(args(i) = "--publish", 0, If(args(i) = "--rename", 2, 1))
            Options(args(i)) = If(count = 0, "yes", String.Join(vbTab, args.Skip(i + 1).Take(count)))
            i += count + 1
        End While
        WriteHostSettings()
        Dim data As New XmlDocument()
        data.Load(Options("--data"))
        Try
            Select Case If(args.Length > 0, args(0), "")
                Case "workflow" : Return Workflow(data)
                Case "admin" : Return Admin(data)
                Case Else
                    Console.WriteLine("Usage: CaptureHost.exe workflow|admin [--option value]...")
                    Console.WriteLine("Options and defaults: " & String.Join(" ", Options.Select(Function(o) o.Key & " """ & o.Value & """")))
                    Return 2
            End Select
        Finally
            data.Save(Options("--data"))
        End Try
    End Function

    ''' <summary>
    ''' What the host's installation writes: the capture registry key and AcConfig.xml.
    ''' </summary>
    Private Sub WriteHostSettings()
        Dim serverPath = Path.GetFullPath(Options("--server"))
        Directory.CreateDirectory(Path.Combine(serverPath, "Config"))
        File.WriteAllText(Path.Combine(serverPath, "Config", "AcConfig.xml"),
                          String.Format("<ACConfig><ACIServer RemoteSite=""{0}"" /></ACConfig>", Options("--remote-site")))
        Using key = Registry.LocalMachine.CreateSubKey("SOFTWARE\Galtarix Image Products\Ascent Capture\3.0")
            key.SetValue("ServerPath", serverPath)
            key.SetValue("StationID", Options("--station"))
            key.SetValue("SiteID", Options("--site-id"))
            key.SetValue("SiteName", Options("--site-name"))
        End Using
    End Sub

    ''' <summary>
    ''' One batch step: records it in the batch history, calls the workflow agent and reports the outcome.
    ''' </summary>
    Private Function Workflow(data As XmlDocument) As Integer
        Dim batch = DirectCast(data.SelectSingleNode(String.Format("/CaptureData/Runtime/Batch[@Name='{0}']", Options("--batch"))), XmlElement)
        If batch Is Nothing Then Throw New ArgumentException("No batch " & Options("--batch"))
        Dim entry = New ACDataElement(batch).FindChildElementByName("BatchHistoryEntries").CreateChildElement("BatchHistoryEntry")
        entry.AttributeValue("ModuleID") = Options("--module")
        entry.AttributeValue("UserID") = Environment.UserName
        entry.AttributeValue("StationID") = Options("--station")
        entry.AttributeValue("StartDateTime") = Date.Now.ToString("s")
        entry.AttributeValue("EndDateTime") = Date.Now.ToString("s")

        Dim step1 As New ACWorkflowData(New ACDataElement(batch.ParentNode), New ACDataElement(data.SelectSingleNode("/CaptureData/Setup")))
        step1.CurrentModule = New ACWorkflowItem(Options("--module-name"), Options("--module"))
        step1.NextModule = New ACWorkflowItem(Options("--next-name"), Options("--next"))
        step1.NextSite = New ACWorkflowItem(Options("--site-name"))
        step1.NextState = New ACWorkflowItem(Options("--state"))
        step1.ErrorText = Options("--error")
        For Each feature In Options("--features").Split({","c}, StringSplitOptions.RemoveEmptyEntries)
            step1.Features.Add(CInt([Enum].Parse(GetType(WorkflowFeature), feature)))
        Next

        Dim agent = DirectCast(CreateObject("GaltarixAnalytics.CaptureWFA"), IACWorkflowAgent)
        Try
            agent.ProcessWorkflow(step1)
            batch.SetAttribute("NextModuleID", Options("--next"))
            Console.WriteLine("Done: batch '{0}' from {1} to {2} ({3}).", Options("--batch"), Options("--module"), Options("--next"), Options("--state"))
            Return 0
        Catch ex As SendBatchToQCException
            batch.SetAttribute("NextModuleID", "qc.exe")
            Console.WriteLine("Sent to Quality Control: " & ex.Message)
            Return 0
        Catch ex As Exception
            Console.WriteLine("Failed: " & ex.Message)
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' One administration action on a batch class, through the agent's setup class.
    ''' </summary>
    Private Function Admin(data As XmlDocument) As Integer
        Dim app As New AdminApplication(data.SelectSingleNode("/CaptureData/Setup"), Options("--batch-class"))
        Dim setup = CreateObject("GaltarixAnalytics.CaptureWFASetup")
        setup.Initialize(app)
        If Options("--menu") <> "" Then
            If Not app.Menus.Contains(Options("--menu")) Then
                Console.WriteLine("No menu entry '{0}'. Entries: {1}", Options("--menu"), String.Join(", ", app.Menus))
                Return 2
            End If
            ' Mono's WCF client, called on a thread that holds the Windows Forms synchronization
            ' context, now and then waits out its whole timeout: the dialogs keep the default context.
            Windows.Forms.WindowsFormsSynchronizationContext.AutoInstall = False
            setup.ActionEvent(KfxOcxEvent.KfxOcxEventMenuClicked, Options("--menu"), 0)
        ElseIf Options("--publish") <> "" Then
            Dim messages As Object = New String() {}
            setup.ActionEvent(KfxOcxEvent.KfxOcxEventContextChanged, Nothing, 0)
            setup.ActionEvent(KfxOcxEvent.KfxOcxEventPublishErrorsGet, messages, 0)
            setup.ActionEvent(KfxOcxEvent.KfxOcxEventPublishErrorsGet, messages, 0)
            Console.WriteLine("Publish messages: " & If(messages.Length = 0, "none", String.Join(" | ", DirectCast(messages, String()))))
        ElseIf Options("--rename") <> "" Then
            Dim names = Options("--rename").Split(vbTab)
            Dim field = DirectCast(data.SelectSingleNode(String.Format("/CaptureData/Setup/BatchClasses/BatchClass[@Name='{0}']/BatchFieldDefinitions/BatchFieldDefinition[@Name='{1}']", Options("--batch-class"), names(0))), XmlElement)
            If field Is Nothing Then Throw New ArgumentException("No batch field " & names(0))
            field.SetAttribute("Name", names(1))
            For Each batchField As XmlElement In data.SelectNodes(String.Format("/CaptureData/Runtime/Batch[@BatchClassName='{0}']/BatchFields/BatchField[@Name='{1}']", Options("--batch-class"), names(0)))
                batchField.SetAttribute("Name", names(1))
            Next
            setup.ActionEvent(KfxOcxEvent.KfxOcxEventBatchClassRename, New With {.OldName = names(0), .NewName = names(1)}, 0)
            setup.ActionEvent(KfxOcxEvent.KfxOcxEventSave, Nothing, 0)
            Console.WriteLine("Renamed batch field '{0}' to '{1}'.", names(0), names(1))
        End If
        Return 0
    End Function
End Module
