' Lets the user choose which fields of a batch class, its document classes and its folder classes
' are selected. The constructor builds a tree of those classes. Picking a node fills the grid with
' that class's fields. Check changes in the grid are kept in a dictionary keyed by field, so edits
' survive moving between nodes. Nothing reaches the fields until the form closes: OK writes every
' cached value back to each field's Selected, while closing any other way after edits asks whether
' to save first.
Imports Galtarix.Analytics.Capture.Common.CaptureInterface


Public Class ConfigFields

    Private _iAdminBatchClass As IAdminBatchClass
    Private _adminFields As List(Of IAdminField) = Nothing
    Private _isOkClicked As Boolean
    ''' <summary>
    ''' Holds the pending check state of every field shown so far. Save copies all of it back, so
    ''' fields that were visited but not changed are rewritten with their own values.
    ''' </summary>
    Private _fieldValueDictionary As New Dictionary(Of IAdminField, Boolean)
    ''' <summary>
    ''' Set by any grid value change after loading, including changes made by the check buttons. It
    ''' only decides whether a close without OK prompts.
    ''' </summary>
    Private _dirty As Boolean

    Public Sub New(ByVal iAdminBatchClass As IAdminBatchClass)
        InitializeComponent()

        _iAdminBatchClass = iAdminBatchClass
        ' Image indices 1, 2 and 3 mark batch, document and folder nodes. Each node's Tag holds
        ' its class object, which AfterSelect reads to pick the field list.
        Dim batchClassNode As New TreeNode(iAdminBatchClass.Name, 1, 1)
        batchClassNode.Expand()
        batchClassNode.Tag = iAdminBatchClass
        For Each iadminDocumentClass As IAdminDocumentClass In iAdminBatchClass.DocumentClasses
            Dim docClassNode As New TreeNode(iadminDocumentClass.Name, 2, 2)
            docClassNode.Tag = iadminDocumentClass
            batchClassNode.Nodes.Add(docClassNode)
        Next
        For Each iadminFolderClass As IAdminFolderClass In iAdminBatchClass.FolderClasses
            Dim folderClassNode As New TreeNode(iadminFolderClass.Name, 3, 3)
            folderClassNode.Tag = iadminFolderClass
            batchClassNode.Nodes.Add(folderClassNode)
        Next
        BatchClassTreeView.Nodes.Add(batchClassNode)
    End Sub

    Private Sub BatchClassTreeView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles BatchClassTreeView.AfterSelect
        Dim batchOrDocClass As Object
        Dim node As TreeNode = BatchClassTreeView.SelectedNode

        batchOrDocClass = node.Tag
        ' If the Tag matches none of the three types, the previous field list is kept and shown
        ' again.
        If (TypeOf (batchOrDocClass) Is AdminBatchClass) Then
            _adminFields = CType(batchOrDocClass, IAdminBatchClass).BatchFields
        ElseIf (TypeOf (batchOrDocClass) Is AdminDocumentClass) Then
            _adminFields = CType(batchOrDocClass, IAdminDocumentClass).IndexFields
        ElseIf (TypeOf (batchOrDocClass) Is AdminFolderClass) Then
            _adminFields = CType(batchOrDocClass, IAdminFolderClass).FolderFields
        End If

        FieldDataGridView.Rows.Clear()
        ' Adding a row sets its cells, which some runtimes report as value changes: the rows are
        ' filled with the change handler off, so only the user's edits count.
        RemoveHandler FieldDataGridView.CellValueChanged, AddressOf FieldDataGridView_CellValueChanged
        For Each field As IAdminField In _adminFields
            Dim fieldName As String = field.Name
            Dim fieldValue As Boolean
            ' A field seen before shows its pending value, not its stored Selected, so switching
            ' from node A to node B and back keeps A's edits.
            If _fieldValueDictionary.ContainsKey(field) Then
                fieldValue = _fieldValueDictionary.Item(field)
            Else
                fieldValue = field.Selected
                _fieldValueDictionary.Add(field, fieldValue)
            End If
            Dim row = New Object() {fieldValue, fieldName}
            FieldDataGridView.Rows.Add(row)
        Next
        AddHandler FieldDataGridView.CellValueChanged, AddressOf FieldDataGridView_CellValueChanged
        FieldDataGridView.ClearSelection()
    End Sub

    ''' <summary>
    ''' Builds only the empty form: with no tree, no field list is ever loaded, and the change
    ''' handler does nothing because _adminFields stays Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub FieldDataGridView_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles FieldDataGridView.CellValueChanged
        Dim row As Integer = e.RowIndex
        Dim col As Integer = e.ColumnIndex
        If Not _adminFields Is Nothing Then
            ' Column 0 holds the check state and column 1 the name, matching the order of the row
            ' array built in AfterSelect.
            Dim fieldState = FieldDataGridView.Rows(row).Cells(0).Value
            Dim fieldName = CStr(FieldDataGridView.Rows(row).Cells(1).Value)
            Dim currentField = getFieldByName(fieldName)
            _fieldValueDictionary.Item(currentField) = CBool(fieldState)
            _dirty = True
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ok.Click
        _isOkClicked = True
        Me.Close()
    End Sub

    Private Sub Save()

        For Each adminField As IAdminField In _fieldValueDictionary.Keys
            Dim visible As Boolean = _fieldValueDictionary.Item(adminField)
            adminField.Selected = visible
        Next

    End Sub

    Private Sub ConfigFields_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If _isOkClicked Then
            _isOkClicked = False
            Save()
        ElseIf _dirty Then
            ' Choosing No lets the form close without saving. Cancel keeps the form open with its
            ' pending edits.
            Dim result As DialogResult = MessageBox.Show(My.Resources.SaveConfirm, My.Resources.ProductTitle, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If result = System.Windows.Forms.DialogResult.Yes Then
                Save()
            ElseIf result = System.Windows.Forms.DialogResult.Cancel Then
                e.Cancel = True
            End If
        End If

    End Sub

    Private Function getFieldByName(ByVal fieldName As String) As IAdminField

        For Each adminField As IAdminField In _adminFields
            ' The match is case-sensitive and returns the first field with that name, so duplicate
            ' names in one list all map to the first field.
            If adminField.Name.Equals(fieldName) Then
                Return adminField
            End If
        Next
        Return Nothing
    End Function


#Region "Check All/None Buttons"
    Private Sub CheckAll(ByVal checked As Boolean)
        Dim rows As DataGridViewRowCollection = FieldDataGridView.Rows
        CheckRows(rows, checked)
    End Sub
    Private Sub CheckSelection(ByVal checked As Boolean)
        Dim rows As DataGridViewSelectedRowCollection = FieldDataGridView.SelectedRows
        CheckRows(rows, checked)
    End Sub
    ''' <summary>
    ''' Takes ICollection so that both the full row collection and the selected rows go through one
    ''' loop. Setting each cell raises CellValueChanged, which records the value and marks the form
    ''' dirty.
    ''' </summary>
    Private Sub CheckRows(ByVal rows As ICollection, ByVal checked As Boolean)
        For Each element As Object In rows
            Dim row As DataGridViewRow = CType(element, DataGridViewRow)
            Dim rowIndex As Integer = row.Index
            FieldDataGridView.Item(0, rowIndex).Value = checked
        Next
        ' Refreshes the cell being edited so that it shows the value just written rather than its
        ' old edit.
        FieldDataGridView.RefreshEdit()
    End Sub

    Private Sub SelectBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectBtn.Click
        ' Acts only on highlighted rows. After a node is picked, none are selected until the user
        ' selects some.
        CheckSelection(True)
    End Sub

    Private Sub ClearBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearBtn.Click
        CheckSelection(False)
    End Sub
    Private Sub SelectAllBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllBtn.Click
        CheckAll(True)
    End Sub

    Private Sub ClearAllBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAllBtn.Click
        CheckAll(False)
    End Sub

#End Region

End Class
