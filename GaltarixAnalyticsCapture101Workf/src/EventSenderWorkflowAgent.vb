' COM-registered workflow agent that Capture calls through ProcessWorkflow. It wraps the SDK
' workflow data in the common interfaces and hands it, with the shared site info, to the common
' WorkflowAgent. A config flag can turn it off. Errors are logged and then either swallowed or
' rethrown as SendBatchToQCException.
Imports Galtarix.Analytics.Capture.Common
Imports Galtarix.Capture.SDK.Workflow


<CLSCompliant(False)>
<System.Runtime.InteropServices.ProgId("GaltarixAnalytics.CaptureWFA")>
<System.Runtime.InteropServices.Guid("F7BEDBDF-03F8-4123-9958-C10281159995")>
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)>
Public Class EventSenderWorkflowAgent
    Implements IACWorkflowAgent

    Sub New()
        MyBase.New()

    End Sub

    Public Sub ProcessWorkflow(ByRef workflowData As IACWorkflowData) Implements IACWorkflowAgent.ProcessWorkflow

        Dim myWA As New Galtarix.Analytics.Capture.Common.WorkflowAgent

        Try
            ' This check sits inside the Try, so a failure while reading config is logged like any
            ' other error.
            If Galtarix.Analytics.Capture.Common.WorkflowAgent.ConfigFromFile.DisableWFA Then
                Return
            End If

            'Wrap the Galtarix Capture workflow in our interface
            myWA.ProcessWorkflow(New CaptureInterface.WorkflowData(New ACWorkflowData2(workflowData)), Capture10_1.SiteInfo.Instance)

        Catch ex As SendBatchToQCException
            ' Rethrown without logging or wrapping, so it reaches Capture unchanged.
            Throw ex
        Catch ex1 As Exception

            ' log the error
            Call myWA.LogError(ex1)

            ' A rethrow needs both settings True. Otherwise the error is only logged, and
            ' ProcessWorkflow returns normally.
            If (Galtarix.Analytics.Capture.Common.WorkflowAgent.ConfigFromFile.SendBatchToQCOnError = True) Then
                If Galtarix.Analytics.Capture.Common.WorkflowAgent.ConfigFromFile.AlwaysSendBatchToQCOnError = True Then
                    Throw New SendBatchToQCException("Error sending data: " + ex1.Message, ex1)
                End If
            End If
        End Try

    End Sub

End Class
