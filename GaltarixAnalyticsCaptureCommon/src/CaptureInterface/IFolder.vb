' A folder exposes only the documents it holds, as an enumerable.
Imports Galtarix.Analytics.Capture.Common.Ixbedor.EventListener

Namespace CaptureInterface

    Public Interface IFolder
        ReadOnly Property Documents As IEnumerable(Of Document)
    End Interface
End Namespace
