Partial Class frmStringSheet
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents Help_cmd As System.Windows.Forms.Button
	Friend WithEvents Cancel_cmd As System.Windows.Forms.Button
	Friend WithEvents OK_cmd As System.Windows.Forms.Button
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    Friend WithEvents cmdRemove As System.Windows.Forms.Button
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents lstString As System.Windows.Forms.ListView
    Friend WithEvents clValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents clReplace As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents cmbServers As System.Windows.Forms.ComboBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Help_cmd = New System.Windows.Forms.Button
        Me.Cancel_cmd = New System.Windows.Forms.Button
        Me.OK_cmd = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdEdit = New System.Windows.Forms.Button
        Me.cmdRemove = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.lstString = New System.Windows.Forms.ListView
        Me.clValue = New System.Windows.Forms.ColumnHeader
        Me.clReplace = New System.Windows.Forms.ColumnHeader
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbServers = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'Help_cmd
        '
        Me.Help_cmd.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Help_cmd.Location = New System.Drawing.Point(424, 368)
        Me.Help_cmd.Name = "Help_cmd"
        Me.Help_cmd.TabIndex = 7
        Me.Help_cmd.Text = "&Help"
        '
        'Cancel_cmd
        '
        Me.Cancel_cmd.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_cmd.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Cancel_cmd.Location = New System.Drawing.Point(340, 368)
        Me.Cancel_cmd.Name = "Cancel_cmd"
        Me.Cancel_cmd.TabIndex = 6
        Me.Cancel_cmd.Text = "&Cancel"
        '
        'OK_cmd
        '
        Me.OK_cmd.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.OK_cmd.Location = New System.Drawing.Point(256, 368)
        Me.OK_cmd.Name = "OK_cmd"
        Me.OK_cmd.TabIndex = 5
        Me.OK_cmd.Text = "&OK"
        '
        'GroupBox1
        '
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 352)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(480, 5)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        '
        'cmdEdit
        '
        Me.cmdEdit.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdEdit.Location = New System.Drawing.Point(340, 320)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.TabIndex = 3
        Me.cmdEdit.Text = "&Edit"
        '
        'cmdRemove
        '
        Me.cmdRemove.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdRemove.Location = New System.Drawing.Point(424, 320)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.TabIndex = 4
        Me.cmdRemove.Text = "&Remove"
        '
        'cmdAdd
        '
        Me.cmdAdd.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdAdd.Location = New System.Drawing.Point(256, 320)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.TabIndex = 2
        Me.cmdAdd.Text = "&Add"
        '
        'lstString
        '
        Me.lstString.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.clValue, Me.clReplace})
        Me.lstString.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lstString.FullRowSelect = True
        Me.lstString.HideSelection = False
        Me.lstString.Location = New System.Drawing.Point(16, 64)
        Me.lstString.Name = "lstString"
        Me.lstString.Size = New System.Drawing.Size(480, 248)
        Me.lstString.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lstString.TabIndex = 1
        Me.lstString.View = System.Windows.Forms.View.Details
        '
        'clValue
        '
        Me.clValue.Text = "Name"
        Me.clValue.Width = 190
        '
        'clReplace
        '
        Me.clReplace.Text = "Replace With"
        Me.clReplace.Width = 280
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label1.Location = New System.Drawing.Point(16, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "K2.net Servers:"
        '
        'cmbServers
        '
        Me.cmbServers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbServers.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmbServers.Location = New System.Drawing.Point(16, 24)
        Me.cmbServers.Name = "cmbServers"
        Me.cmbServers.Size = New System.Drawing.Size(480, 21)
        Me.cmbServers.Sorted = True
        Me.cmbServers.TabIndex = 0
        '
        'frmStringSheet
        '
        Me.AcceptButton = Me.OK_cmd
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.Cancel_cmd
        Me.ClientSize = New System.Drawing.Size(514, 407)
        Me.Controls.Add(Me.cmbServers)
        Me.Controls.Add(Me.cmdEdit)
        Me.Controls.Add(Me.cmdRemove)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.lstString)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Help_cmd)
        Me.Controls.Add(Me.Cancel_cmd)
        Me.Controls.Add(Me.OK_cmd)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStringSheet"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "String Table"
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
