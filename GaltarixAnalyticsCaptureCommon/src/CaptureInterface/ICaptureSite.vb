' Identifies a capture site by its name and its GUID string.
Namespace CaptureInterface

    Public Interface ICaptureSite
        ReadOnly Property Name As String
        ReadOnly Property SiteGUID As String
    End Interface
End Namespace
