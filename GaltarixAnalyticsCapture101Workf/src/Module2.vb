' Adapts an SDK workflow module to the wrapper interface and exposes its ID and name.
Imports Galtarix.Analytics.Capture.Common

<CLSCompliant(False)>
Public Class Module2
    Implements CaptureInterface.Wrapper.IModule2

    Private _acWorkflowModule As Galtarix.Capture.SDK.Workflow.IACWorkflowModule

    Public Sub New(ByVal acWorkflowModule As Galtarix.Capture.SDK.Workflow.IACWorkflowModule)
        _acWorkflowModule = acWorkflowModule
    End Sub

    Public ReadOnly Property ID As String Implements CaptureInterface.Wrapper.IModule2.ID
        Get
            ' ACWorkflowData2 wraps whatever the SDK returns, which may be Nothing. In that case
            ' both properties give Nothing instead of throwing a null reference error.
            If (_acWorkflowModule Is Nothing) Then Return Nothing
            Return _acWorkflowModule.ID
        End Get
    End Property

    Public ReadOnly Property Name As String Implements CaptureInterface.Wrapper.IModule2.Name
        Get
            If (_acWorkflowModule Is Nothing) Then Return Nothing
            Return _acWorkflowModule.Name
        End Get
    End Property
End Class
