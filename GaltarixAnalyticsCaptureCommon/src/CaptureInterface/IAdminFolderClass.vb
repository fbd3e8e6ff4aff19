' Describes a folder class by its name and its list of folder fields.
Namespace CaptureInterface

    Public Interface IAdminFolderClass
        ReadOnly Property Name As String

        ReadOnly Property FolderFields As List(Of IAdminField)
    End Interface
End Namespace
