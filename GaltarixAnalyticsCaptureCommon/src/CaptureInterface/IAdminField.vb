' Admin-side field with a name, a type name and a settable selection flag.
Namespace CaptureInterface

    Public Interface IAdminField
        ReadOnly Property Name As String
        Property Selected As Boolean
        ReadOnly Property FieldTypeName As String
        
    End Interface
End Namespace
