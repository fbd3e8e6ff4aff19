' Field name with a nullable selection flag, unlike the admin field's plain Boolean.
Namespace CaptureInterface

    Public Interface IWorkflowAgentField
        ReadOnly Property Name As String
        ReadOnly Property Selected As Boolean?
    End Interface
End Namespace
