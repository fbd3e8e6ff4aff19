' Wraps a late-bound batch field object as an IAdminField and reads its name and type name from
' that object. Per-field settings are not kept on the field itself. They live in the owning batch
' class's custom storage strings, under a key that joins the field name and the setting name, so
' the batch class passed in must be the one that owns the field. Selected is read and written
' through that storage.
Namespace CaptureInterface
<CLSCompliant(False)>
Public Class AdminBatchField
    Implements IAdminField

    ''' <summary>
    ''' Typed as Object, so Name and FieldType are resolved at run time.
    ''' </summary>
    Private _kcBatchField As Object
    Private _batchClass As IAdminBatchClass

    Public Sub New(kcBatchField As Object, batchClass As IAdminBatchClass)
        _kcBatchField = kcBatchField
        _batchClass = batchClass
    End Sub

    Public ReadOnly Property Name As String Implements IAdminField.Name
        Get
            Return _kcBatchField.Name
        End Get
    End Property

    ''' <summary>
    ''' The key is the field name, a space, then the storage name. For example, "Amount" and
    ''' "Galtarix.Analytic.Selected" give "Amount Galtarix.Analytic.Selected".
    ''' </summary>
    Public Shared Function GetCssKey(fieldName As String, name As String) As String
        Dim strCssKey As String = fieldName
        strCssKey &= " "
        strCssKey &= name
        Return strCssKey
    End Function

    Public Property CustomStorageString(name As String) As String
        Get
            Dim strCssKey As String = GetCssKey(Me.Name, name)

            Dim tempString As String
            ' Any exception from the batch class lookup is swallowed and reads as an empty string,
            ' but the setter below does not catch.
            Try
                tempString = _batchClass.CustomStorageString(strCssKey)
            Catch ex As Exception
                tempString = ""
            End Try
            Return tempString
        End Get
        Set(value As String)
            Dim strCssKey As String = GetCssKey(Me.Name, name)
            _batchClass.CustomStorageString(strCssKey) = value
        End Set
    End Property

    Public Property Selected As Boolean Implements IAdminField.Selected
        Get
            Dim strSelected As String = CustomStorageString(AdminIndexField.SELECT_KEY)
            ' A field that was never marked reads as selected. Stored text other than True or
            ' False, in any case, makes Boolean.Parse throw.
            If String.IsNullOrEmpty(strSelected) Then
                Return True
            Else
                Return Boolean.Parse(strSelected)
            End If
        End Get
        Set(value As Boolean)
            ' The Boolean is converted to the text "True" or "False", which the getter parses
            ' back.
            CustomStorageString(AdminIndexField.SELECT_KEY) = value
        End Set
    End Property

    Public ReadOnly Property FieldTypeName As String Implements IAdminField.FieldTypeName
        Get
            Return _kcBatchField.FieldType.Name
        End Get
    End Property
End Class
End Namespace
