Imports System.Runtime.Serialization
Imports Galtarix.Analytics.Capture.Common.Ixbedor.EventListener
Imports EventListener

''' <summary>
''' Batch steps run by the capture host stand-in, as a user runs it, over a copy of the sample data.
''' </summary>
Public Class CaptureHostTests
    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own copy of the sample that
    ''' the host may rewrite.
    ''' </summary>
    Private ReadOnly _data As String = CopySample()

    <Fact>
    Public Sub Workflow_SendsTheBatchToTheListener()
        Dim port = FreePort()
        Dim received = Path.Combine(ServerPath, "received-" & port)
        Using listener = EventListener.Listener.Start(port, "analyst", "s3cret", {}, received)
            ' The settings go under ServerPath, the same folder RunHost passes to the host as
            ' --server.
            WriteConfig("http://127.0.0.1:" & port & "/")
            ' RunHost runs the host in a separate mono process and returns everything it printed.
            Assert.Contains("Done: batch 'Batch 2' from scan.exe to index.exe (Ready).", RunHost(_data, "workflow", "--batch", "Batch 2", "--next", "index.exe"))
        End Using

        ' Single fails unless exactly one message reached the listener.
        Using stream = File.OpenRead(Directory.GetFiles(received).Single())
            ' The listener wrote the session under the declared type Session, so it is read back
            ' the same way. The cast then fails if the host sent anything other than a Session20.
            Dim session = DirectCast(New DataContractSerializer(GetType(Session)).ReadObject(stream), Session20)
            Assert.Equal("Batch 2", session.BatchName)
            ' The host got TEST-STATION through --station and the registry key TestHost sets.
            Assert.Equal("TEST-STATION", session.StationId)
            Assert.Equal({"Letter", "Invoice"}, session.Documents.Select(Function(d) d.FormType))
            Assert.Equal({"10", "11", "12"}, session.Pages.Select(Function(p) p.PageId))
            Assert.Equal({"Subject", "Sender"}, session.Documents(0).Fields.Select(Function(f) f.FieldName))
            Assert.Equal({"South", "2026-12-02"}, session.BatchFields.Select(Function(f) f.Value))
        End Using
    End Sub

    <Fact>
    Public Sub Workflow_ListenerDownAtExport_SendsBatchToQualityControl()
        ' No listener is started on this port. Each Replace must match the XML WriteConfig writes
        ' exactly, or it changes nothing. Zero retries and zero seconds make the send fail at
        ' once.
        WriteConfig("http://127.0.0.1:" & FreePort() & "/", Function(xml) xml.
            Replace("<SendBatchToQCOnError>false<", "<SendBatchToQCOnError>true<").
            Replace("<AlwaysSendBatchToQCOnError>false<", "<AlwaysSendBatchToQCOnError>true<").
            Replace("<MaxRetriesWebService>10<", "<MaxRetriesWebService>0<").
            Replace("<RetrySecondsWebService>10<", "<RetrySecondsWebService>0<"))
        Assert.Contains("Sent to Quality Control: Error sending data:", RunHost(_data, "workflow", "--batch", "Batch 1", "--next", "release.exe"))
        ' The host rewrote the batch's next module in its data file to qc.exe.
        Assert.Contains("NextModuleID=""qc.exe""", File.ReadAllText(_data))
    End Sub

    <Fact>
    Public Sub Workflow_SettingsThatStopSending()
        Dim port = FreePort()
        Dim received = Path.Combine(ServerPath, "received-" & port)
        Using listener = EventListener.Listener.Start(port, "analyst", "s3cret", {}, received)
            ' The second WriteConfig call deletes the file this one writes, so the two settings
            ' are never on together.
            WriteConfig("http://127.0.0.1:" & port & "/", Function(xml) xml.Replace("<DisableWFA>false<", "<DisableWFA>true<"))
            Assert.Contains("Done:", RunHost(_data, "workflow", "--next", "index.exe"))
            ' With DisableWFA set, nothing was sent and nothing was kept in the batch either.
            Assert.DoesNotContain("PendingData", File.ReadAllText(_data))

            WriteConfig("http://127.0.0.1:" & port & "/", Function(xml) xml.Replace("<DisableSendingFromRemoteSite>false<", "<DisableSendingFromRemoteSite>true<"))
            Assert.Contains("Done:", RunHost(_data, "workflow", "--next", "index.exe", "--remote-site", "1"))
            ' From a remote site with sending disabled, the session is kept in the batch's custom
            ' storage instead of being sent.
            Assert.Contains("Galtarix.Analytics.Capture.PendingData1", File.ReadAllText(_data))
        End Using
        ' Neither run reached the listener, so its folder stays empty.
        Assert.Empty(Directory.GetFiles(received))
    End Sub
End Class

''' <summary>
''' The administration side through the host stand-in's admin verb and the agent's setup class.
''' </summary>
Public Class AdminHostTests
    Private ReadOnly _data As String = CopySample()

    <Fact>
    Public Sub Publish_SendsTheBatchClassAndStoresItsGuid_OrAsksForTheUrl()
        Dim port = FreePort()
        Dim received = Path.Combine(ServerPath, "received-" & port)
        Using listener = EventListener.Listener.Start(port, "analyst", "s3cret", {}, received)
            WriteConfig("http://127.0.0.1:" & port & "/")
            ' "none" means publishing gave no messages.
            Assert.Contains("Publish messages: none", RunHost(_data, "admin", "--publish"))
        End Using
        Dim publish As Publish2100
        Using stream = File.OpenRead(Directory.GetFiles(received).Single())
            ' The listener saved the publish message under the declared type Publish, so it is
            ' read back the same way and cast to the Publish2100 the host sent.
            publish = DirectCast(New DataContractSerializer(GetType(Publish)).ReadObject(stream), Publish2100)
        End Using
        Assert.Equal("Invoices", publish.BatchClass)
        Assert.Equal({"Invoice", "Letter"}, publish.Classes.Select(Function(c) c.Class))
        ' Comment is published even though it is unselected in the setup, so publishing lists
        ' every field of the class.
        Assert.Equal({"InvoiceNumber", "Total", "AccountNumber", "Comment", "Item", "Amount"}, publish.Classes(0).Fields)
        Assert.Equal({"scan.exe", "index.exe", "release.exe"}, publish.Queues)
        Assert.Equal({"Customer"}, publish.FolderClassName)
        Assert.Equal({"Text", "Currency", "Date"}, publish.FieldTypeName)
        Assert.Equal({"jdoe"}, publish.AssignedUsers)
        ' The GUID of the published message is stored in the data file, upper-cased, as a batch
        ' class custom storage string.
        Assert.Contains(String.Format("Name=""Galtarix.Analytics.Capture.BatchClassGUID"" Value=""{0}""", publish.Guid.ToString().ToUpper()), File.ReadAllText(_data))

        ' An empty URL is refused before anything is sent, with the message checked below.
        WriteConfig("")
        Assert.Contains("Publish messages: Analytics URL must be set.", RunHost(_data, "admin", "--publish"))
    End Sub

    <Fact>
    Public Sub RenameThenSave_MovesTheFieldSelection()
        ' Marks the batch field Region as unselected before the rename.
        File.WriteAllText(_data, File.ReadAllText(_data).Replace("<BatchClassCustomStorageStrings />",
            "<BatchClassCustomStorageStrings><BatchClassCustomStorageString Name=""Region Galtarix.Analytic.Selected"" Value=""False"" /></BatchClassCustomStorageStrings>"))
        Assert.Contains("Renamed batch field 'Region' to 'Area'.", RunHost(_data, "admin", "--rename", "Region", "Area"))
        Dim data = File.ReadAllText(_data)
        Assert.Contains("<BatchFieldDefinition Name=""Area""", data)
        ' The Selected flag follows the field to its new name.
        Assert.Contains("Name=""Area Galtarix.Analytic.Selected"" Value=""False""", data)
        ' The old name's entry is emptied, not removed.
        Assert.Contains("Name=""Region Galtarix.Analytic.Selected"" Value=""""", data)

        ' The next step reads the batch's fields under their new names: the cleared one stays out.
        Assert.Contains("Renamed batch field 'ScanDate' to 'Scanned'.", RunHost(_data, "admin", "--rename", "ScanDate", "Scanned"))
        Dim port = FreePort()
        Dim received = Path.Combine(ServerPath, "received-" & port)
        Using listener = EventListener.Listener.Start(port, "analyst", "s3cret", {}, received)
            WriteConfig("http://127.0.0.1:" & port & "/")
            ' The rename was made on the file, and this run reads that same file through --data.
            Assert.Contains("Done:", RunHost(_data, "workflow", "--batch", "Batch 1", "--next", "index.exe"))
        End Using
        Using stream = File.OpenRead(Directory.GetFiles(received).Single())
            Dim session = DirectCast(New DataContractSerializer(GetType(Session)).ReadObject(stream), Session20)
            ' Only Scanned is sent. Area carries Region's unselected flag, and ScanDate kept its
            ' selection under its new name.
            Assert.Equal({"Scanned"}, session.BatchFields.Select(Function(f) f.FieldName))
        End Using
    End Sub
End Class
