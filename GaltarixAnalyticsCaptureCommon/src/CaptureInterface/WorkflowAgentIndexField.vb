' Wraps one index field definition element and works out, once and lazily, whether the field is
' selected, using the field's own custom storage string under AdminIndexField.SELECT_KEY.
Imports Galtarix.Analytics.Capture.Common.CaptureInterface.Wrapper

Namespace CaptureInterface
<CLSCompliant(False)> _
Public Class WorkflowAgentIndexField
    Implements IWorkflowAgentField

    Private _indexFieldDefElement As IACDataElement2
    Private _name As String
    Private _selected As Nullable(Of Boolean)

    Public Sub New(ByVal indexFieldDefElement As IACDataElement2)
        _indexFieldDefElement = indexFieldDefElement
        _name = indexFieldDefElement.Item("Name")
    End Sub

    Public ReadOnly Property Name() As String Implements IWorkflowAgentField.Name
        Get
            Return _name
        End Get
    End Property

    Public ReadOnly Property Selected() As Nullable(Of Boolean) Implements IWorkflowAgentField.Selected
        Get
            If _selected Is Nothing Then
                Dim strCSS As IACDataElement2
                Dim value As String = Nothing
                Dim cssKey As String = AdminIndexField.SELECT_KEY
                strCSS = _indexFieldDefElement.FindChildElementByName("IndexFieldCustomStorageStrings").FindChildElementByAttribute("IndexFieldCustomStorageString", "Name", cssKey)
                If Not strCSS Is Nothing Then
                    value = strCSS.Item("Value")
                End If
                ' A missing string or an empty value counts as selected.
                If String.IsNullOrEmpty(value) Then
                    value = "true"
                End If
                ' CBool accepts "true" or "false" in any case, and numeric text where "0" gives
                ' False and "1" gives True; other text such as "yes" throws InvalidCastException,
                ' unlike the batch field check.
                _selected = CBool(value)
            End If
            Return _selected
        End Get
    End Property

End Class
End Namespace
