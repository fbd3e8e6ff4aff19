' Folder class with its name and its index fields keyed by name.
Namespace CaptureInterface

    Public Interface IWorkflowAgentFolderClass
        ReadOnly Property Name As String
        ReadOnly Property IndexFields As Dictionary(Of String, IWorkflowAgentField)
    End Interface
End Namespace
