Partial Public Class AddColumn
	Inherits System.Windows.Forms.Form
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

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents txtName As System.Windows.Forms.TextBox
	Friend WithEvents cmdAdd As System.Windows.Forms.Button
	Friend WithEvents cmdDelete As System.Windows.Forms.Button
	Friend WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents txtItem As System.Windows.Forms.TextBox
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents cmdDown As System.Windows.Forms.Button
	Friend WithEvents cmdUp As System.Windows.Forms.Button
	Friend WithEvents cboType As System.Windows.Forms.ComboBox
	Friend WithEvents lstColumns As System.Windows.Forms.ListView
	Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents chkAuditTrail As System.Windows.Forms.CheckBox
	Friend WithEvents chkHiddenField As System.Windows.Forms.CheckBox
	Friend WithEvents chkDataOnDemand As System.Windows.Forms.CheckBox
	Friend WithEvents Label5 As System.Windows.Forms.Label
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim Resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AddColumn))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.txtItem = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdDown = New System.Windows.Forms.Button()
        Me.cmdUp = New System.Windows.Forms.Button()
        Me.cboType = New System.Windows.Forms.ComboBox()
        Me.lstColumns = New System.Windows.Forms.ListView()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkAuditTrail = New System.Windows.Forms.CheckBox()
        Me.chkHiddenField = New System.Windows.Forms.CheckBox()
        Me.chkDataOnDemand = New System.Windows.Forms.CheckBox()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label1.Location = New System.Drawing.Point(8, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "XML Field Name:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label3.Location = New System.Drawing.Point(8, 82)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(60, 17)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Data Type:"
        '
        'txtName
        '
        Me.txtName.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtName.Location = New System.Drawing.Point(96, 8)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(176, 21)
        Me.txtName.TabIndex = 0
        Me.txtName.Text = ""
        '
        'cmdAdd
        '
        Me.cmdAdd.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdAdd.Location = New System.Drawing.Point(400, 112)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(64, 24)
        Me.cmdAdd.TabIndex = 3
        Me.cmdAdd.Text = "&Add"
        '
        'cmdDelete
        '
        Me.cmdDelete.Enabled = False
        Me.cmdDelete.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdDelete.Location = New System.Drawing.Point(400, 144)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(64, 24)
        Me.cmdDelete.TabIndex = 4
        Me.cmdDelete.Text = "&Delete"
        '
        'cmdOK
        '
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdOK.Location = New System.Drawing.Point(306, 360)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 9
        Me.cmdOK.Text = "&OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdCancel.Location = New System.Drawing.Point(389, 360)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 10
        Me.cmdCancel.Text = "&Cancel"
        '
        'txtItem
        '
        Me.txtItem.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtItem.Location = New System.Drawing.Point(96, 48)
        Me.txtItem.Name = "txtItem"
        Me.txtItem.Size = New System.Drawing.Size(176, 21)
        Me.txtItem.TabIndex = 1
        Me.txtItem.Text = ""
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label5.Location = New System.Drawing.Point(8, 50)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(78, 17)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Column Name:"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.cmdDown)
        Me.Panel1.Controls.Add(Me.cmdUp)
        Me.Panel1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Panel1.Location = New System.Drawing.Point(48, 157)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(48, 128)
        Me.Panel1.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 56)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(36, 16)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "Move"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cmdDown
        '
        Me.cmdDown.Enabled = False
        Me.cmdDown.Image = CType(Resources.GetObject("cmdDown.Image"), System.Drawing.Image)
        Me.cmdDown.Location = New System.Drawing.Point(8, 88)
        Me.cmdDown.Name = "cmdDown"
        Me.cmdDown.Size = New System.Drawing.Size(32, 32)
        Me.cmdDown.TabIndex = 6
        '
        'cmdUp
        '
        Me.cmdUp.Enabled = False
        Me.cmdUp.Image = CType(Resources.GetObject("cmdUp.Image"), System.Drawing.Image)
        Me.cmdUp.Location = New System.Drawing.Point(8, 8)
        Me.cmdUp.Name = "cmdUp"
        Me.cmdUp.Size = New System.Drawing.Size(32, 32)
        Me.cmdUp.TabIndex = 5
        Me.cmdUp.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'cboType
        '
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboType.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cboType.Items.AddRange(New Object() {"Boolean", "Date", "Decimal", "Double", "Integer", "Long", "String"})
        Me.cboType.Location = New System.Drawing.Point(96, 80)
        Me.cboType.Name = "cboType"
        Me.cboType.Size = New System.Drawing.Size(176, 21)
        Me.cboType.TabIndex = 2
        '
        'lstColumns
        '
        Me.lstColumns.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lstColumns.FullRowSelect = True
        Me.lstColumns.Location = New System.Drawing.Point(96, 112)
        Me.lstColumns.MultiSelect = False
        Me.lstColumns.Name = "lstColumns"
        Me.lstColumns.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lstColumns.Size = New System.Drawing.Size(296, 192)
        Me.lstColumns.TabIndex = 5
        Me.lstColumns.View = System.Windows.Forms.View.Details
        '
        'GroupBox9
        '
        Me.GroupBox9.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.GroupBox9.Location = New System.Drawing.Point(8, 344)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(456, 3)
        Me.GroupBox9.TabIndex = 20
        Me.GroupBox9.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 32)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(456, 4)
        Me.GroupBox1.TabIndex = 21
        Me.GroupBox1.TabStop = False
        '
        'chkAuditTrail
        '
        Me.chkAuditTrail.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.chkAuditTrail.Location = New System.Drawing.Point(184, 312)
        Me.chkAuditTrail.Name = "chkAuditTrail"
        Me.chkAuditTrail.TabIndex = 7
        Me.chkAuditTrail.Text = "Keep Audit Trail"
        '
        'chkHiddenField
        '
        Me.chkHiddenField.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.chkHiddenField.Location = New System.Drawing.Point(96, 312)
        Me.chkHiddenField.Name = "chkHiddenField"
        Me.chkHiddenField.TabIndex = 6
        Me.chkHiddenField.Text = "Hidden Field"
        '
        'chkDataOnDemand
        '
        Me.chkDataOnDemand.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.chkDataOnDemand.Location = New System.Drawing.Point(288, 312)
        Me.chkDataOnDemand.Name = "chkDataOnDemand"
        Me.chkDataOnDemand.Size = New System.Drawing.Size(112, 24)
        Me.chkDataOnDemand.TabIndex = 8
        Me.chkDataOnDemand.Text = "Data On Demand"
        '
        'AddColumn
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(474, 391)
        Me.Controls.Add(Me.chkDataOnDemand)
        Me.Controls.Add(Me.chkAuditTrail)
        Me.Controls.Add(Me.chkHiddenField)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox9)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.txtItem)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cboType)
        Me.Controls.Add(Me.lstColumns)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AddColumn"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Column Metadata"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
