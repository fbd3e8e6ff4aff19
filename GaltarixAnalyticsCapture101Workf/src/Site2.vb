' Adapts an SDK workflow site to the wrapper interface and exposes its name and GUID.
Imports Galtarix.Analytics.Capture.Common

<CLSCompliant(False)>
Public Class Site2
    Implements CaptureInterface.Wrapper.ISite2

    Private _acWorkflowSite As Galtarix.Capture.SDK.Workflow.IACWorkflowSite

    Public Sub New(ByVal acWorkflowSite As Galtarix.Capture.SDK.Workflow.IACWorkflowSite)
        _acWorkflowSite = acWorkflowSite
    End Sub

    Public ReadOnly Property Name As String Implements CaptureInterface.Wrapper.ISite2.Name
        Get
            ' ACWorkflowData2 wraps whatever the SDK returns, which may be Nothing. In that case
            ' both properties give Nothing instead of throwing.
            If (_acWorkflowSite Is Nothing) Then Return Nothing
            Return _acWorkflowSite.Name
        End Get
    End Property

    Public ReadOnly Property SiteGUID As String Implements CaptureInterface.Wrapper.ISite2.SiteGUID
        Get
            If (_acWorkflowSite Is Nothing) Then Return Nothing
            Return _acWorkflowSite.SiteGUID
        End Get
    End Property
End Class
