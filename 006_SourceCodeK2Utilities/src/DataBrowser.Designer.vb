Partial Public Class DataBrowser
Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Public WithEvents DataTree As System.Windows.Forms.TreeView
	Public WithEvents Imagelst As System.Windows.Forms.ImageList
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Friend WithEvents DataFieldsContextMenu As System.Windows.Forms.ContextMenu
	Friend WithEvents XMLFieldsContextMenu As System.Windows.Forms.ContextMenu
	Friend WithEvents StringTableContextMenu As System.Windows.Forms.ContextMenu
	Friend WithEvents mnuAddNewDataField As System.Windows.Forms.MenuItem
	Friend WithEvents mnuEditDataField As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRemoveDataField As System.Windows.Forms.MenuItem
	Friend WithEvents mnuAddXMLField As System.Windows.Forms.MenuItem
	Friend WithEvents mnuEditXMLField As System.Windows.Forms.MenuItem
	Friend WithEvents mnuRemoveXMLField As System.Windows.Forms.MenuItem
	Friend WithEvents mnuAddStringTableField As System.Windows.Forms.MenuItem
	Friend WithEvents mnuEditStringTableField As System.Windows.Forms.MenuItem
	Friend WithEvents mnuRemoveStringTableField As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDataFieldLabel As System.Windows.Forms.MenuItem
    Friend WithEvents mnuXMLFieldLabel As System.Windows.Forms.MenuItem
    Friend WithEvents Button1 As System.Windows.Forms.Button
	Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
	Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
	Friend WithEvents mnuImportDataFields As System.Windows.Forms.MenuItem
	Friend WithEvents mnuImportXMLFields As System.Windows.Forms.MenuItem
	Friend WithEvents ProcessMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuImportDataXMLFields As System.Windows.Forms.MenuItem
    Friend WithEvents DataFieldImportMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuDataXMLFieldImport As System.Windows.Forms.MenuItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DataBrowser))
        Me.DataTree = New System.Windows.Forms.TreeView
        Me.Imagelst = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.DataFieldsContextMenu = New System.Windows.Forms.ContextMenu
        Me.mnuAddNewDataField = New System.Windows.Forms.MenuItem
        Me.mnuEditDataField = New System.Windows.Forms.MenuItem
        Me.mnuRemoveDataField = New System.Windows.Forms.MenuItem
        Me.mnuDataFieldLabel = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.mnuImportDataFields = New System.Windows.Forms.MenuItem
        Me.XMLFieldsContextMenu = New System.Windows.Forms.ContextMenu
        Me.mnuAddXMLField = New System.Windows.Forms.MenuItem
        Me.mnuEditXMLField = New System.Windows.Forms.MenuItem
        Me.mnuRemoveXMLField = New System.Windows.Forms.MenuItem
        Me.mnuXMLFieldLabel = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuImportXMLFields = New System.Windows.Forms.MenuItem
        Me.StringTableContextMenu = New System.Windows.Forms.ContextMenu
        Me.mnuAddStringTableField = New System.Windows.Forms.MenuItem
        Me.mnuEditStringTableField = New System.Windows.Forms.MenuItem
        Me.mnuRemoveStringTableField = New System.Windows.Forms.MenuItem
        Me.Button1 = New System.Windows.Forms.Button
        Me.ProcessMenu = New System.Windows.Forms.ContextMenu
        Me.mnuImportDataXMLFields = New System.Windows.Forms.MenuItem
        Me.DataFieldImportMenu = New System.Windows.Forms.ContextMenu
        Me.mnuDataXMLFieldImport = New System.Windows.Forms.MenuItem
        Me.SuspendLayout()
        '
        'DataTree
        '
        Me.DataTree.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.DataTree.ImageList = Me.Imagelst
        Me.DataTree.Location = New System.Drawing.Point(8, 8)
        Me.DataTree.Name = "DataTree"
        Me.DataTree.Size = New System.Drawing.Size(392, 256)
        Me.DataTree.TabIndex = 0
        '
        'Imagelst
        '
        Me.Imagelst.ImageSize = New System.Drawing.Size(16, 16)
        Me.Imagelst.ImageStream = CType(resources.GetObject("Imagelst.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.Imagelst.TransparentColor = System.Drawing.Color.Transparent
        '
        'cmdOK
        '
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdOK.Location = New System.Drawing.Point(241, 284)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "&OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdCancel.Location = New System.Drawing.Point(325, 284)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "&Cancel"
        '
        'GroupBox9
        '
        Me.GroupBox9.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.GroupBox9.Location = New System.Drawing.Point(8, 272)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(392, 3)
        Me.GroupBox9.TabIndex = 16
        Me.GroupBox9.TabStop = False
        '
        'DataFieldsContextMenu
        '
        Me.DataFieldsContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAddNewDataField, Me.mnuEditDataField, Me.mnuRemoveDataField, Me.mnuDataFieldLabel, Me.MenuItem2, Me.mnuImportDataFields})
        '
        'mnuAddNewDataField
        '
        Me.mnuAddNewDataField.Index = 0
        Me.mnuAddNewDataField.Text = "Add New DataField"
        '
        'mnuEditDataField
        '
        Me.mnuEditDataField.Index = 1
        Me.mnuEditDataField.Text = "Edit DataField"
        '
        'mnuRemoveDataField
        '
        Me.mnuRemoveDataField.Index = 2
        Me.mnuRemoveDataField.Text = "Remove DataField"
        '
        'mnuDataFieldLabel
        '
        Me.mnuDataFieldLabel.Index = 3
        Me.mnuDataFieldLabel.Text = "DataField Label"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 4
        Me.MenuItem2.Text = "-"
        '
        'mnuImportDataFields
        '
        Me.mnuImportDataFields.Index = 5
        Me.mnuImportDataFields.Text = "Import DataFields"
        '
        'XMLFieldsContextMenu
        '
        Me.XMLFieldsContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAddXMLField, Me.mnuEditXMLField, Me.mnuRemoveXMLField, Me.mnuXMLFieldLabel, Me.MenuItem3, Me.mnuImportXMLFields})
        '
        'mnuAddXMLField
        '
        Me.mnuAddXMLField.Index = 0
        Me.mnuAddXMLField.Text = "Add New XMLField"
        '
        'mnuEditXMLField
        '
        Me.mnuEditXMLField.Index = 1
        Me.mnuEditXMLField.Text = "Edit XMLField"
        '
        'mnuRemoveXMLField
        '
        Me.mnuRemoveXMLField.Index = 2
        Me.mnuRemoveXMLField.Text = "Remove XMLField"
        '
        'mnuXMLFieldLabel
        '
        Me.mnuXMLFieldLabel.Index = 3
        Me.mnuXMLFieldLabel.Text = "XMLField Label"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 4
        Me.MenuItem3.Text = "-"
        '
        'mnuImportXMLFields
        '
        Me.mnuImportXMLFields.Index = 5
        Me.mnuImportXMLFields.Text = "Import XMLFields"
        '
        'StringTableContextMenu
        '
        Me.StringTableContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAddStringTableField, Me.mnuEditStringTableField, Me.mnuRemoveStringTableField})
        '
        'mnuAddStringTableField
        '
        Me.mnuAddStringTableField.Index = 0
        Me.mnuAddStringTableField.Text = "Add New String Table Entry"
        '
        'mnuEditStringTableField
        '
        Me.mnuEditStringTableField.Index = 1
        Me.mnuEditStringTableField.Text = "Edit String Table Entry"
        '
        'mnuRemoveStringTableField
        '
        Me.mnuRemoveStringTableField.Index = 2
        Me.mnuRemoveStringTableField.Text = "Remove String Table Entry"
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Button1.Location = New System.Drawing.Point(8, 284)
        Me.Button1.Name = "Button1"
        Me.Button1.TabIndex = 17
        Me.Button1.Text = "Labels"
        '
        'ProcessMenu
        '
        Me.ProcessMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuImportDataXMLFields})
        '
        'mnuImportDataXMLFields
        '
        Me.mnuImportDataXMLFields.Index = 0
        Me.mnuImportDataXMLFields.Text = "Import Data and XML Fields"
        '
        'DataFieldImportMenu
        '
        Me.DataFieldImportMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDataXMLFieldImport})
        '
        'mnuDataXMLFieldImport
        '
        Me.mnuDataXMLFieldImport.Index = 0
        Me.mnuDataXMLFieldImport.Text = "Import Data and XML Fields"
        '
        'DataBrowser
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(408, 313)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.GroupBox9)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.DataTree)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DataBrowser"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "K2.net Data Viewer"
        Me.ResumeLayout(False)

    End Sub

End Class
