Imports Galtarix.Analytics.Capture.Common.Ixbedor.EventListener

''' <summary>
''' Steps through the workflow agent with the listener unreachable, so each session stays in the
''' batch, where the test reads it.
''' </summary>
Public Class WorkflowStepTests
    ''' <summary>
    ''' Nothing listens on port 9 in these tests, so every send fails and the session is kept in the
    ''' batch.
    ''' </summary>
    Private Const Unreachable As String = "http://127.0.0.1:9/"

    <Fact>
    Public Sub Step_BuildsSessionWithFolders_KeepsItAndLogsWhenListenerIsDown()
        WriteConfig(Unreachable)
        Dim data = NewStep(LoadSample(), "Batch 2", "scan.exe", "index.exe", "Ready")
        RunStep(data)
        ' The same step runs twice, and the second kept session is added beside the first rather
        ' than replacing it.
        RunStep(data)

        Dim sessions = PendingSessions(data)
        Assert.Equal(2, sessions.Length)
        Dim session = DirectCast(sessions(0), Session20)
        Assert.Equal("Batch 2", session.BatchName)
        Assert.Equal("Invoices", session.BatchClassName)
        Assert.Equal("scan.exe", session.ModuleUniqueId)
        Assert.Equal("index.exe", session.NextQueue)
        Assert.Equal("Completed", session.CurrentState)
        Assert.Equal("jdoe", session.Operator)
        Assert.Equal("Head Office", session.SiteName)
        ' Site id 7 and the site name come from the registry values TestHost sets.
        Assert.Equal(7, session.SiteId)
        ' "0" matches RemoteSite="0" in the AcConfig.xml that TestHost writes.
        Assert.Equal("0", session.IsRemoteSite)
        ' The batch creation time is compared in UTC, converted from local time.
        Assert.Equal(New Date(2026, 12, 2, 10, 30, 0).ToUniversalTime(), session.BatchCreationDateTime.Value)
        Assert.Equal(3, session.PageCount)
        Assert.Equal(2, session.DocumentCount)
        Assert.Equal({"1", "F1D1"}, session.Documents.Select(Function(d) d.Label))
        Assert.Equal({"Letter", "Invoice"}, session.Documents.Select(Function(d) d.DocClass))
        Assert.Equal({"Region", "ScanDate"}, session.BatchFields.Select(Function(f) f.FieldName))

        ' The folder's field goes with each of its documents. Comment is unselected in the setup.
        Dim folderDocument = session.Documents(1)
        ' The folder's CustomerName comes first, then the document's own selected fields.
        Assert.Equal({"CustomerName", "InvoiceNumber", "Total", "AccountNumber"}, folderDocument.Fields.Select(Function(f) f.FieldName))
        Assert.Equal("Customer", folderDocument.Fields(0).FolderClass)

        ' Failures are logged to files under the server folder's Logs directory.
        Dim log = Directory.GetFiles(Path.Combine(ServerPath, "Logs", "Galtarix Analytics")).Select(Function(f) File.ReadAllText(f))
        Assert.Contains(log, Function(text) text.Contains("Error sending data for batch 'Batch 2' from module 'scan.exe'"))
    End Sub

    <Fact>
    Public Sub Step_AppliesFieldRules()
        ' Each Replace swaps an empty or nil element of the written settings XML for a filled one.
        ' Text that does not match exactly is left as it was.
        WriteConfig(Unreachable, Function(xml) xml.
            Replace("<ExcludedFieldNames i:nil=""true"" />", "<ExcludedFieldNames><ExcludedFieldName>Sender</ExcludedFieldName></ExcludedFieldNames>").
            Replace("<IgnoreFieldValues i:nil=""true"" />", "<IgnoreFieldValues><IgnoreFieldValue>N/A</IgnoreFieldValue></IgnoreFieldValues>").
            Replace("<SecureFieldNames />", "<SecureFieldNames><SecureFieldName>AccountNumber</SecureFieldName></SecureFieldNames>"))
        ' A batch field the class doesn't define counts as selected; validation stores the validity it corrects as "1".
        Dim document = LoadSample()
        ' Renaming the batch field here leaves it undefined in the class, so it is sent as
        ' selected.
        DirectCast(document.SelectSingleNode("//Batch[@Name='Batch 1']/BatchFields/BatchField[@Name='Region']"), XmlElement).SetAttribute("Name", "Department")
        Dim invoiceNumber = DirectCast(document.SelectSingleNode("//Batch[@Name='Batch 1']//IndexField[@Name='InvoiceNumber']"), XmlElement)
        ' Marks InvoiceNumber invalid before the step, which stores it back as "1".
        invoiceNumber.SetAttribute("Valid", "0")
        Dim data = NewStep(document, "Batch 1", "index.exe", "verify.exe", "Ready")
        RunStep(data)

        Assert.Equal("1", invoiceNumber.GetAttribute("Valid"))
        Dim session = DirectCast(PendingSessions(data).Single(), Session20)
        Assert.Equal({"Department", "ScanDate"}, session.BatchFields.Select(Function(f) f.FieldName))
        Dim invoice = session.Documents(0)
        ' Comment is left out because it is unselected. Item and Amount appear once per table row.
        Assert.Equal({"InvoiceNumber", "Total", "AccountNumber", "Item", "Amount", "Item", "Amount"}, invoice.Fields.Select(Function(f) f.FieldName))
        ' The secure field AccountNumber, third in the list, is sent masked.
        Assert.Equal("********", invoice.Fields(2).Value)
        ' Only table fields carry a table name. The others have none, shown here as "".
        Assert.Equal({"", "", "", "Lines", "Lines", "Lines", "Lines"}, invoice.Fields.Select(Function(f) If(f.TableName, "")))
        Assert.Empty(session.Documents(1).Fields)
        Assert.True(session.ChangedFieldsOnly)
    End Sub
End Class
