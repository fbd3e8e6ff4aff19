<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfigFields
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConfigFields))
        Me.BatchClassTreeView = New System.Windows.Forms.TreeView()
        Me.BatchClassTree = New System.Windows.Forms.ImageList(Me.components)
        Me.FieldDataGridView = New System.Windows.Forms.DataGridView()
        Me.Ok = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ConfigSendingFieldsGroupBox = New System.Windows.Forms.GroupBox()
        Me.ClearAllBtn = New System.Windows.Forms.Button()
        Me.SelectAllBtn = New System.Windows.Forms.Button()
        Me.ClearBtn = New System.Windows.Forms.Button()
        Me.SelectBtn = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Column2 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.FieldDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ConfigSendingFieldsGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'BatchClassTreeView
        '
        Me.BatchClassTreeView.HideSelection = False
        Me.BatchClassTreeView.ImageIndex = 0
        Me.BatchClassTreeView.ImageList = Me.BatchClassTree
        Me.BatchClassTreeView.Location = New System.Drawing.Point(11, 40)
        Me.BatchClassTreeView.Name = "BatchClassTreeView"
        Me.BatchClassTreeView.SelectedImageIndex = 0
        Me.BatchClassTreeView.Size = New System.Drawing.Size(234, 360)
        Me.BatchClassTreeView.TabIndex = 0
        '
        'BatchClassTree
        '
        Me.BatchClassTree.ImageStream = CType(resources.GetObject("BatchClassTree.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.BatchClassTree.TransparentColor = System.Drawing.Color.Transparent
        Me.BatchClassTree.Images.SetKeyName(0, "BatchClassTree.bmp")
        Me.BatchClassTree.Images.SetKeyName(1, "BatchClass.bmp")
        Me.BatchClassTree.Images.SetKeyName(2, "DocumentClass.bmp")
        Me.BatchClassTree.Images.SetKeyName(3, "FolderClass.bmp")
        '
        'FieldDataGridView
        '
        Me.FieldDataGridView.AllowUserToAddRows = False
        Me.FieldDataGridView.AllowUserToDeleteRows = False
        Me.FieldDataGridView.AllowUserToResizeColumns = False
        Me.FieldDataGridView.AllowUserToResizeRows = False
        Me.FieldDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.FieldDataGridView.ColumnHeadersVisible = False
        Me.FieldDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column2, Me.Column1})
        Me.FieldDataGridView.Location = New System.Drawing.Point(259, 40)
        Me.FieldDataGridView.Name = "FieldDataGridView"
        Me.FieldDataGridView.RowHeadersVisible = False
        Me.FieldDataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.FieldDataGridView.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.FieldDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.FieldDataGridView.Size = New System.Drawing.Size(313, 360)
        Me.FieldDataGridView.TabIndex = 1
        '
        'Ok
        '
        Me.Ok.Location = New System.Drawing.Point(430, 455)
        Me.Ok.Name = "Ok"
        Me.Ok.Size = New System.Drawing.Size(75, 23)
        Me.Ok.TabIndex = 2
        Me.Ok.Text = "&OK"
        Me.Ok.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.Location = New System.Drawing.Point(511, 455)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(75, 23)
        Me.Cancel.TabIndex = 3
        Me.Cancel.Text = "Ca&ncel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'ConfigSendingFieldsGroupBox
        '
        Me.ConfigSendingFieldsGroupBox.Controls.Add(Me.ClearAllBtn)
        Me.ConfigSendingFieldsGroupBox.Controls.Add(Me.SelectAllBtn)
        Me.ConfigSendingFieldsGroupBox.Controls.Add(Me.ClearBtn)
        Me.ConfigSendingFieldsGroupBox.Controls.Add(Me.SelectBtn)
        Me.ConfigSendingFieldsGroupBox.Controls.Add(Me.Label2)
        Me.ConfigSendingFieldsGroupBox.Controls.Add(Me.Label1)
        Me.ConfigSendingFieldsGroupBox.Controls.Add(Me.BatchClassTreeView)
        Me.ConfigSendingFieldsGroupBox.Controls.Add(Me.FieldDataGridView)
        Me.ConfigSendingFieldsGroupBox.Location = New System.Drawing.Point(12, 12)
        Me.ConfigSendingFieldsGroupBox.Name = "ConfigSendingFieldsGroupBox"
        Me.ConfigSendingFieldsGroupBox.Size = New System.Drawing.Size(584, 437)
        Me.ConfigSendingFieldsGroupBox.TabIndex = 4
        Me.ConfigSendingFieldsGroupBox.TabStop = False
        Me.ConfigSendingFieldsGroupBox.Text = "Configure Sending Fields"
        '
        'ClearAllBtn
        '
        Me.ClearAllBtn.Location = New System.Drawing.Point(497, 406)
        Me.ClearAllBtn.Name = "ClearAllBtn"
        Me.ClearAllBtn.Size = New System.Drawing.Size(75, 23)
        Me.ClearAllBtn.TabIndex = 7
        Me.ClearAllBtn.Text = "Clea&r All"
        Me.ClearAllBtn.UseVisualStyleBackColor = True
        '
        'SelectAllBtn
        '
        Me.SelectAllBtn.Location = New System.Drawing.Point(416, 406)
        Me.SelectAllBtn.Name = "SelectAllBtn"
        Me.SelectAllBtn.Size = New System.Drawing.Size(75, 23)
        Me.SelectAllBtn.TabIndex = 6
        Me.SelectAllBtn.Text = "Select &All"
        Me.SelectAllBtn.UseVisualStyleBackColor = True
        '
        'ClearBtn
        '
        Me.ClearBtn.Location = New System.Drawing.Point(335, 406)
        Me.ClearBtn.Name = "ClearBtn"
        Me.ClearBtn.Size = New System.Drawing.Size(75, 23)
        Me.ClearBtn.TabIndex = 5
        Me.ClearBtn.Text = "&Clear"
        Me.ClearBtn.UseVisualStyleBackColor = True
        '
        'SelectBtn
        '
        Me.SelectBtn.Location = New System.Drawing.Point(254, 406)
        Me.SelectBtn.Name = "SelectBtn"
        Me.SelectBtn.Size = New System.Drawing.Size(75, 23)
        Me.SelectBtn.TabIndex = 4
        Me.SelectBtn.Text = "&Select"
        Me.SelectBtn.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(256, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(34, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Fields"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(43, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Classes"
        '
        'Column2
        '
        Me.Column2.HeaderText = ""
        Me.Column2.Name = "Column2"
        Me.Column2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column2.Width = 25
        '
        'Column1
        '
        Me.Column1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column1.HeaderText = "Field"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        '
        'ConfigFields
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(609, 484)
        Me.Controls.Add(Me.ConfigSendingFieldsGroupBox)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.Ok)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ConfigFields"
        Me.Text = "Galtarix Analytics for Capture"
        CType(Me.FieldDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ConfigSendingFieldsGroupBox.ResumeLayout(False)
        Me.ConfigSendingFieldsGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BatchClassTreeView As System.Windows.Forms.TreeView
    Friend WithEvents FieldDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents Ok As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents BatchClassTree As System.Windows.Forms.ImageList
    Friend WithEvents ConfigSendingFieldsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ClearAllBtn As System.Windows.Forms.Button
    Friend WithEvents SelectAllBtn As System.Windows.Forms.Button
    Friend WithEvents ClearBtn As System.Windows.Forms.Button
    Friend WithEvents SelectBtn As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
