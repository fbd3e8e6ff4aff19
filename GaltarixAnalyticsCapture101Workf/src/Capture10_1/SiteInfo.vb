' Supplies the site identity through one shared instance, read once from the SDK's capture info
' when the type is initialised.
Imports Galtarix.Analytics.Capture.Common

Namespace Capture10_1
Partial Public Class SiteInfo
    Implements Galtarix.Analytics.Capture.Common.CaptureInterface.ISiteInfo

    ''' <summary>
    ''' Because the constructor is private, this field is the only instance, so the SDK is queried
    ''' once per application domain.
    ''' </summary>
    Public Shared Instance As Galtarix.Analytics.Capture.Common.CaptureInterface.ISiteInfo = New SiteInfo()

    ReadOnly _siteId As Integer
    ReadOnly _siteName As String
    ReadOnly _siteGuid As String

    Private Sub New()
        Dim fromSDK = New SDK.CaptureInfo.CaptureInfo()

        ' A site ID that is not a valid integer is stored as 0.
        If (Integer.TryParse(fromSDK.SiteID, _siteId) = False) Then
            _siteId = 0
        End If

        _siteName = fromSDK.SiteName

    End Sub

    Public Function SiteId() As Integer Implements CaptureInterface.ISiteInfo.SiteId
        Return _siteId
    End Function

    Public Function SiteName() As String Implements CaptureInterface.ISiteInfo.SiteName
        Return _siteName
    End Function

    Public Function SiteGUID() As String Implements CaptureInterface.ISiteInfo.SiteGUID
        Return _siteGuid
    End Function
End Class
End Namespace
