' Site wrapper that exposes its name and its GUID string.
Namespace CaptureInterface.Wrapper

	Public Interface ISite2
		ReadOnly Property Name As String
		ReadOnly Property SiteGUID As String
	End Interface
End Namespace
