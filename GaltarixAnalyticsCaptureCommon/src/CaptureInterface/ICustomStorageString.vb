' A named custom storage string whose value can be read or replaced.
Namespace CaptureInterface

    Public Interface ICustomStorageString
        ReadOnly Property Name As String
        Property Value As String
    End Interface

End Namespace
