' Holds a site's name and site GUID as immutable strings, fixed by the constructor and exposed
' through ICaptureSite. The GUID is kept as text and is not parsed or validated.
Namespace CaptureInterface
Public Class CaptureSite
    Implements ICaptureSite
    Private ReadOnly _name As String
    Private ReadOnly _siteGuid As String

    Public Sub New(name As String, siteGuid As String)
        _name = name
        _siteGuid = siteGuid
    End Sub

    Public ReadOnly Property Name As String Implements ICaptureSite.Name
        Get
            Return _name
        End Get
    End Property

    Public ReadOnly Property SiteGUID As String Implements ICaptureSite.SiteGUID
        Get
            Return _siteGuid
        End Get
    End Property
End Class
End Namespace
