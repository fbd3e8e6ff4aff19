' A form type links a classification result field and a document class to index field definitions
' keyed by name. GetValidByKCRecognition returns a nullable Boolean, so callers must handle a
' missing verdict.
Namespace CaptureInterface

    Public Interface IFormtype
        ReadOnly Property Name As String
        ReadOnly Property ClassificationResultIndexFieldName As String
        ReadOnly Property DocumentClassName As String
        ReadOnly Property IndexFieldDefinitions As Dictionary(Of String, IWorkflowAgentField)
        ReadOnly Property RegistrationConfidence As Integer
        Function GetValidByKCRecognition(confidence As Integer) As Boolean?
    End Interface
End Namespace
