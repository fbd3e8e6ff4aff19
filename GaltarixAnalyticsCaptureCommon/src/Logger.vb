Imports System.IO
Imports System.Windows.Forms

Public Class Logger
    Private Const LOG_EXTENSION As String = ".txt"
    Private Shared _folderName As String
    Private Shared _procID As Integer

    ''' <summary>
    ''' Never throws: any failure, including one after all retries to open the file, is
    ''' swallowed, so the message is lost rather than breaking the caller.
    ''' </summary>
    Public Shared Sub Log(ByVal message As String, ByVal maxRetriesFileContention As Integer, ByVal retrySecondsFileSystem As Long, ByVal maxLogFileSizeMB As Integer)
        Try
            Dim currentTime As Date = Date.Now
            ' The "o" format writes the local time in ISO 8601 round-trip form, with
            ' fractional seconds and the UTC offset, so lines sort and parse unambiguously.
            Dim logLine As String = String.Format("{0:o}, {1}", currentTime, message)
            Dim fullFilePath As String = Path.Combine(FolderName, FileName)
            Try
                'Check if file size exceeds the Maximum permissible size
                Dim logFileInfo As FileInfo = New FileInfo(fullFilePath)
                If logFileInfo.Exists Then
                    ' Megabytes here are decimal: a limit of 5 rolls the file over once it
                    ' passes 5,000,000 bytes, not 5,242,880.
                    Dim fileSize_MB As Double = logFileInfo.Length / 1000 / 1000
                    ' A limit of zero or less turns rollover off and the file grows without
                    ' bound.
                    If maxLogFileSizeMB > 0 And fileSize_MB > maxLogFileSizeMB Then
                        'Create a duplicate file if we exceed the maximum log file size
                        Rename(fullFilePath)
                    End If
                End If
            Catch ex As Exception
                'the file size will not exceed the maximum permissible size and will keep on logging without running Rename function. 
                'We dont need to log in the logs in this scenario
            End Try

            ' Other processes or threads may hold the file briefly, so opening is retried for
            ' file contention. Append mode creates the file when it is missing.
            Using f As FileStream = RetryLogic.Retry(Function() New FileStream(fullFilePath, FileMode.Append, FileAccess.Write),
                                                               RetryLogic.CallerType.FileContention, maxRetriesFileContention, retrySecondsFileSystem)
                'the FileStream will be disposed and buffers will be flushed to disk when previous "Using" block ends,

                Using w As New StreamWriter(f, System.Text.Encoding.UTF8)
                    w.WriteLine(logLine)
                    'the StreamWriter will be flushed when previous "Using" block ends.
                End Using
            End Using
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Renames the original file to a file with number concatenated to file path
    ''' </summary>
    ''' <param name="filePath"></param>
    ''' <remarks>To rename / make duplicate of log file in case of exceeding size</remarks>
    Private Shared Sub Rename(filePath As String)
        ' Picks the first unused numbered name: log.txt becomes log_1.txt, or log_2.txt if
        ' log_1.txt already exists.
        Dim fileNumber As Integer = 0
        Dim newFileName As String = ""
        Do While True
            fileNumber += 1
            ' The path must contain ".txt". FileName always ends with it, and the last match
            ' is the one replaced.
            Dim index As Integer = filePath.LastIndexOf(LOG_EXTENSION)
            newFileName = filePath.Remove(index, LOG_EXTENSION.Length).Insert(index, "_" & fileNumber & LOG_EXTENSION)
            If (Not System.IO.File.Exists(newFileName)) Then
                Exit Do
            End If
        Loop
        System.IO.File.Move(filePath, newFileName)
    End Sub

    ''' <summary>
    ''' The folder is created once and cached. CreateDirectory does nothing if the folder
    ''' already exists.
    ''' </summary>
    Private Shared ReadOnly Property FolderName() As String
        Get
            If Not String.IsNullOrEmpty(_folderName) Then
                Return _folderName
            End If
            Dim newFolder As String = Path.Combine(Path.Combine(AnalyticsEnvironment.ServerPath, "Logs"), "Galtarix Analytics")
            Directory.CreateDirectory(newFolder)
            _folderName = newFolder
            Return newFolder
        End Get
    End Property

    Private Shared ReadOnly Property FileName() As String
        Get
            ' The name embeds the station, the process id and a two-digit year and month.
            ' Month 3 of a year ending in 07 gives "0703", so each month starts a new file.
            Dim currentTime As Date = Date.Now
            ' Zero marks the id as not read yet; it is then cached for the life of the
            ' process.
            If _procID = 0 Then
                _procID = Process.GetCurrentProcess().Id
            End If
            Return String.Format(AnalyticsEnvironment.StationID & "_" & _procID & "_{0:d2}{1:d2}.txt", currentTime.Year Mod 100, currentTime.Month)
        End Get
    End Property
End Class
