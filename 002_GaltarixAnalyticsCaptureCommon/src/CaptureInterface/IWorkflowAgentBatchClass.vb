Namespace CaptureInterface

    Public Interface IWorkflowAgentBatchClass
        ReadOnly Property CustomStorageStrings As IEnumerable(Of ICustomStorageString)
        Function GetDocumentClassName(formType As String) As String
        ReadOnly Property BatchFields As Dictionary(Of String, IWorkflowAgentField)
        ''' <summary>
        ''' A read-only property with a parameter, so it is read as GetFolderClass(name).
        ''' </summary>
        ReadOnly Property GetFolderClass(folderClassName As String) As IWorkflowAgentFolderClass
    End Interface
End Namespace
