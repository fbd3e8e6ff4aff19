' Sends captured sessions to a remote listener service from a capture workflow step, and keeps any
' sessions it could not send in workflow variables so a later run can send them. Send reads the
' held sessions with DeserializePendingData, adds the current one, and then either holds them all
' (remote-site rule) or sends them one at a time through RetryWebService and SendSession. After a
' failure, the unsent remainder is written back through SerializePendingData. Each service call
' opens its own ListenerClient from the shared configuration, and Check, GetSecureFields and
' OnPublish use that same pattern.
Option Strict On
Option Explicit On
Option Infer On

Imports Galtarix.Analytics.Capture.Common.Ixbedor.EventListener
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.Serialization
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Galtarix.Analytics.Capture.Common.CaptureInterface

Public Class EventSender

    ''' <summary>
    ''' Workflow variable that holds the chunk count; each chunk goes in a variable with the same
    ''' name plus a 1-based suffix, such as ...PendingData1 and ...PendingData2.
    ''' </summary>
    Private Const PendingDataCssName As String = "Galtarix.Analytics.Capture.PendingData"
    ''' <summary>
    ''' DeserializePendingData looks for this marker at the start of the reassembled text; if it is
    ''' there, the rest is read as Base64 GZip data and passed to Decompress.
    ''' </summary>
    Private Const CompressedPrefix As String = "_COMPRESSED_"

    Private ReadOnly _config As GaltarixAnalyticsForCaptureConfig
    Private ReadOnly _debugLogging As Boolean

    Public Sub New(config As GaltarixAnalyticsForCaptureConfig, debugLogging As Boolean)
        _config = config
        _debugLogging = debugLogging
    End Sub

    ''' <summary>
    ''' Reads the configuration from WorkflowAgent.ConfigFromFile and takes the debug flag from that
    ''' configuration instead of from a parameter.
    ''' </summary>
    Public Sub New()
        _config = WorkflowAgent.ConfigFromFile
        _debugLogging = _config.DebugLogging
    End Sub

    Public Sub Send(workflowData As IWorkflowData, session As Session, siteInfo As ISiteInfo)

        '' there is some code repetition in this function, done on purpose, for quicker reading comprehension

        '' also the whole thing is complicated because 
        '' - in case of failure we must save the sessions to the cssdef (and also all the collected previous sessions)
        '' - on the next retry we want to add those sessions from the cssdef too
        '' - after a successful result, we want to empty the cssdef

        Dim isReleaseEXE As Boolean = (workflowData.NextCaptureModule.Id = "release.exe")
        Dim doRetry As Boolean = isReleaseEXE OrElse _config.RetryAllModules
        ' Retries happen only when the next module is release.exe or RetryAllModules is set;
        ' otherwise RetryLogic gets a retry count and delay of 0.
        Dim maxWebRetries = If(doRetry, _config.MaxRetriesWebService, 0)
        Dim retrySecondsWebService = If(doRetry, _config.RetrySecondsWebService, 0)

        ' Held sessions come first and the current session last, so sending keeps the original
        ' order and a stored remainder keeps it too.
        Dim allSessions = DeserializePendingData(workflowData).ToList()
        allSessions.Add(session)

        ' Sessions are held if the current module is not release.exe, or if it is release.exe and
        ' the site name differs from the next capture site. For example, a site named "A" with a
        ' next site named "B" holds the sessions, while "A" and "A" lets them be sent.
        If _config.DisableSendingFromRemoteSite AndAlso session.IsRemoteSite = "1" Then
            ''''' \\ more sophisticated check
            Dim holdSessions As Boolean = False
            If isReleaseEXE Then
                Dim siteName As String = siteInfo.SiteName()
                Dim nextSite As String = workflowData.NextCaptureSite.Name
                Dim namesNotEqual As Boolean = siteName.Equals(nextSite) = False
                If namesNotEqual Then
                    holdSessions = True
                End If
            Else
                holdSessions = True
            End If
            ' The sessions are stored for a later run and nothing is sent.
            If holdSessions Then
                ''''' // more sophisticated check
                SerializePendingData(workflowData, allSessions.ToArray(), True)
                DebugLog("Sending is disabled from remote sites")
                Return
            End If
        End If

        ' Declared outside the Try so the Catch can read the index of the session that failed.
        Dim iPendingSession As Integer
        Try
            For iPendingSession = 0 To allSessions.Count - 1
                Dim currentSession = allSessions(iPendingSession)
                If _debugLogging Then
                    ' Each session is logged on its own as indented XML. An exception from logging
                    ' is caught below like a send failure.
                    DebugLog(FormatXML(SerializePendingSessions(New Session() {currentSession}, False)))
                End If
                ' The lambda captures this iteration's session, so each retry resends the same
                ' session over a new client.
                RetryWebService(Sub() Me.SendSession(currentSession), maxWebRetries, retrySecondsWebService)
            Next
            ' A count of 1 means nothing was held and only the current session was sent, so the
            ' stored state is left alone. Otherwise the store is overwritten with a serialized
            ' empty array right away.
            If allSessions.Count > 1 Then
                'saves some work on the next run, but also a good precaution in case the release.exe crashes. We want to save the data as soon as possible.
                SerializePendingData(workflowData, (New List(Of Session)).ToArray(), True)
            End If
        Catch ex As Exception
            ' The stored remainder starts at the failed session. For example, with 4 sessions and
            ' a failure at index 2, sessions 2 and 3 are stored and retried on the next run.
            Dim remainingSessions = allSessions.GetRange(iPendingSession, allSessions.Count - iPendingSession)
            SerializePendingData(workflowData, remainingSessions.ToArray(), True)
            ' Only release.exe with SendBatchToQCOnError set wraps the error in
            ' SendBatchToQCException; every other case rethrows the original exception after
            ' saving.
            If isReleaseEXE And _config.SendBatchToQCOnError Then
                Throw New SendBatchToQCException("Error sending data: " + ex.Message, ex)
            End If
            Throw
        End Try
    End Sub

    Private Sub DebugLog(message As String)

        If _debugLogging Then
            Logger.Log(message, _config.MaxRetriesFileContention, _config.RetrySecondsFileSystem, _config.MaxLogFileSizeMB)
        End If

    End Sub

    ''' <summary>
    ''' Runs the action until it succeeds. RetryLogic decides from the exception and its limits
    ''' whether to give up, in which case the exception is rethrown. Each retried failure is logged
    ''' with no check of the debug flag.
    ''' </summary>
    Private Sub RetryWebService(op As Action, maxWebRetries As Integer, retrySecondsWebService As Long)
        Dim retryLogic As RetryLogic = New RetryLogic(RetryLogic.CallerType.WebService, maxWebRetries, retrySecondsWebService)
        While True

            Try
                op.Invoke()
                Exit While
            Catch ex As Exception
                If retryLogic.ShouldReThrow(ex) Then
                    Throw
                Else
                    Logger.Log("Retrying: " + ex.ToString(), _config.MaxRetriesFileContention, _config.RetrySecondsFileSystem, _config.MaxLogFileSizeMB)
                    Continue While
                End If
            End Try
        End While
    End Sub

    ''' <summary>
    ''' Same loop as the Sub overload, but it returns the delegate's result as Object, which the
    ''' caller must cast.
    ''' </summary>
    Private Function RetryWebService(op As Func(Of Object), maxWebRetries As Integer, retrySecondsWebService As Long) As Object
        Dim retryLogic As RetryLogic = New RetryLogic(RetryLogic.CallerType.WebService, maxWebRetries, retrySecondsWebService)

        Dim result As Object = Nothing
        While True

            Try
                result = op.Invoke()
                Exit While
            Catch ex As Exception
                If retryLogic.ShouldReThrow(ex) Then
                    Throw
                Else
                    Logger.Log("RetryingR: " + ex.ToString(), _config.MaxRetriesFileContention, _config.RetrySecondsFileSystem, _config.MaxLogFileSizeMB)
                    Continue While
                End If
            End Try
        End While
        Return result
    End Function

    ''' <summary>
    ''' Produces the DataContractSerializer XML for the array. The stream is rewound so the reader
    ''' starts at the first byte written. The bCompress argument does not change the output.
    ''' </summary>
    Private Function SerializePendingSessions(pendingSessions As Session(), bCompress As Boolean) As String

        Using memstream = New MemoryStream()
            Dim serializer = New DataContractSerializer(GetType(Session()))
            serializer.WriteObject(memstream, pendingSessions)
            memstream.Position = 0
            Using sr = New StreamReader(memstream)
                Return sr.ReadToEnd()
            End Using
        End Using

    End Function

    ''' <summary>
    ''' Re-indents an XML string for the debug log. LoadXml throws on malformed input, and Send's
    ''' Catch handles that.
    ''' </summary>
    Private Function FormatXML(strXML As String) As String

        Using mStream = New MemoryStream()
            Using writer = New XmlTextWriter(mStream, Encoding.Unicode)
                Dim document = New XmlDocument()

                ' Load the XmlDocument with the XML.
                document.LoadXml(strXML)

                writer.Formatting = Formatting.Indented

                ' Write the XML into a formatting XmlTextWriter
                document.WriteContentTo(writer)
                ' The writer is flushed before the rewind so every formatted byte is in the stream
                ' when it is read back.
                writer.Flush()
                mStream.Flush()

                ' Have to rewind the MemoryStream in order to read
                ' its contents.
                mStream.Position = 0

                ' Read MemoryStream contents into a StreamReader.
                Using sReader = New StreamReader(mStream)
                    ' Extract the text from the StreamReader.
                    Return sReader.ReadToEnd()
                End Using

            End Using
        End Using
    End Function

    ''' <summary>
    ''' Splits the XML into chunks of at most 1300 characters and writes the count last. For
    ''' example, 2900 characters become chunks 1 to 3 of 1300, 1300 and 300 characters, and the
    ''' count is "3".
    ''' </summary>
    Private Sub SerializePendingData(workflowData As IWorkflowData, pendingSessions As Session(), bCompress As Boolean)

        Dim serialized As String = SerializePendingSessions(pendingSessions, bCompress)

        Dim iPending As Integer = 1
        Dim pendingVariableName As String = PendingDataCssName + iPending.ToString()

        ' An empty string still writes chunk 1 (empty) and a count of "1", so a reader finds one
        ' empty chunk.
        If String.IsNullOrEmpty(serialized) Then
            workflowData(pendingVariableName) = String.Empty
        Else
            Dim i As Integer = 0
            iPending = 0

            While (i < serialized.Length)
                iPending += 1
                pendingVariableName = PendingDataCssName + iPending.ToString()
                Const partSize As Integer = 1300
                Dim value = serialized.Substring(i, Math.Min(partSize, serialized.Length - i))
                workflowData(pendingVariableName) = value
                i += partSize
            End While
        End If
        ' Chunk variables above the new count are not cleared. The reader stops at the count, so
        ' stale higher chunks are ignored.
        workflowData(PendingDataCssName) = iPending.ToString()
    End Sub

    ''' <summary>
    ''' Gzips the UTF-8 text and Base64-encodes it. Close flushes the GZip footer into the stream
    ''' before ToArray reads it. WriteLine adds a line terminator to the text.
    ''' </summary>
    Private Function Compress(text As String) As String
        Dim inStream = New MemoryStream()
        Dim compressor = New GZipStream(inStream, CompressionMode.Compress)
        Dim streamWriter = New StreamWriter(compressor, Encoding.UTF8)
        streamWriter.WriteLine(text)
        streamWriter.Close()
        Dim base64Compressed = Convert.ToBase64String(inStream.ToArray())
        Return base64Compressed
    End Function

    ''' <summary>
    ''' Reverses Compress: Base64 decode, then gunzip as UTF-8. The result includes the line
    ''' terminator that Compress wrote.
    ''' </summary>
    Private Function Decompress(base64Compressed As String) As String
        Dim compressed = Convert.FromBase64String(base64Compressed)
        Dim inStream = New MemoryStream(compressed)
        Dim compressor = New GZipStream(inStream, CompressionMode.Decompress)
        Dim streamReader = New StreamReader(compressor, Encoding.UTF8)
        Dim originalText = streamReader.ReadToEnd()
        streamReader.Close()

        Return originalText

    End Function

    ''' <summary>
    ''' Joins chunks 1 to count in order and deserializes the result as a Session array. The joined
    ''' text may start with CompressedPrefix.
    ''' </summary>
    Private Function DeserializePendingData(workflowData As IWorkflowData) As IEnumerable(Of Session)
        Dim completePendingSessions As StringBuilder = New StringBuilder()

        Dim iPending_count As String
        Dim iPending_count_Int As Integer
        Dim pendingData As String
        Dim pendingIxVariableName As String

        Try
            iPending_count = workflowData(PendingDataCssName)

            ' If the count variable is not a number, its own value is used as the whole payload
            ' and no numbered chunks are read.
            If Not Int32.TryParse(iPending_count, iPending_count_Int) Then
                completePendingSessions.Append(iPending_count)
                iPending_count_Int = 0
            End If

            For iPending As Integer = 1 To iPending_count_Int
                pendingIxVariableName = PendingDataCssName + iPending.ToString()
                pendingData = workflowData(pendingIxVariableName)
                completePendingSessions.Append(pendingData)
            Next

        Catch ex As Exception
            ' Any failure while reading the variables gives an empty array, so Send goes on with
            ' just the current session.
            Return New Session(-1) {}
        End Try
        pendingData = completePendingSessions.ToString()
        Dim bIsCompressed = pendingData.StartsWith(CompressedPrefix)
        If bIsCompressed Then
            pendingData = (pendingData.Substring(CompressedPrefix.Length))
            pendingData = Decompress(pendingData)
        End If
        Using memstream = New MemoryStream(Encoding.UTF8.GetBytes(pendingData))
            ' The reader is created with a fresh, default XmlDictionaryReaderQuotas, which caps
            ' large payloads. A parse failure here is not caught and goes back to Send, which
            ' calls this outside its Try.
            Using reader As XmlDictionaryReader = XmlDictionaryReader.CreateTextReader(memstream, New XmlDictionaryReaderQuotas())
                Dim ser As DataContractSerializer = New DataContractSerializer(GetType(Session()))

                ' Deserialize the data and read it from the instance.
                Dim deserializedSessions As Session() = DirectCast(ser.ReadObject(reader, True), Session())
                Return deserializedSessions
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Opens a new client for each call and disposes it afterward, including on each retry attempt.
    ''' </summary>
    Private Sub SendSession(session As Session)
        Using client = New ListenerClient(_config)
            client.SendSession(_config.Username, _config.Password, session)
        End Using
    End Sub

    ''' <summary>
    ''' Any reply other than exactly "OK" is thrown as an Exception whose message is the reply text.
    ''' </summary>
    Public Sub Check()

        Dim checkResult As String

        Using client = New ListenerClient(_config)
            checkResult = client.Check(_config.Username, _config.Password)
        End Using

        If checkResult <> "OK" Then
            Throw New Exception(checkResult)
        End If
    End Sub

    ''' <summary>
    ''' The empty list is replaced by the service's string array. A service failure propagates to
    ''' the caller.
    ''' </summary>
    Public Function GetSecureFields() As IList(Of String)
        Dim result As IList(Of String) = New List(Of String)

        Using client = New ListenerClient(_config)
            result = client.GetSecureFields()
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Retries with the configured limits whatever the module. If it still fails, the error is
    ''' swallowed and an empty list is returned.
    ''' </summary>
    Public Function GetSecureFieldsR() As IList(Of String)
        Dim result As IList(Of String) = New List(Of String)
        Try
            result = CType(RetryWebService(Function() Me.GetSecureFields, _config.MaxRetriesWebService, _config.RetrySecondsWebService), IList(Of String))
        Catch ex As Exception
            DebugLog("The Event Listener does not support secure field.")
        End Try
        Return result
    End Function

    Public Sub OnPublish(publish As Publish)

        Using client = New ListenerClient(_config)
            client.OnPublish(_config.Username, _config.Password, publish)
        End Using

    End Sub
End Class

''' <summary>
''' Send throws this for release.exe when SendBatchToQCOnError is set, with the original send error
''' as InnerException.
''' </summary>
Public Class SendBatchToQCException
    Inherits Exception

    Public Sub New()
    End Sub

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(message As String, inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
