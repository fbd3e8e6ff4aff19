' Describes a document class by its name and its list of index fields.
Namespace CaptureInterface

    Public Interface IAdminDocumentClass
        ReadOnly Property Name As String
        ReadOnly Property IndexFields As List(Of IAdminField)
        
    End Interface
End Namespace
