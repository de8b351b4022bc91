Partial Class frmPropTemplates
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents lstTemplates As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtAssembly As System.Windows.Forms.TextBox
    Friend WithEvents txtDataFields As System.Windows.Forms.TextBox
    Friend WithEvents cmbType As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdRemove As System.Windows.Forms.Button
    Friend WithEvents cmdFilter As System.Windows.Forms.Button
    Friend WithEvents PropTree As System.Windows.Forms.TreeView
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmPropTemplates))
        Me.PropTree = New System.Windows.Forms.TreeView
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.lstTemplates = New System.Windows.Forms.ListBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.txtAssembly = New System.Windows.Forms.TextBox
        Me.txtDataFields = New System.Windows.Forms.TextBox
        Me.cmbType = New System.Windows.Forms.ComboBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdRemove = New System.Windows.Forms.Button
        Me.cmdFilter = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'PropTree
        '
        Me.PropTree.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.PropTree.ImageIndex = -1
        Me.PropTree.Location = New System.Drawing.Point(16, 16)
        Me.PropTree.Name = "PropTree"
        Me.PropTree.Nodes.AddRange(New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("Title", New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("Project General"), New System.Windows.Forms.TreeNode("Process General"), New System.Windows.Forms.TreeNode("Activity General"), New System.Windows.Forms.TreeNode("Event General"), New System.Windows.Forms.TreeNode("Line General"), New System.Windows.Forms.TreeNode("Module General"), New System.Windows.Forms.TreeNode("Dest. Queue General"), New System.Windows.Forms.TreeNode("Escalation General"), New System.Windows.Forms.TreeNode("Working Hours"), New System.Windows.Forms.TreeNode("Data Fields"), New System.Windows.Forms.TreeNode("Export Servers"), New System.Windows.Forms.TreeNode("References"), New System.Windows.Forms.TreeNode("Exceptions"), New System.Windows.Forms.TreeNode("Start Rule"), New System.Windows.Forms.TreeNode("Preceding Rule"), New System.Windows.Forms.TreeNode("Destination Rule"), New System.Windows.Forms.TreeNode("Escalation Rule"), New System.Windows.Forms.TreeNode("Succeeding Rule"), New System.Windows.Forms.TreeNode("Line Rule"), New System.Windows.Forms.TreeNode("Event Item"), New System.Windows.Forms.TreeNode("Imports"), New System.Windows.Forms.TreeNode("XML Fields"), New System.Windows.Forms.TreeNode("Escalation Action")})})
        Me.PropTree.SelectedImageIndex = -1
        Me.PropTree.ShowLines = False
        Me.PropTree.ShowPlusMinus = False
        Me.PropTree.ShowRootLines = False
        Me.PropTree.Size = New System.Drawing.Size(192, 464)
        Me.PropTree.TabIndex = 0
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'lstTemplates
        '
        Me.lstTemplates.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lstTemplates.Location = New System.Drawing.Point(224, 16)
        Me.lstTemplates.Name = "lstTemplates"
        Me.lstTemplates.Size = New System.Drawing.Size(216, 160)
        Me.lstTemplates.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label1.Location = New System.Drawing.Point(224, 192)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Name:"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label2.Location = New System.Drawing.Point(224, 240)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Assembly:"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label3.Location = New System.Drawing.Point(224, 288)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Type:"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label4.Location = New System.Drawing.Point(224, 336)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 16)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Data:"
        '
        'txtName
        '
        Me.txtName.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtName.Location = New System.Drawing.Point(224, 208)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(216, 21)
        Me.txtName.TabIndex = 4
        Me.txtName.Text = ""
        '
        'txtAssembly
        '
        Me.txtAssembly.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtAssembly.Location = New System.Drawing.Point(224, 256)
        Me.txtAssembly.Name = "txtAssembly"
        Me.txtAssembly.Size = New System.Drawing.Size(280, 21)
        Me.txtAssembly.TabIndex = 5
        Me.txtAssembly.Text = ""
        '
        'txtDataFields
        '
        Me.txtDataFields.AcceptsReturn = True
        Me.txtDataFields.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtDataFields.Location = New System.Drawing.Point(224, 352)
        Me.txtDataFields.Multiline = True
        Me.txtDataFields.Name = "txtDataFields"
        Me.txtDataFields.Size = New System.Drawing.Size(304, 112)
        Me.txtDataFields.TabIndex = 8
        Me.txtDataFields.Text = ""
        '
        'cmbType
        '
        Me.cmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbType.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmbType.Location = New System.Drawing.Point(224, 304)
        Me.cmbType.Name = "cmbType"
        Me.cmbType.Size = New System.Drawing.Size(304, 21)
        Me.cmbType.TabIndex = 7
        '
        'GroupBox1
        '
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.GroupBox1.Location = New System.Drawing.Point(224, 472)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(304, 8)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        '
        'cmdOK
        '
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdOK.Location = New System.Drawing.Point(288, 488)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 9
        Me.cmdOK.Text = "&OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdCancel.Location = New System.Drawing.Point(371, 488)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 10
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdHelp
        '
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdHelp.Location = New System.Drawing.Point(454, 488)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.TabIndex = 11
        Me.cmdHelp.Text = "&Help"
        '
        'cmdAdd
        '
        Me.cmdAdd.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdAdd.Location = New System.Drawing.Point(453, 16)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.TabIndex = 2
        Me.cmdAdd.Text = "&Add"
        '
        'cmdRemove
        '
        Me.cmdRemove.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdRemove.Location = New System.Drawing.Point(453, 48)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.TabIndex = 3
        Me.cmdRemove.Text = "&Remove"
        '
        'cmdFilter
        '
        Me.cmdFilter.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdFilter.Location = New System.Drawing.Point(504, 256)
        Me.cmdFilter.Name = "cmdFilter"
        Me.cmdFilter.Size = New System.Drawing.Size(24, 20)
        Me.cmdFilter.TabIndex = 6
        Me.cmdFilter.Text = "..."
        '
        'frmPropTemplates
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(546, 527)
        Me.Controls.Add(Me.cmdFilter)
        Me.Controls.Add(Me.cmdRemove)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmbType)
        Me.Controls.Add(Me.txtDataFields)
        Me.Controls.Add(Me.txtAssembly)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lstTemplates)
        Me.Controls.Add(Me.PropTree)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPropTemplates"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Property Templates"
        Me.ResumeLayout(False)

    End Sub

End Class
