Imports Galtarix.Analytics.Capture.Common.Ixbedor.EventListener
Imports Galtarix.Analytics.Capture.Common.CaptureInterface
Imports System.IO
Imports System.Xml

''' <summary>
''' Workflow Agent interface for the server
''' </summary>
Public Class WorkflowAgent
  Private _moduleName As String
  Private _batchName As String

  Public Shared ReadOnly ConfigFromFile As GaltarixAnalyticsForCaptureConfig
  Private Shared ReadOnly IsRemoteSite As Boolean

  ''' <summary>
  ''' Runs once per process. If AcConfig.xml cannot be opened or parsed, the exception surfaces as
  ''' a TypeInitializationException on first use of the class.
  ''' </summary>
  Shared Sub New()
    Dim iniPath As String = Path.Combine(Path.Combine(AnalyticsEnvironment.ServerPath, "Config"), "AcConfig.xml")
    Dim xmlACConfig As XmlDocument = New XmlDocument
    ' Stops the loader from resolving external DTDs or entities.
    xmlACConfig.XmlResolver = Nothing
    Using stream As FileStream = New FileStream(iniPath, FileMode.Open, FileAccess.Read, FileShare.Read)
      xmlACConfig.Load(stream)
    End Using

    Dim nodeList As XmlNodeList = xmlACConfig.GetElementsByTagName("ACIServer")
    If nodeList IsNot Nothing AndAlso nodeList.Count > 0 Then
      Dim remoteSiteAttribute As XmlAttribute = nodeList(0).Attributes("RemoteSite")
      If remoteSiteAttribute IsNot Nothing Then
        ' Only the exact value "1" marks a remote site. A missing node or attribute leaves
        ' False.
        IsRemoteSite = (remoteSiteAttribute.Value = "1")
      End If
    End If

    ConfigFromFile = GaltarixAnalyticsForCaptureConfig.Read()
  End Sub

  Public Sub New()
    ' Every new instance refreshes the shared configuration.
    ConfigFromFile.Refresh()
  End Sub

  Private Function getCurrentState(nextState As String, currentQueue As String, nextQueue As String) As String
    Dim currentState As String

    ' A batch leaving for a different queue as Ready is reported as Completed. Comparisons are
    ' case sensitive, and a null nextState or currentQueue throws.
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

  Private Shared Function GetBatchCreationDateUtc(batch As IBatch) As DateTime
    Dim result As DateTime
    ' Parsed with the current culture and treated as local time. Unparseable text gives
    ' MinValue, which is not converted.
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

    If String.IsNullOrEmpty(_batchName) Then
      errorStart = "Error initializing data "
    Else
      errorStart = String.Format("Error sending data for batch '{0}' from module '{1}'. ", _batchName, _moduleName)
    End If
    Logger.Log(errorStart & exception.ToString(), maxRetriesFileContention, retrySecondsFileSystem, maxLogFileSizeMB)
  End Sub
End Class
