' Workflow state wrapper that exposes only its name.
Namespace CaptureInterface.Wrapper

    Public Interface IState2
        ReadOnly Property Name As String
    End Interface
End Namespace
