Partial Class DataFieldImportSelectProcAct
	Inherits System.Windows.Forms.UserControl

	'UserControl overrides dispose to clean up the component list.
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

	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents chkUseActData As System.Windows.Forms.CheckBox
	Friend WithEvents txtProcess As System.Windows.Forms.TextBox
	Friend WithEvents cmdBrowseProc As System.Windows.Forms.Button

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.Label1 = New System.Windows.Forms.Label
		Me.chkUseActData = New System.Windows.Forms.CheckBox
		Me.txtProcess = New System.Windows.Forms.TextBox
		Me.cmdBrowseProc = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Location = New System.Drawing.Point(40, 42)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(46, 17)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "Process:"
		'
		'chkUseActData
		'
		Me.chkUseActData.Checked = True
		Me.chkUseActData.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkUseActData.Location = New System.Drawing.Point(40, 74)
		Me.chkUseActData.Name = "chkUseActData"
		Me.chkUseActData.Size = New System.Drawing.Size(144, 24)
		Me.chkUseActData.TabIndex = 2
		Me.chkUseActData.Text = "Use Activity Data Fields"
		'
		'txtProcess
		'
		Me.txtProcess.BackColor = System.Drawing.Color.White
		Me.txtProcess.Location = New System.Drawing.Point(88, 40)
		Me.txtProcess.Name = "txtProcess"
		Me.txtProcess.ReadOnly = True
		Me.txtProcess.Size = New System.Drawing.Size(304, 21)
		Me.txtProcess.TabIndex = 4
		Me.txtProcess.Text = ""
		'
		'cmdBrowseProc
		'
		Me.cmdBrowseProc.Location = New System.Drawing.Point(400, 39)
		Me.cmdBrowseProc.Name = "cmdBrowseProc"
		Me.cmdBrowseProc.Size = New System.Drawing.Size(24, 23)
		Me.cmdBrowseProc.TabIndex = 5
		Me.cmdBrowseProc.Text = "..."
		'
		'DataFieldImportSelectProcAct
		'
		Me.Controls.Add(Me.cmdBrowseProc)
		Me.Controls.Add(Me.txtProcess)
		Me.Controls.Add(Me.chkUseActData)
		Me.Controls.Add(Me.Label1)
		Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Name = "DataFieldImportSelectProcAct"
		Me.Size = New System.Drawing.Size(552, 280)
		Me.ResumeLayout(False)

	End Sub

End Class
