' Identifies a capture module by its display name and string id.
Namespace CaptureInterface

    Public Interface ICaptureModule
        ReadOnly Property Name As String
        ReadOnly Property Id As String
    End Interface

End Namespace
