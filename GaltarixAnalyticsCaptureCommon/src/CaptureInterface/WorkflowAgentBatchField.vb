' Wraps one batch field definition and decides, once and lazily, whether the field is selected, by
' looking up a custom storage string on the owning batch class element.
Imports Galtarix.Analytics.Capture.Common.CaptureInterface.Wrapper

Namespace CaptureInterface
<CLSCompliant(False)> _
Public Class WorkflowAgentBatchField
    Implements IWorkflowAgentField

    Private _batchFieldElement As IACDataElement2
    Private _batchClassElement As IACDataElement2
    Private _name As String
    Private _selected As Nullable(Of Boolean)

    Public Sub New(ByVal batchFieldElement As IACDataElement2, _
                   ByVal batchClassElement As IACDataElement2)

        _batchFieldElement = batchFieldElement
        _batchClassElement = batchClassElement
        _name = batchFieldElement.Item("Name")
    End Sub

    Public ReadOnly Property Name() As String Implements IWorkflowAgentField.Name
        Get
            Return _name
        End Get
    End Property

    Public ReadOnly Property Selected() As Nullable(Of Boolean) Implements IWorkflowAgentField.Selected
        Get
            ' The result is cached in _selected after the first read, so later changes to the
            ' custom storage string are not seen by this instance.
            If _selected Is Nothing Then
                Dim sel As String = AdminBatchField.GetCssKey(Name, AdminIndexField.SELECT_KEY)
                Dim strCSS As IACDataElement2
                Dim value As String = Nothing
                strCSS = _batchClassElement.FindChildElementByName("BatchClassCustomStorageStrings").FindChildElementByAttribute("BatchClassCustomStorageString", "Name", sel)
                If Not strCSS Is Nothing Then
                    value = strCSS.Item("Value")
                End If
                ' A missing string or an empty value counts as selected; otherwise only "1" or
                ' "true" in any letter case gives True, so "0", "false" or "yes" all give False.
                If String.IsNullOrEmpty(value) Then
                    value = "true"
                Else
                    If value = "1" OrElse value.ToLower = "true" Then
                        value = "true"
                    End If
                End If
                _selected = (value = "true")
            End If
            Return _selected
        End Get
    End Property

End Class
End Namespace
