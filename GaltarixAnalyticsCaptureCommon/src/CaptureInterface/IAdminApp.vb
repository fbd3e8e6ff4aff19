' Admin host contract that exposes the active batch class and adds menu entries.
Namespace CaptureInterface

    Public Interface IAdminApp

        ReadOnly Property ActiveBatchClass As IAdminBatchClass

        Sub AddMenu(eventText As String, menuText As String, menuLocation As String, Optional ByRef menuBarText As String = "")

    End Interface
End Namespace
