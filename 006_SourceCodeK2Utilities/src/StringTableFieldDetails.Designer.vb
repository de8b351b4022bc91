Partial Class StringTableFieldDetails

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
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtExportServerName As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtValue As System.Windows.Forms.TextBox
    Friend WithEvents txtReplaceWith As System.Windows.Forms.TextBox
    Friend WithEvents chkUpdateEntryForAllServers As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtExportServerName = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtValue = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtReplaceWith = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkUpdateEntryForAllServers = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'GroupBox9
        '
        Me.GroupBox9.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.GroupBox9.Location = New System.Drawing.Point(10, 175)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(215, 5)
        Me.GroupBox9.TabIndex = 24
        Me.GroupBox9.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdCancel.Location = New System.Drawing.Point(121, 220)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdOK.Location = New System.Drawing.Point(36, 220)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 4
        Me.cmdOK.Text = "&OK"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label1.Location = New System.Drawing.Point(10, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 17)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "Export Server:"
        '
        'txtExportServerName
        '
        Me.txtExportServerName.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtExportServerName.Location = New System.Drawing.Point(10, 30)
        Me.txtExportServerName.Name = "txtExportServerName"
        Me.txtExportServerName.Size = New System.Drawing.Size(215, 21)
        Me.txtExportServerName.TabIndex = 0
        Me.txtExportServerName.TabStop = False
        Me.txtExportServerName.Text = ""
        '
        'GroupBox1
        '
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 58)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(215, 5)
        Me.GroupBox1.TabIndex = 27
        Me.GroupBox1.TabStop = False
        '
        'txtValue
        '
        Me.txtValue.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtValue.Location = New System.Drawing.Point(10, 90)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New System.Drawing.Size(215, 21)
        Me.txtValue.TabIndex = 1
        Me.txtValue.Text = ""
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label2.Location = New System.Drawing.Point(8, 70)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(37, 17)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "Name:"
        '
        'txtReplaceWith
        '
        Me.txtReplaceWith.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtReplaceWith.Location = New System.Drawing.Point(10, 145)
        Me.txtReplaceWith.Name = "txtReplaceWith"
        Me.txtReplaceWith.Size = New System.Drawing.Size(215, 21)
        Me.txtReplaceWith.TabIndex = 2
        Me.txtReplaceWith.Text = ""
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label3.Location = New System.Drawing.Point(8, 125)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 17)
        Me.Label3.TabIndex = 30
        Me.Label3.Text = "Replace With:"
        '
        'chkUpdateEntryForAllServers
        '
        Me.chkUpdateEntryForAllServers.Checked = True
        Me.chkUpdateEntryForAllServers.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUpdateEntryForAllServers.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.chkUpdateEntryForAllServers.Location = New System.Drawing.Point(28, 185)
        Me.chkUpdateEntryForAllServers.Name = "chkUpdateEntryForAllServers"
        Me.chkUpdateEntryForAllServers.Size = New System.Drawing.Size(185, 24)
        Me.chkUpdateEntryForAllServers.TabIndex = 3
        Me.chkUpdateEntryForAllServers.Text = "Update\Add Entry for all Servers"
        '
        'StringTableFieldDetails
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(234, 250)
        Me.Controls.Add(Me.chkUpdateEntryForAllServers)
        Me.Controls.Add(Me.txtReplaceWith)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtValue)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtExportServerName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox9)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "StringTableFieldDetails"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add/Edit String Table Entry"
        Me.ResumeLayout(False)

    End Sub

End Class
