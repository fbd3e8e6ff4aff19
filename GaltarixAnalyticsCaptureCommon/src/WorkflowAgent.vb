' Turns one finished Capture workflow step into a Session20 record and passes it to an
' EventSender. The shared constructor runs once: it reads the remote-site flag from AcConfig.xml
' and loads the shared configuration, and each new instance refreshes that shared configuration.
' ProcessWorkflow copies batch, module, history, site and version data into the session and
' derives the current state from the queue move. It stores the batch and module names first, so a
' LogError call after that point names the batch in its message.
Imports Galtarix.Analytics.Capture.Common.Ixbedor.EventListener
Imports Galtarix.Analytics.Capture.Common.CaptureInterface
Imports System.IO
Imports System.Xml

''' <summary>
''' Workflow Agent interface for the server
''' </summary>
Public Class WorkflowAgent
  ''' <summary>
  ''' Set at the start of ProcessWorkflow and read only by LogError to label the error.
  ''' </summary>
  Private _moduleName As String
  Private _batchName As String

  ''' <summary>
  ''' Shared by every instance, so the Refresh in each constructor updates it for all of them.
  ''' </summary>
  Public Shared ReadOnly ConfigFromFile As GaltarixAnalyticsForCaptureConfig
  ''' <summary>
  ''' Keeps its default False unless the first ACIServer element has a RemoteSite attribute equal to
  ''' exactly "1".
  ''' </summary>
  Private Shared ReadOnly IsRemoteSite As Boolean

  ''' <summary>
  ''' Any exception here, such as a missing AcConfig.xml, makes the type initializer fail, and the
  ''' class can then not be used in this process.
  ''' </summary>
  Shared Sub New()
    Dim acConfigPath As String = Path.Combine(Path.Combine(AnalyticsEnvironment.ServerPath, "Config"), "AcConfig.xml")
    Dim xmlACConfig As XmlDocument = New XmlDocument
    ' With no resolver, external entities and DTDs named in the file are not fetched while
    ' loading.
    xmlACConfig.XmlResolver = Nothing
    Using stream As FileStream = New FileStream(acConfigPath, FileMode.Open, FileAccess.Read, FileShare.Read)
      xmlACConfig.Load(stream)
    End Using

    Dim nodeList As XmlNodeList = xmlACConfig.GetElementsByTagName("ACIServer")
    If nodeList IsNot Nothing AndAlso nodeList.Count > 0 Then
      Dim remoteSiteAttribute As XmlAttribute = nodeList(0).Attributes("RemoteSite")
      If remoteSiteAttribute IsNot Nothing Then
        IsRemoteSite = (remoteSiteAttribute.Value = "1")
      End If
    End If

    ConfigFromFile = GaltarixAnalyticsForCaptureConfig.Read()
  End Sub

  Public Sub New()
    ConfigFromFile.Refresh()
  End Sub

  ''' <summary>
  ''' Builds the session of this workflow step from the batch and hands it to the event sender.
  ''' </summary>
  Public Sub ProcessWorkflow(workflowData As IWorkflowData, siteInfo As ISiteInfo)
    Dim batch As IBatch = workflowData.Batch
    ' Stored before any other work, so a later exception is logged with this module and batch name
    ' and not as an initialization error.
    _moduleName = workflowData.CurrentCaptureModule.Name
    _batchName = batch.Name

    Dim session As New Session20()
    session.BatchName = batch.Name
    session.BatchClassName = batch.BatchClassName
    session.BatchGuid = batch.BatchGuid
    session.ExternalBatchId = batch.ExternalBatchId
    session.BatchReferenceId = batch.BatchReferenceId
    session.Priority = batch.Priority
    session.BatchCreationDateTime = GetBatchCreationDateUtc(batch)
    session.Documents = batch.Documents.ToArray()
    ' The counts are taken from the copied arrays, so they always match what is sent.
    session.DocumentCount = session.Documents.Length
    session.Pages = batch.Pages.ToArray()
    session.PageCount = session.Pages.Length
    session.BatchFields = batch.Fields.Cast(Of Field121)().ToArray()
    session.ChangedFieldsOnly = batch.ChangedFieldsOnly

    session.ModuleName = workflowData.CurrentCaptureModule.Name
    session.ModuleUniqueId = workflowData.CurrentCaptureModule.Id
    session.NextQueue = workflowData.NextCaptureModule.Id
    session.NextState = workflowData.NextStateName
    ' For example, next state "Ready" with current queue "A" and next queue "B" gives "Completed",
    ' while the same queue on both sides gives "Ready".
    session.CurrentState = getCurrentState(workflowData.NextStateName, workflowData.CurrentCaptureModule.Id, workflowData.NextCaptureModule.Id)
    session.ErrorMessage = workflowData.ErrorText

    ' The latest history entry is the step being reported.
    Dim historyEntry As IBatchHistoryEntry = batch.BatchHistoryEntries.LastOrDefault()
    If historyEntry IsNot Nothing Then
      session.StartTime = ParseDateUtc(historyEntry.StartDateTime)
      session.EndTime = ParseDateUtc(historyEntry.EndDateTime)
      session.Operator = historyEntry.UserId
      session.StationId = historyEntry.StationId
    End If

    session.SiteId = siteInfo.SiteId()
    session.SiteName = siteInfo.SiteName()
    ' Sent as the text "1" or "0" rather than as a Boolean.
    session.IsRemoteSite = If(IsRemoteSite, "1", "0")
    session.MachineName = Environment.MachineName
    session.KCVersion = AnalyticsEnvironment.KCVersion
    session.KTMVersion = AnalyticsEnvironment.KTMVersion
    session.WFAVersion = GetType(WorkflowAgent).Assembly.GetName().Version.ToString()

    ' Written by the admin publish of the batch class.
    Dim publishGuid As ICustomStorageString = workflowData.BatchClass.CustomStorageStrings.FirstOrDefault(Function(css) css.Name = "Galtarix.Analytics.Capture.BatchClassGUID")
    If publishGuid IsNot Nothing AndAlso Not String.IsNullOrEmpty(publishGuid.Value) Then
      ' The stored text is the upper-case GUID written at publish by WorkflowAgentBatchClassSetup;
      ' text that is not a valid GUID makes this constructor throw.
      session.PublishGuid = New Guid(publishGuid.Value)
    End If

    Dim sender As New EventSender()
    sender.Send(workflowData, session, siteInfo)
  End Sub

  ''' <summary>
  ''' Returns an empty value when the text does not parse, so the session times stay unset rather
  ''' than wrong; a parsed time with unspecified kind is treated as local before conversion.
  ''' </summary>
  Private Shared Function ParseDateUtc(text As String) As DateTime?
    Dim result As DateTime
    If Not DateTime.TryParse(text, result) Then
      Return Nothing
    End If

    Return result.ToUniversalTime()
  End Function

  ''' <summary>
  ''' Only the state "Ready" is remapped: it becomes "Completed" when the batch moves to another
  ''' queue, unless the current queue is "ops.exe"; any other state passes through unchanged.
  ''' </summary>
  Private Function getCurrentState(nextState As String, currentQueue As String, nextQueue As String) As String
    Dim currentState As String

    If nextState.Equals("Ready") Then
      If currentQueue.Equals("ops.exe") Then
        currentState = "Ready"
      ElseIf nextQueue <> currentQueue Then
        currentState = "Completed"
      Else
        currentState = "Ready"
      End If
    Else
      currentState = nextState
    End If

    Return currentState
  End Function

  ''' <summary>
  ''' Returns DateTime.MinValue instead of failing when the creation time cannot be parsed.
  ''' </summary>
  Private Shared Function GetBatchCreationDateUtc(batch As IBatch) As DateTime
    Dim result As DateTime
    If Not DateTime.TryParse(batch.CreationDateTime, result) Then
      Return DateTime.MinValue
    End If

    Return result.ToUniversalTime()
  End Function

  Public Sub LogError(exception As Exception)
    LogError(exception, ConfigFromFile.MaxRetriesFileContention, ConfigFromFile.RetrySecondsFileSystem, ConfigFromFile.MaxLogFileSizeMB)
  End Sub

  Private Sub LogError(exception As Exception, maxRetriesFileContention As Integer, retrySecondsFileSystem As Long, maxLogFileSizeMB As Integer)
    Dim errorStart As String

    ' _batchName is still empty if ProcessWorkflow has not run or failed before reading the batch.
    If String.IsNullOrEmpty(_batchName) Then
      errorStart = "Error initializing data "
    Else
      errorStart = String.Format("Error sending data for batch '{0}' from module '{1}'. ", _batchName, _moduleName)
    End If
    Logger.Log(errorStart & exception.ToString(), maxRetriesFileContention, retrySecondsFileSystem, maxLogFileSizeMB)
  End Sub
End Class
