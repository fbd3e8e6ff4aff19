' One history record of a batch: the user, station and module that handled it, and its start and
' end times as strings.
Namespace CaptureInterface

    Public Interface IBatchHistoryEntry
        ReadOnly Property UserId As String
        ReadOnly Property StationId As String
        ReadOnly Property StartDateTime As String
        ReadOnly Property EndDateTime As String
        ReadOnly Property ModuleId As String
    End Interface
End Namespace
