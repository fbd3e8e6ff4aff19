' Wraps the configuration record with a typed view. Username and Password are stored encrypted
' with an Encryption built from the record's salt, and are decrypted on read. Read loads from the
' configuration file and remembers its last write time; Refresh reloads only when that time has
' changed; Write saves the record and its salt. Deserialize builds an instance from an XML string
' with no write time. Callers therefore reach settings through this class rather than the raw
' record.
Imports System
Imports System.Collections.Generic
Imports System.Xml.Serialization
Imports Galtarix.Analytics.Capture.Setup

<System.Runtime.Serialization.DataContract>
Public Class GaltarixAnalyticsForCaptureConfig

    Private _encryptor As Encryption
    Private _data As GaltarixAnalyticsForCaptureConfigData

    Private Sub New(data As GaltarixAnalyticsForCaptureConfigData)
        _data = data
        ' The encryptor depends on the salt, so it must be rebuilt whenever _data is replaced;
        ' Refresh does this.
        _encryptor = New Encryption(_data.Salt)
    End Sub

    Private _lastWriteTime As DateTime

    Private Sub New(data As GaltarixAnalyticsForCaptureConfigData, lastWriteTime As DateTime)
        Me.New(data)
        _lastWriteTime = lastWriteTime
    End Sub

    Public Property Url() As String
        Get
            Return _data.Url
        End Get
        Set
            _data.Url = value
        End Set
    End Property

    Public ReadOnly Property WebServiceUri() As Uri
        Get
            Return New Uri(New Uri(_data.Url), _data.ServicePath)
        End Get
    End Property

    Public Property Username() As String
        Get
            ' Decrypts on every read, so the plain value is never kept in _data.
            Return _encryptor.Decrypt(_data.Username)
        End Get
        Set
            ' Encrypts with the current encryptor; Write later persists the matching salt.
            _data.Username = _encryptor.Encrypt(value)
        End Set
    End Property

    Public Property Password() As String
        Get
            Return _encryptor.Decrypt(_data.Password)
        End Get
        Set
            _data.Password = _encryptor.Encrypt(value)
        End Set
    End Property

    Public ReadOnly Property MaxRetriesFileContention() As Integer
        Get
            Return _data.MaxRetriesFileContention
        End Get
    End Property

    Public ReadOnly Property MaxRetriesWebService() As Integer
        Get
            Return _data.MaxRetriesWebService
        End Get
    End Property

    Public ReadOnly Property RetryAllModules() As Boolean
        Get
            Return _data.RetryAllModules
        End Get
    End Property

    Public ReadOnly Property RetrySecondsWebService() As Long
        Get
            Return _data.RetrySecondsWebService
        End Get
    End Property

    Public ReadOnly Property RetrySecondsFileSystem() As Long
        Get
            Return _data.RetrySecondsFileSystem
        End Get
    End Property

    Public ReadOnly Property RequestTimeoutSeconds() As Long
        Get
            Return _data.RequestTimeoutSeconds
        End Get
    End Property

    Public ReadOnly Property KeepAliveEnabled() As Boolean
        Get
            Return _data.KeepAliveEnabled
        End Get
    End Property

    Public ReadOnly Property DebugLogging() As Boolean
        Get
            Return _data.DebugLogging
        End Get
    End Property

    ''' <summary>
    ''' Returns the record's own list object, so changes made through it change the configuration.
    ''' </summary>
    Public ReadOnly Property IgnoreFieldValues() As List(Of String)
        Get
            Return _data.IgnoreFieldValues
        End Get
    End Property

    Public ReadOnly Property DisableWFA() As Boolean
        Get
            Return _data.DisableWFA
        End Get
    End Property

    Public ReadOnly Property MaxLogFileSizeMB() As Integer
        Get
            Return _data.MaxLogFileSizeMB
        End Get
    End Property

    Public Property DisableSendingFromRemoteSite() As Boolean
        Get
            Return _data.DisableSendingFromRemoteSite
        End Get
        Set
            _data.DisableSendingFromRemoteSite = value
        End Set
    End Property

    Public Property SendBatchToQCOnError() As Boolean
        Get
            Return _data.SendBatchToQCOnError
        End Get
        Set
            _data.SendBatchToQCOnError = value
        End Set
    End Property

    Public Property AlwaysSendBatchToQCOnError() As Boolean
        Get
            Return _data.AlwaysSendBatchToQCOnError
        End Get
        Set
            _data.AlwaysSendBatchToQCOnError = value
        End Set
    End Property

    Public ReadOnly Property ExcludedFieldNames() As List(Of String)
        Get
            Return _data.ExcludedFieldNames
        End Get
    End Property


    Public Property SecureFieldNames() As SecureFieldNameList(Of String)
        Get
            Return _data.SecureFieldNames
        End Get
        Set
            _data.SecureFieldNames = value
        End Set
    End Property

    Public Shared Function Read() As GaltarixAnalyticsForCaptureConfig
        Dim data As GaltarixAnalyticsForCaptureConfigData = Configure.Read()
        Dim dt As DateTime = Configure.LastWriteTime
        ' The write time is read after the data and kept for Refresh to compare.
        Return New GaltarixAnalyticsForCaptureConfig(data, dt)
    End Function

    Public Shared Function Deserialize(xmlString As String) As GaltarixAnalyticsForCaptureConfig
        Dim data As GaltarixAnalyticsForCaptureConfigData = Configure.Deserialize(xmlString)
        ' No write time is given here, so it stays at DateTime's default, and Refresh reloads
        ' unless the file's time matches that default.
        Return New GaltarixAnalyticsForCaptureConfig(data)
    End Function

    Public Sub Write()
        ' The salt is copied from the encryptor before saving so the stored credentials can be
        ' decrypted with the stored salt.
        _data.Salt = _encryptor.Salt
        Configure.Write(_data)
    End Sub

    Public Function Serialize() As String
        Return Configure.Serialize(_data)
    End Function

    Public Sub Refresh()
        ' Equal write times mean the file is unchanged, so the loaded data and encryptor are kept.
        If _lastWriteTime = Configure.LastWriteTime Then
            Exit Sub
        End If
        _data = Configure.Read()
        ' The salt may have changed with the new data, so the encryptor is rebuilt before the
        ' credentials are read again.
        _encryptor = New Encryption(_data.Salt)
        _lastWriteTime = Configure.LastWriteTime
    End Sub

End Class
