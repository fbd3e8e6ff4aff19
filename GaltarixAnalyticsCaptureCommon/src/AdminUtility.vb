''' <summary>
''' Forwards publish messages to a shared handle, which must be assigned before AddPublishMessage is
''' called or the call throws NullReferenceException.
''' </summary>
Public Class AdminUtility
    Public Shared AdminUtilityHandle As Galtarix.Analytics.Capture.Common.IAdminUtilityHandle
    Public Shared Function AddPublishMessage(ByRef argument As Object, ByVal message As String) As Object
        Return AdminUtilityHandle.AddPublishMessage(argument, message)
    End Function
End Class
