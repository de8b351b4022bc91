Partial Class OrganizationalForms
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lstOrgForms As System.Windows.Forms.ListBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdSearch As System.Windows.Forms.Button
    Friend WithEvents cboProfiles As System.Windows.Forms.ComboBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cboProfiles = New System.Windows.Forms.ComboBox
        Me.lstOrgForms = New System.Windows.Forms.ListBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdSearch = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'GroupBox9
        '
        Me.GroupBox9.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.GroupBox9.Location = New System.Drawing.Point(10, 280)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(224, 8)
        Me.GroupBox9.TabIndex = 21
        Me.GroupBox9.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label2.Location = New System.Drawing.Point(10, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 17)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "Mail Profile:"
        '
        'cboProfiles
        '
        Me.cboProfiles.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboProfiles.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cboProfiles.Location = New System.Drawing.Point(10, 25)
        Me.cboProfiles.Name = "cboProfiles"
        Me.cboProfiles.Size = New System.Drawing.Size(224, 21)
        Me.cboProfiles.TabIndex = 24
        '
        'lstOrgForms
        '
        Me.lstOrgForms.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lstOrgForms.HorizontalScrollbar = True
        Me.lstOrgForms.Location = New System.Drawing.Point(10, 105)
        Me.lstOrgForms.Name = "lstOrgForms"
        Me.lstOrgForms.Size = New System.Drawing.Size(224, 173)
        Me.lstOrgForms.Sorted = True
        Me.lstOrgForms.TabIndex = 25
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label3.Location = New System.Drawing.Point(10, 85)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(110, 17)
        Me.Label3.TabIndex = 26
        Me.Label3.Text = "Organizational Forms"
        '
        'cmdOK
        '
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdOK.Location = New System.Drawing.Point(75, 295)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 28
        Me.cmdOK.Text = "&OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdCancel.Location = New System.Drawing.Point(155, 295)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 29
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdSearch
        '
        Me.cmdSearch.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdSearch.Location = New System.Drawing.Point(155, 55)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.TabIndex = 30
        Me.cmdSearch.Text = "&Search"
        '
        'OrganizationalForms
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(244, 325)
        Me.Controls.Add(Me.cmdSearch)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lstOrgForms)
        Me.Controls.Add(Me.cboProfiles)
        Me.Controls.Add(Me.GroupBox9)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OrganizationalForms"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Organizational Forms"
        Me.ResumeLayout(False)

    End Sub

End Class
