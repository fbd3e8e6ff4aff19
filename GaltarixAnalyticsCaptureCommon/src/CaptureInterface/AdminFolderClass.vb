' Wraps a late-bound folder class object and exposes its index fields as a lazily built list of
' AdminIndexField wrappers.
Namespace CaptureInterface
<CLSCompliant(False)>
Public Class AdminFolderClass
    Implements IAdminFolderClass

    Private _kcFolderClass As Object
    Private _folderFields As List(Of IAdminField)

    Public Sub New(kcFolderClass As Object)
        _kcFolderClass = kcFolderClass
    End Sub

    Public ReadOnly Property Name As String Implements IAdminFolderClass.Name
        Get
            Return _kcFolderClass.Name
        End Get
    End Property

    Public ReadOnly Property FolderFields As List(Of IAdminField) Implements IAdminFolderClass.FolderFields
        Get
            ' The list is built on the first read and then cached, so later changes to the
            ' underlying index fields are not seen.
            If _folderFields Is Nothing Then
                _folderFields = New List(Of IAdminField)
                Dim kcFolderFields = _kcFolderClass.IndexFields
                ' The underlying collection is read from index 1 through Count, and a Count of
                ' zero leaves the list empty.
                For index As Integer = 1 To kcFolderFields.Count
                    Dim kcFolderField = kcFolderFields.Item(index)
                    _folderFields.Add(New AdminIndexField(kcFolderField))
                Next

            End If
            Return _folderFields
        End Get
    End Property
End Class
End Namespace
