''' <summary>
''' Adds a publish message, taking the argument by reference and returning an object.
''' </summary>
Public Interface IAdminUtilityHandle

    Function AddPublishMessage(ByRef argument As Object, ByVal message As String) As Object
End Interface
