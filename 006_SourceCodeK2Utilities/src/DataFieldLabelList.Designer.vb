Partial Class DataFieldLabelList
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
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lstLabels As System.Windows.Forms.ListView
    Friend WithEvents LabelContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuDeleteLabel As System.Windows.Forms.MenuItem
    Friend WithEvents cmdDelete As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.lstLabels = New System.Windows.Forms.ListView
        Me.LabelContextMenu = New System.Windows.Forms.ContextMenu
        Me.mnuDeleteLabel = New System.Windows.Forms.MenuItem
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'GroupBox9
        '
        Me.GroupBox9.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.GroupBox9.Location = New System.Drawing.Point(10, 420)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(725, 5)
        Me.GroupBox9.TabIndex = 24
        Me.GroupBox9.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdCancel.Location = New System.Drawing.Point(665, 435)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "&Close"
        '
        'lstLabels
        '
        Me.lstLabels.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lstLabels.FullRowSelect = True
        Me.lstLabels.Location = New System.Drawing.Point(8, 10)
        Me.lstLabels.Name = "lstLabels"
        Me.lstLabels.Size = New System.Drawing.Size(732, 405)
        Me.lstLabels.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lstLabels.TabIndex = 0
        Me.lstLabels.View = System.Windows.Forms.View.Details
        '
        'LabelContextMenu
        '
        Me.LabelContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDeleteLabel})
        '
        'mnuDeleteLabel
        '
        Me.mnuDeleteLabel.Index = 0
        Me.mnuDeleteLabel.Text = "Delete Data Field Label"
        '
        'cmdDelete
        '
        Me.cmdDelete.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdDelete.Location = New System.Drawing.Point(570, 435)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(85, 23)
        Me.cmdDelete.TabIndex = 1
        Me.cmdDelete.Text = "&Delete Label"
        '
        'DataFieldLabelList
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(749, 465)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.lstLabels)
        Me.Controls.Add(Me.GroupBox9)
        Me.Controls.Add(Me.cmdCancel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DataFieldLabelList"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "K2 String Format Label List"
        Me.ResumeLayout(False)

    End Sub

End Class
