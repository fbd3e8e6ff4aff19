Imports System.IO
Imports System.Runtime.Serialization
Imports System.Text
Imports System.Xml

Imports Galtarix.Analytics.Capture.Setup

Friend Class Configure

    ''' <summary>
    ''' Returns a new, default-constructed config when the file is absent, so a first run gets a
    ''' value rather than an exception; an existing but malformed file still throws from the
    ''' serializer.
    ''' </summary>
    Public Shared Function Read() As GaltarixAnalyticsForCaptureConfigData
        If Not File.Exists(ConfigFile) Then
            ' Return a default config
            Return New GaltarixAnalyticsForCaptureConfigData()
        End If
        ' FileShare.Read lets other readers open the file at the same time, while a concurrent
        ' writer is refused.
        Using stream As Stream = New FileStream(ConfigFile, FileMode.Open, FileAccess.Read, FileShare.Read)
            Return ReadFromStream(stream)
        End Using
    End Function

    Private Shared Function ReadFromStream(stream As Stream) As GaltarixAnalyticsForCaptureConfigData
        Using reader As XmlDictionaryReader = XmlDictionaryReader.CreateTextReader(stream, New XmlDictionaryReaderQuotas())
            Dim serializer As DataContractSerializer = New DataContractSerializer(GetType(GaltarixAnalyticsForCaptureConfigData))
            ' Passing True makes ReadObject check that the root element name and namespace match
            ' the data contract, so XML for another type is rejected.
            Return CType(serializer.ReadObject(reader, True), GaltarixAnalyticsForCaptureConfigData)
        End Using
    End Function

    Public Shared Function Deserialize(xmlString As String) As GaltarixAnalyticsForCaptureConfigData
        ' The string becomes UTF-8 bytes so the same stream-based reader handles both file and
        ' in-memory input.
        Using stream As Stream = New MemoryStream(Encoding.UTF8.GetBytes(xmlString))
            Return ReadFromStream(stream)
        End Using
    End Function

    Public Shared Sub Write(config As GaltarixAnalyticsForCaptureConfigData)
        ' FileMode.Create truncates any existing file, so the whole config is rewritten each time;
        ' the Config directory must already exist.
        Using stream As Stream = New FileStream(ConfigFile, FileMode.Create)
            WriteToStream(config, stream)
        End Using
    End Sub

    Public Shared Function Serialize(config As GaltarixAnalyticsForCaptureConfigData) As String
        Using stream As New MemoryStream()
            WriteToStream(config, stream)
            ' Writing leaves the position at the end; without this rewind ReadToEnd would return
            ' an empty string.
            stream.Position = 0
            Using reader As New StreamReader(stream)
                Return reader.ReadToEnd()
            End Using
        End Using
    End Function

    Private Shared Sub WriteToStream(config As GaltarixAnalyticsForCaptureConfigData, stream As Stream)
        Dim writerSettings As New XmlWriterSettings()
        writerSettings.Indent = True
        ' Disposing the writer at the end of this block flushes the XML into the stream, which
        ' Serialize needs before it rewinds; the stream itself stays open for the caller.
        Using writer As XmlWriter = XmlWriter.Create(stream, writerSettings)
            Dim serializer As New DataContractSerializer(GetType(GaltarixAnalyticsForCaptureConfigData))
            serializer.WriteObject(writer, config)
        End Using
    End Sub

    Private Shared ReadOnly Property ConfigFile() As String
        Get
            ' Resolves to ServerPath\Config\KA4CConfig.xml, the one path shared by Read, Write and
            ' LastWriteTime.
            Return Path.Combine(Path.Combine(AnalyticsEnvironment.ServerPath, "Config"), "KA4CConfig.xml")
        End Get
    End Property

    Public Shared ReadOnly Property LastWriteTime() As DateTime
        Get
            Return File.GetLastWriteTime(ConfigFile)
        End Get
    End Property
End Class
