' Exposes an SDK element collection as a List of wrapped elements, built once in the constructor
' by wrapping each SDK element in order.
Imports Galtarix.Analytics.Capture.Common
Imports Galtarix.Capture.SDK.Data

<CLSCompliant(False)>
Public Class ACDataElementCollection2
    Inherits List(Of Galtarix.Analytics.Capture.Common.CaptureInterface.Wrapper.IACDataElement2)
    Implements Galtarix.Analytics.Capture.Common.CaptureInterface.Wrapper.IACDataElementCollection2

    Private _acDataElementCollection As IACDataElementCollection

    Public Sub New(ByVal acDataElementCollection As Galtarix.Capture.SDK.Data.IACDataElementCollection)
        _acDataElementCollection = acDataElementCollection
        ' The list is a snapshot: later changes to the SDK collection do not appear here, and
        ' edits to the list do not reach the SDK.
        For Each element As IACDataElement In acDataElementCollection
            Me.Add(New ACDataElement2(element))
        Next
    End Sub
End Class
