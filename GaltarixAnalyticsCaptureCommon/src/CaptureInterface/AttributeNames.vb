' Collects string constants that hold attribute names, so code that reads or writes these
' attributes can share one spelling instead of repeating literals.
Namespace CaptureInterface
Public Class AttributeNames
    ''' <summary>
    ''' The first five constants declare no type, and each takes String from its literal value.
    ''' </summary>
    Public Const NameAttribute = "Name"
    Public Const ExternalBatchIdAttribute = "ExternalBatchID"
    Public Const BatchGuid = "BatchGUID"
    Public Const BatchClassName = "BatchClassName"
    Public Const CreationTimeZone = "CreationTimeZone"
    ''' <summary>
    ''' Values keep their own casing, and constant names do not always match it: BatchGuid holds
    ''' "BatchGUID" and ExternalBatchIdAttribute holds "ExternalBatchID".
    ''' </summary>
    Public Const CreationDateTime As String = "CreationDateTime"
    Public Const BatchReferenceId As String = "BatchReferenceID"
    Public Const Priority As String = "Priority"
    Public Const UserId As String = "UserID"
    Public Const StationId As String = "StationID"
    Public Const StartDateTime As String = "StartDateTime"
    Public Const EndDateTime As String = "EndDateTime"
    Public Const ModuleId As String = "ModuleID"
    Public Const ValueAttribute As String = "Value"
    ''' <summary>
    ''' Several constant names differ from their values: PageId holds "ImageID", DocumentGuid holds
    ''' "BatchDocGUID", and QCLaterDigitalSignature holds "QC_LaterDigitalSignature". Search by
    ''' value when matching data.
    ''' </summary>
    Public Const PageId As String = "ImageID"
    Public Const PageGuid As String = "PageGUID"
    Public Const QCLaterDigitalSignature As String = "QC_LaterDigitalSignature"
    Public Const Rejected As String = "Rejected"
    Public Const Note As String = "Note"
    Public Const ProcessingTime As String = "ProcessingTime"
    Public Const ImageFile As String = "ImageFile"
    Public Const DocumentGuid As String = "BatchDocGUID"
    Public Const UniqueId As String = "UniqueID"
    Public Const FormTypeName As String = "FormTypeName"
    Public Const RowNumber As String = "RowNumber"
    Public Const Confidence As String = "Confidence"
    Public Const FolderClassName As String = "FolderClassName"
    Public Const ValueChanged As String = "ValueChanged"
    Public Const UserChanged As String = "UserChanged"
    Public Const ValidChanged As String = "ValidChanged"
    Public Const Valid As String = "Valid"
    Public Const RecognitionProfileName As String = "RecognitionProfileName"
    Public Const IndexFieldDefinitionName As String = "IndexFieldDefinitionName"
    Public Const IndexZoneConfidence As String = "IndexZoneConfidence"
    Public Const RegistrationConfidence As String = "RegistrationConfidence"
End Class
End Namespace
