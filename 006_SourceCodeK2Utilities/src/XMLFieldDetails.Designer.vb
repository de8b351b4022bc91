<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XMLFieldDetails
#Region " Windows Form Designer generated code "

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

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(XMLFieldDetails))
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.FileDialog = New System.Windows.Forms.OpenFileDialog
        Me.Imagelst = New System.Windows.Forms.ImageList(Me.components)
        Me.chkAuditTrail = New System.Windows.Forms.CheckBox
        Me.chkHiddenField = New System.Windows.Forms.CheckBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.mnuAttributeDropDown = New System.Windows.Forms.ContextMenu
        Me.mnuRenameAttribute = New System.Windows.Forms.MenuItem
        Me.mnuDeleteAttribute = New System.Windows.Forms.MenuItem
        Me.mnuAttributeDataType = New System.Windows.Forms.MenuItem
        Me.mnuABoolean = New System.Windows.Forms.MenuItem
        Me.mnuADate = New System.Windows.Forms.MenuItem
        Me.mnuADecimal = New System.Windows.Forms.MenuItem
        Me.mnuADouble = New System.Windows.Forms.MenuItem
        Me.mnuAInteger = New System.Windows.Forms.MenuItem
        Me.mnuALong = New System.Windows.Forms.MenuItem
        Me.mnuAString = New System.Windows.Forms.MenuItem
        Me.mnuDropDown = New System.Windows.Forms.ContextMenu
        Me.mnuAddNode = New System.Windows.Forms.MenuItem
        Me.mnuNewAttribute = New System.Windows.Forms.MenuItem
        Me.mnuRenameNode = New System.Windows.Forms.MenuItem
        Me.mnuDeleteNode = New System.Windows.Forms.MenuItem
        Me.mnuChangeDataType = New System.Windows.Forms.MenuItem
        Me.mnuBoolean = New System.Windows.Forms.MenuItem
        Me.mnuDate = New System.Windows.Forms.MenuItem
        Me.mnuDecimal = New System.Windows.Forms.MenuItem
        Me.mnuDouble = New System.Windows.Forms.MenuItem
        Me.mnuInteger = New System.Windows.Forms.MenuItem
        Me.mnuLong = New System.Windows.Forms.MenuItem
        Me.mnuString = New System.Windows.Forms.MenuItem
        Me.chkDataOnDemand = New System.Windows.Forms.CheckBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tbShema = New System.Windows.Forms.TabPage
        Me.cmdCreateFile = New System.Windows.Forms.Button
        Me.cmdClearSchema = New System.Windows.Forms.Button
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.DataTree = New System.Windows.Forms.TreeView
        Me.txtSchema = New System.Windows.Forms.TextBox
        Me.txtMetaData = New System.Windows.Forms.TextBox
        Me.tbXSLT = New System.Windows.Forms.TabPage
        Me.cmdClearDefinition = New System.Windows.Forms.Button
        Me.cmdBrowseXSLT = New System.Windows.Forms.Button
        Me.txtXSLTDefinition = New System.Windows.Forms.TextBox
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.TabControl1.SuspendLayout()
        Me.tbShema.SuspendLayout()
        Me.tbXSLT.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(37, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Name:"
        '
        'txtName
        '
        Me.txtName.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtName.Location = New System.Drawing.Point(8, 24)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(150, 21)
        Me.txtName.TabIndex = 0
        Me.txtName.Text = ""
        '
        'cmdOK
        '
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdOK.Location = New System.Drawing.Point(344, 352)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 5
        Me.cmdOK.Text = "&OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdCancel.Location = New System.Drawing.Point(430, 352)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "&Cancel"
        '
        'Imagelst
        '
        Me.Imagelst.ImageSize = New System.Drawing.Size(16, 16)
        Me.Imagelst.ImageStream = CType(resources.GetObject("Imagelst.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.Imagelst.TransparentColor = System.Drawing.Color.Transparent
        '
        'chkAuditTrail
        '
        Me.chkAuditTrail.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.chkAuditTrail.Location = New System.Drawing.Point(281, 24)
        Me.chkAuditTrail.Name = "chkAuditTrail"
        Me.chkAuditTrail.TabIndex = 2
        Me.chkAuditTrail.Text = "Keep Audit Trail"
        '
        'chkHiddenField
        '
        Me.chkHiddenField.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.chkHiddenField.Location = New System.Drawing.Point(192, 24)
        Me.chkHiddenField.Name = "chkHiddenField"
        Me.chkHiddenField.TabIndex = 1
        Me.chkHiddenField.Text = "Hidden Field"
        '
        'ToolTip1
        '
        Me.ToolTip1.AutomaticDelay = 1000
        '
        'mnuAttributeDropDown
        '
        Me.mnuAttributeDropDown.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuRenameAttribute, Me.mnuDeleteAttribute, Me.mnuAttributeDataType})
        '
        'mnuRenameAttribute
        '
        Me.mnuRenameAttribute.Index = 0
        Me.mnuRenameAttribute.Text = "Rename Attribute"
        '
        'mnuDeleteAttribute
        '
        Me.mnuDeleteAttribute.Index = 1
        Me.mnuDeleteAttribute.Text = "Delete Attribute"
        '
        'mnuAttributeDataType
        '
        Me.mnuAttributeDataType.Index = 2
        Me.mnuAttributeDataType.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuABoolean, Me.mnuADate, Me.mnuADecimal, Me.mnuADouble, Me.mnuAInteger, Me.mnuALong, Me.mnuAString})
        Me.mnuAttributeDataType.Text = "Data Type"
        '
        'mnuABoolean
        '
        Me.mnuABoolean.Index = 0
        Me.mnuABoolean.Text = "Boolean"
        '
        'mnuADate
        '
        Me.mnuADate.Index = 1
        Me.mnuADate.Text = "Date"
        '
        'mnuADecimal
        '
        Me.mnuADecimal.Index = 2
        Me.mnuADecimal.Text = "Decimal"
        '
        'mnuADouble
        '
        Me.mnuADouble.Index = 3
        Me.mnuADouble.Text = "Double"
        '
        'mnuAInteger
        '
        Me.mnuAInteger.Index = 4
        Me.mnuAInteger.Text = "Integer"
        '
        'mnuALong
        '
        Me.mnuALong.Index = 5
        Me.mnuALong.Text = "Long"
        '
        'mnuAString
        '
        Me.mnuAString.Index = 6
        Me.mnuAString.Text = "String"
        '
        'mnuDropDown
        '
        Me.mnuDropDown.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAddNode, Me.mnuNewAttribute, Me.mnuRenameNode, Me.mnuDeleteNode, Me.mnuChangeDataType})
        '
        'mnuAddNode
        '
        Me.mnuAddNode.Index = 0
        Me.mnuAddNode.Text = "New Element"
        '
        'mnuNewAttribute
        '
        Me.mnuNewAttribute.Index = 1
        Me.mnuNewAttribute.Text = "New Attribute"
        '
        'mnuRenameNode
        '
        Me.mnuRenameNode.Index = 2
        Me.mnuRenameNode.Text = "Rename Element"
        '
        'mnuDeleteNode
        '
        Me.mnuDeleteNode.Index = 3
        Me.mnuDeleteNode.Text = "Delete Element"
        '
        'mnuChangeDataType
        '
        Me.mnuChangeDataType.Index = 4
        Me.mnuChangeDataType.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuBoolean, Me.mnuDate, Me.mnuDecimal, Me.mnuDouble, Me.mnuInteger, Me.mnuLong, Me.mnuString})
        Me.mnuChangeDataType.Text = "Data Type"
        '
        'mnuBoolean
        '
        Me.mnuBoolean.Index = 0
        Me.mnuBoolean.Text = "Boolean"
        '
        'mnuDate
        '
        Me.mnuDate.Index = 1
        Me.mnuDate.Text = "Date"
        '
        'mnuDecimal
        '
        Me.mnuDecimal.Index = 2
        Me.mnuDecimal.Text = "Decimal"
        '
        'mnuDouble
        '
        Me.mnuDouble.Index = 3
        Me.mnuDouble.Text = "Double"
        '
        'mnuInteger
        '
        Me.mnuInteger.Index = 4
        Me.mnuInteger.Text = "Integer"
        '
        'mnuLong
        '
        Me.mnuLong.Index = 5
        Me.mnuLong.Text = "Long"
        '
        'mnuString
        '
        Me.mnuString.Index = 6
        Me.mnuString.Text = "String"
        '
        'chkDataOnDemand
        '
        Me.chkDataOnDemand.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.chkDataOnDemand.Location = New System.Drawing.Point(392, 24)
        Me.chkDataOnDemand.Name = "chkDataOnDemand"
        Me.chkDataOnDemand.Size = New System.Drawing.Size(112, 24)
        Me.chkDataOnDemand.TabIndex = 3
        Me.chkDataOnDemand.Text = "Data On Demand"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tbShema)
        Me.TabControl1.Controls.Add(Me.tbXSLT)
        Me.TabControl1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.TabControl1.Location = New System.Drawing.Point(9, 56)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(496, 288)
        Me.TabControl1.TabIndex = 4
        '
        'tbShema
        '
        Me.tbShema.Controls.Add(Me.cmdCreateFile)
        Me.tbShema.Controls.Add(Me.cmdClearSchema)
        Me.tbShema.Controls.Add(Me.cmdBrowse)
        Me.tbShema.Controls.Add(Me.DataTree)
        Me.tbShema.Controls.Add(Me.txtSchema)
        Me.tbShema.Controls.Add(Me.txtMetaData)
        Me.tbShema.Location = New System.Drawing.Point(4, 22)
        Me.tbShema.Name = "tbShema"
        Me.tbShema.Size = New System.Drawing.Size(488, 262)
        Me.tbShema.TabIndex = 0
        Me.tbShema.Text = "XML Schema"
        '
        'cmdCreateFile
        '
        Me.cmdCreateFile.Location = New System.Drawing.Point(113, 230)
        Me.cmdCreateFile.Name = "cmdCreateFile"
        Me.cmdCreateFile.Size = New System.Drawing.Size(117, 23)
        Me.cmdCreateFile.TabIndex = 2
        Me.cmdCreateFile.Text = "&Save Schema to File"
        '
        'cmdClearSchema
        '
        Me.cmdClearSchema.Location = New System.Drawing.Point(9, 230)
        Me.cmdClearSchema.Name = "cmdClearSchema"
        Me.cmdClearSchema.Size = New System.Drawing.Size(92, 23)
        Me.cmdClearSchema.TabIndex = 1
        Me.cmdClearSchema.Text = "C&lear Schema"
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Location = New System.Drawing.Point(404, 230)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.TabIndex = 3
        Me.cmdBrowse.Text = "&Browse"
        '
        'DataTree
        '
        Me.DataTree.AllowDrop = True
        Me.DataTree.ImageList = Me.Imagelst
        Me.DataTree.LabelEdit = True
        Me.DataTree.Location = New System.Drawing.Point(9, 10)
        Me.DataTree.Name = "DataTree"
        Me.DataTree.Size = New System.Drawing.Size(470, 210)
        Me.DataTree.TabIndex = 0
        '
        'txtSchema
        '
        Me.txtSchema.BackColor = System.Drawing.Color.White
        Me.txtSchema.Location = New System.Drawing.Point(9, 10)
        Me.txtSchema.Multiline = True
        Me.txtSchema.Name = "txtSchema"
        Me.txtSchema.ReadOnly = True
        Me.txtSchema.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtSchema.Size = New System.Drawing.Size(470, 210)
        Me.txtSchema.TabIndex = 18
        Me.txtSchema.Text = ""
        Me.txtSchema.WordWrap = False
        '
        'txtMetaData
        '
        Me.txtMetaData.Location = New System.Drawing.Point(192, 128)
        Me.txtMetaData.Name = "txtMetaData"
        Me.txtMetaData.TabIndex = 19
        Me.txtMetaData.Text = ""
        Me.txtMetaData.Visible = False
        '
        'tbXSLT
        '
        Me.tbXSLT.Controls.Add(Me.cmdClearDefinition)
        Me.tbXSLT.Controls.Add(Me.cmdBrowseXSLT)
        Me.tbXSLT.Controls.Add(Me.txtXSLTDefinition)
        Me.tbXSLT.Location = New System.Drawing.Point(4, 22)
        Me.tbXSLT.Name = "tbXSLT"
        Me.tbXSLT.Size = New System.Drawing.Size(488, 262)
        Me.tbXSLT.TabIndex = 1
        Me.tbXSLT.Text = "XSLT Definition"
        Me.tbXSLT.Visible = False
        '
        'cmdClearDefinition
        '
        Me.cmdClearDefinition.Location = New System.Drawing.Point(9, 230)
        Me.cmdClearDefinition.Name = "cmdClearDefinition"
        Me.cmdClearDefinition.Size = New System.Drawing.Size(92, 23)
        Me.cmdClearDefinition.TabIndex = 1
        Me.cmdClearDefinition.Text = "C&lear Definition"
        '
        'cmdBrowseXSLT
        '
        Me.cmdBrowseXSLT.Location = New System.Drawing.Point(404, 230)
        Me.cmdBrowseXSLT.Name = "cmdBrowseXSLT"
        Me.cmdBrowseXSLT.TabIndex = 2
        Me.cmdBrowseXSLT.Text = "&Browse"
        '
        'txtXSLTDefinition
        '
        Me.txtXSLTDefinition.BackColor = System.Drawing.Color.White
        Me.txtXSLTDefinition.Location = New System.Drawing.Point(9, 10)
        Me.txtXSLTDefinition.Multiline = True
        Me.txtXSLTDefinition.Name = "txtXSLTDefinition"
        Me.txtXSLTDefinition.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtXSLTDefinition.Size = New System.Drawing.Size(470, 210)
        Me.txtXSLTDefinition.TabIndex = 0
        Me.txtXSLTDefinition.Text = ""
        Me.txtXSLTDefinition.WordWrap = False
        '
        'XMLFieldDetails
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(514, 383)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.chkDataOnDemand)
        Me.Controls.Add(Me.chkAuditTrail)
        Me.Controls.Add(Me.chkHiddenField)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "XMLFieldDetails"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add/Edit XML Field"
        Me.TabControl1.ResumeLayout(False)
        Me.tbShema.ResumeLayout(False)
        Me.tbXSLT.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents FileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents chkAuditTrail As System.Windows.Forms.CheckBox
    Friend WithEvents chkHiddenField As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents mnuAttributeDropDown As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuRenameAttribute As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDeleteAttribute As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAttributeDataType As System.Windows.Forms.MenuItem
    Friend WithEvents mnuABoolean As System.Windows.Forms.MenuItem
    Friend WithEvents mnuADate As System.Windows.Forms.MenuItem
    Friend WithEvents mnuADecimal As System.Windows.Forms.MenuItem
    Friend WithEvents mnuADouble As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAInteger As System.Windows.Forms.MenuItem
    Friend WithEvents mnuALong As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAString As System.Windows.Forms.MenuItem
    Friend WithEvents Imagelst As System.Windows.Forms.ImageList
    Friend WithEvents mnuDropDown As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuAddNode As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNewAttribute As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRenameNode As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDeleteNode As System.Windows.Forms.MenuItem
    Friend WithEvents mnuChangeDataType As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBoolean As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDate As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDecimal As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDouble As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInteger As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLong As System.Windows.Forms.MenuItem
    Friend WithEvents mnuString As System.Windows.Forms.MenuItem
    Friend WithEvents chkDataOnDemand As System.Windows.Forms.CheckBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tbShema As System.Windows.Forms.TabPage
    Friend WithEvents cmdClearSchema As System.Windows.Forms.Button
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents DataTree As System.Windows.Forms.TreeView
    Friend WithEvents txtSchema As System.Windows.Forms.TextBox
    Friend WithEvents txtMetaData As System.Windows.Forms.TextBox
    Friend WithEvents tbXSLT As System.Windows.Forms.TabPage
    Friend WithEvents cmdClearDefinition As System.Windows.Forms.Button
    Friend WithEvents cmdBrowseXSLT As System.Windows.Forms.Button
    Friend WithEvents txtXSLTDefinition As System.Windows.Forms.TextBox
    Friend WithEvents cmdCreateFile As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
End Class
