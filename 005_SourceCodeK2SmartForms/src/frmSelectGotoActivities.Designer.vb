Partial Class frmSelectGotoActivities
    Inherits System.Windows.Forms.Form

	'Form remplace la méthode Dispose pour nettoyer la liste des composants.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Requise par le Concepteur Windows Form
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents tvActivity As System.Windows.Forms.TreeView
    Friend WithEvents imlActivity As System.Windows.Forms.ImageList
    Dim components As System.ComponentModel.IContainer 'REQUIRED BY WINDOWS FORM DESIGNER
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.tvActivity = New System.Windows.Forms.TreeView
        Me.imlActivity = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(144, 348)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(72, 24)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(60, 348)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(72, 24)
        Me.cmdOK.TabIndex = 7
        Me.cmdOK.Text = "O&K"
        '
        'tvActivity
        '
        Me.tvActivity.CheckBoxes = True
        Me.tvActivity.ImageList = Me.imlActivity
        Me.tvActivity.Location = New System.Drawing.Point(12, 12)
        Me.tvActivity.Name = "tvActivity"
        Me.tvActivity.ShowLines = False
        Me.tvActivity.ShowPlusMinus = False
        Me.tvActivity.ShowRootLines = False
        Me.tvActivity.Size = New System.Drawing.Size(204, 324)
        Me.tvActivity.Sorted = True
        Me.tvActivity.TabIndex = 9
        '
        'imlActivity
        '
        Me.imlActivity.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imlActivity.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlActivity.TransparentColor = System.Drawing.Color.Transparent
        '
        'frmSelectGotoActivities
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(228, 383)
        Me.Controls.Add(Me.tvActivity)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmSelectGotoActivities"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)

    End Sub

End Class
