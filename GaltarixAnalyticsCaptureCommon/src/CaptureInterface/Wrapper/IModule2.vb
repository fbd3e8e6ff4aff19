' Module wrapper that exposes its id and name strings.
Namespace CaptureInterface.Wrapper

	Public Interface IModule2
		ReadOnly Property ID As String
		ReadOnly Property Name As String
	End Interface
End Namespace
