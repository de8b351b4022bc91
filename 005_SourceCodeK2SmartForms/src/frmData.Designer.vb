Partial Class frmData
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
    Friend WithEvents imlData As System.Windows.Forms.ImageList
    Friend WithEvents tvData As System.Windows.Forms.TreeView
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents mnuPopup As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuAddDataField As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAddXMLDataField As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.imlData = New System.Windows.Forms.ImageList(Me.components)
        Me.tvData = New System.Windows.Forms.TreeView
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.mnuPopup = New System.Windows.Forms.ContextMenu
        Me.mnuAddDataField = New System.Windows.Forms.MenuItem
        Me.mnuAddXMLDataField = New System.Windows.Forms.MenuItem
        Me.SuspendLayout()
        '
        'imlData
        '
        Me.imlData.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imlData.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlData.TransparentColor = System.Drawing.Color.Transparent
        '
        'tvData
        '
        Me.tvData.HideSelection = False
        Me.tvData.ImageList = Me.imlData
        Me.tvData.Location = New System.Drawing.Point(12, 12)
        Me.tvData.Name = "tvData"
        Me.tvData.Size = New System.Drawing.Size(204, 324)
        Me.tvData.TabIndex = 5
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(144, 348)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(72, 24)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdOK.Enabled = False
        Me.cmdOK.Location = New System.Drawing.Point(60, 348)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(72, 24)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "O&K"
        '
        'mnuPopup
        '
        Me.mnuPopup.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAddDataField, Me.mnuAddXMLDataField})
        '
        'mnuAddDataField
        '
        Me.mnuAddDataField.Index = 0
        Me.mnuAddDataField.ShowShortcut = False
        Me.mnuAddDataField.Text = "Add New Data Field"
        '
        'mnuAddXMLDataField
        '
        Me.mnuAddXMLDataField.Index = 1
        Me.mnuAddXMLDataField.Text = "Add XML Data Field"
        '
        'frmData
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(228, 383)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.tvData)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(176, 176)
        Me.Name = "frmData"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DataField"
        Me.ResumeLayout(False)

    End Sub

End Class
