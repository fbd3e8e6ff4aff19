' Read-only view of one batch: its identity, class name, creation data, priority and history
' entries, plus the pages, folders, documents and fields it holds. Times, ids and priority are all
' exposed as strings, so any caller that needs numbers or dates must parse them itself.
Imports Galtarix.Analytics.Capture.Common.Ixbedor.EventListener

Namespace CaptureInterface

    Public Interface IBatch
        ReadOnly Property Name As String
        ReadOnly Property ExternalBatchId As String
        ReadOnly Property BatchGuid As String
        ReadOnly Property BatchHistoryEntries As IEnumerable(Of IBatchHistoryEntry)
        ReadOnly Property BatchClassName As String
        ReadOnly Property CreationTimeZone As String
        ReadOnly Property CreationDateTime As String
        ReadOnly Property BatchReferenceId As String
        ReadOnly Property Priority As String
        ReadOnly Property Pages As IEnumerable(Of Page)
        ReadOnly Property Folders As IEnumerable(Of IFolder)
        ReadOnly Property Documents As IEnumerable(Of Document)
        ReadOnly Property ChangedFieldsOnly As Boolean
        ReadOnly Property Fields As IEnumerable(Of Field)
    End Interface
End Namespace
