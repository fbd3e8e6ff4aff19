' Defines the persisted configuration record and its collection types for DataContractSerializer.
' The collection classes fix the XML element name of each item. OnDeserializing sets defaults for
' newer members both in the constructor and before deserialization, because the serializer runs
' neither constructors nor initializers. Members set only by an initializer, such as Url and
' MaxRetriesWebService, keep their default when missing from deserialized XML.
Imports Galtarix.Analytics.Capture.Common
Imports System
Imports System.Collections.Generic
Imports System.Runtime.Serialization

Namespace Global.Galtarix.Analytics.Capture.Setup

    <CollectionDataContractAttribute(ItemName:="IgnoreFieldValue")>
    Public Class IgnoreFieldValueList(Of T)
        Inherits List(Of T)
    End Class

    <CollectionDataContractAttribute(ItemName:="ExcludedFieldName")>
    Public Class ExcludedFieldNameList(Of T)
        Inherits List(Of T)
    End Class

    <CollectionDataContractAttribute(ItemName:="SecureFieldName")>
    Public Class SecureFieldNameList(Of T)
        Inherits List(Of T)
    End Class

    <DataContract>
    Public Class GaltarixAnalyticsForCaptureConfigData

        Public Sub New()
            ' Sharing the callback means a new object and a deserialized one start with the same
            ' values for the members it sets.
            OnDeserializing(Nothing)
        End Sub

        <DataMember>
        Public Property Url() As String = "http://localhost"
        <DataMember>
        Public Property ServicePath() As String = "GaltarixAnalyticsForCapture/eventListener.svc"
        ''' <summary>
        ''' Stored in XML under the element name "Reserved" instead of "Salt".
        ''' </summary>
        <DataMember(Name:="Reserved")>
        Public Property Salt() As String
        <DataMember>
        Public Property Username() As String
        <DataMember>
        Public Property Password() As String
        <DataMember>
        Public Property MaxRetriesFileContention() As Integer = 10
        <DataMember>
        Public Property MaxRetriesWebService() As Integer = 10
        <DataMember>
        Public RequestTimeoutSeconds As Long = 10
        <DataMember>
        Public DebugLogging As Boolean = False
        <DataMember>
        Public IgnoreFieldValues As IgnoreFieldValueList(Of String)
        <DataMember>
        Public DisableWFA As Boolean = False
        <DataMember>
        Public MaxLogFileSizeMB As Integer = 100

        <DataMember>
        Public DisableSendingFromRemoteSite As Boolean
        <DataMember>
        Public SendBatchToQCOnError As Boolean

        <DataMember>
        Public Property AlwaysSendBatchToQCOnError() As Boolean
        <DataMember>
        Public Property RetryAllModules() As Boolean
        <DataMember>
        Public Property RetrySecondsWebService() As Long
        <DataMember>
        Public Property RetrySecondsFileSystem() As Long
        <DataMember>
        Public Property KeepAliveEnabled() As Boolean

        <DataMember>
        Public ExcludedFieldNames As ExcludedFieldNameList(Of String)

        <DataMember>
        Public SecureFieldNames As SecureFieldNameList(Of String)

        ''' <summary>
        ''' Runs before member values are read, so any member present in the XML overrides these
        ''' values and any absent one keeps them.
        ''' </summary>
        <OnDeserializing>
        Public Sub OnDeserializing(context As StreamingContext)
            DisableSendingFromRemoteSite = False
            SendBatchToQCOnError = False
            AlwaysSendBatchToQCOnError = False
            RetryAllModules = False

            RetrySecondsWebService = 10
            RetrySecondsFileSystem = 10
            KeepAliveEnabled = True
            MaxLogFileSizeMB = 100

            SecureFieldNames = New SecureFieldNameList(Of String)()
        End Sub

    End Class

End Namespace
