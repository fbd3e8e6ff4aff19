' Adapts an SDK workflow state to the wrapper interface and exposes its name.
Imports Galtarix.Analytics.Capture.Common

<CLSCompliant(False)>
Public Class State2
    Implements CaptureInterface.Wrapper.IState2

    Private _acWorkflowState As Galtarix.Capture.SDK.Workflow.IACWorkflowState

    Public Sub New(ByVal acWorkflowState As Galtarix.Capture.SDK.Workflow.IACWorkflowState)

        _acWorkflowState = acWorkflowState

    End Sub

    Public ReadOnly Property Name As String Implements CaptureInterface.Wrapper.IState2.Name
        Get
            ' A state wrapped over Nothing gives Nothing here instead of throwing.
            If (_acWorkflowState Is Nothing) Then Return Nothing
            Return _acWorkflowState.Name
        End Get
    End Property
End Class
