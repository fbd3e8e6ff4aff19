' Batch class as a workflow step sees it: custom storage strings, batch fields keyed by name,
' folder classes looked up by name, and form types reached through the default indexer, as in
' batchClass(name).
Namespace CaptureInterface

    Public Interface IWorkflowAgentBatchClass
        ReadOnly Property CustomStorageStrings As IEnumerable(Of ICustomStorageString)
        Function GetDocumentClassName(formType As String) As String
        ReadOnly Property BatchFields As Dictionary(Of String, IWorkflowAgentField)
        ReadOnly Property GetFolderClass(folderClassName As String) As IWorkflowAgentFolderClass
        ''' <summary>
        ''' Default property, so batchClass(formTypeName) gives the form type.
        ''' </summary>
        Default ReadOnly Property GetFormType(formTypeName As String) As IFormtype
    End Interface
End Namespace
