Imports Galtarix.Analytics.Capture.Common

''' <summary>
''' Created by the administration host for the setup of this workflow agent. It hands the host's
''' events to both setup classes, and collects the publish messages they add.
''' </summary>
<CLSCompliant(False)>
<System.Runtime.InteropServices.ProgId("GaltarixAnalytics.CaptureWFASetup")>
<System.Runtime.InteropServices.Guid("0C4E3D1B-7B9A-4C56-9F0E-2A6D8B1E4F37")>
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDispatch)>
Public Class EventSenderWorkflowAgentSetup
    Implements IAdminUtilityHandle

    Private _generalSetup As WorkflowAgentGeneralSetup
    Private _batchClassSetup As WorkflowAgentBatchClassSetup

    ''' <summary>
    ''' Takes the host's admin application object and registers this agent's menu entries.
    ''' </summary>
    Public Sub Initialize(ByVal adminApplication As Object)
        Dim adminApp As New CaptureInterface.AdminApp(adminApplication)
        _generalSetup = New WorkflowAgentGeneralSetup(adminApp)
        _batchClassSetup = New WorkflowAgentBatchClassSetup(adminApp)
        adminApp.AddMenu("Configure Galtarix Analytics for Capture", "Configure Galtarix Analytics for Capture", "BatchClass")
        AdminUtility.AdminUtilityHandle = Me
    End Sub

    Public Function ActionEvent(ByVal actionNumber As Integer, ByRef argument As Object, ByRef cancel As Integer) As Integer
        _generalSetup.ActionEvent(actionNumber, argument, cancel, Nothing)
        Return _batchClassSetup.ActionEvent(actionNumber, argument, cancel)
    End Function

    ''' <summary>
    ''' The host passes its publish messages as an array of strings; the message is added to them.
    ''' </summary>
    Public Function AddPublishMessage(ByRef argument As Object, ByVal message As String) As Object Implements IAdminUtilityHandle.AddPublishMessage
        Dim messages As New List(Of String)
        If argument IsNot Nothing Then
            messages.AddRange(CType(argument, String()))
        End If
        messages.Add(message)
        argument = messages.ToArray()
        Return argument
    End Function
End Class
