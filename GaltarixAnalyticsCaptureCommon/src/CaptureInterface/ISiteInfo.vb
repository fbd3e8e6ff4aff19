' Exposes site identity through methods: numeric id, name and GUID string.
Namespace CaptureInterface

    Public Interface ISiteInfo
        Function SiteId() As Integer
        Function SiteName() As String
        Function SiteGUID() As String
    End Interface
End Namespace
