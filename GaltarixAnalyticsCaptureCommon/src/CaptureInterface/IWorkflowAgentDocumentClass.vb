' Document class for a workflow step, holding its list of form types.
Namespace CaptureInterface

    Public Interface IWorkflowAgentDocumentClass
        ReadOnly Property Formtypes As List(Of IFormtype)
    End Interface
End Namespace
