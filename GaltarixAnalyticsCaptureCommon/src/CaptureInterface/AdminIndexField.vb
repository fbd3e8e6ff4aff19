' Wraps a late-bound index field object as an IAdminField. Unlike AdminBatchField, it stores
' settings in the index field's own custom storage strings under the bare setting name.
Namespace CaptureInterface
<CLSCompliant(False)>
Public Class AdminIndexField
    Implements IAdminField

    Private _kcIndexField As Object

    ' used to save Selected state
    Public Shared SELECT_KEY As String = "Galtarix.Analytic.Selected"

    Public Sub New(kcIndexField As Object)
        _kcIndexField = kcIndexField
    End Sub

    Public ReadOnly Property Name As String Implements IAdminField.Name
        Get
            Return _kcIndexField.Name
        End Get
    End Property

    Public Property CustomStorageString(name As String) As String
        Get
            Dim tempString As String
            ' Any exception from the lookup is swallowed and reads as an empty string.
            Try
                tempString = _kcIndexField.CustomStorageString(name)
            Catch ex As Exception
                tempString = ""
            End Try
            Return tempString
        End Get
        Set(value As String)
            _kcIndexField.CustomStorageString(name) = value
        End Set
    End Property

    Public Property Selected As Boolean Implements IAdminField.Selected
        Get
            Dim strSelected As String = CustomStorageString(SELECT_KEY)
            ' Missing or empty storage means selected, and the setter stores "True" or "False".
            If String.IsNullOrEmpty(strSelected) Then
                Return True
            Else
                Return Boolean.Parse(strSelected)
            End If
        End Get
        Set(value As Boolean)
            CustomStorageString(SELECT_KEY) = value
        End Set
    End Property

    Public ReadOnly Property FieldTypeName As String Implements IAdminField.FieldTypeName
        Get
            Return _kcIndexField.FieldType.Name
        End Get
    End Property
End Class
End Namespace
