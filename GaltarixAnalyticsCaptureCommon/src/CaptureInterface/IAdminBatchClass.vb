Namespace CaptureInterface

    ''' <summary>
    ''' Admin view of a batch class: its fields, document and folder classes, queues, and assigned
    ''' groups and users.
    ''' </summary>
    Public Interface IAdminBatchClass
        ReadOnly Property Name As String
        ReadOnly Property BatchFields As List(Of IAdminField)
        ReadOnly Property DocumentClasses As List(Of IAdminDocumentClass)
        ReadOnly Property FolderClasses As List(Of IAdminFolderClass)
        ReadOnly Property Queues As List(Of String)
        ReadOnly Property AssignedGroups As List(Of String)
        ReadOnly Property AssignedUsers As List(Of String)
        Function IsInvokeWFAOnBatchDelete(uniqueId As String) As Boolean
        ''' <summary>
        ''' Default property, so batchClass("name") reads or writes a batch class custom storage string.
        ''' </summary>
        Default Property CustomStorageString(name As String) As String
    End Interface
End Namespace
