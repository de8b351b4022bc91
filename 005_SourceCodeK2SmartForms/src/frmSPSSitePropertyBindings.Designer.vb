Partial Class frmSPSSitePropertyBindings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents imlData As System.Windows.Forms.ImageList
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents tvData As System.Windows.Forms.TreeView
    Friend WithEvents optBound As System.Windows.Forms.RadioButton
    Friend WithEvents optUnBound As System.Windows.Forms.RadioButton
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents tvLibrary As System.Windows.Forms.TreeView
    Friend WithEvents mnuPopup As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuAddDataField As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAddXMLDataField As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.imlData = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdOK = New System.Windows.Forms.Button
        Me.tvData = New System.Windows.Forms.TreeView
        Me.optBound = New System.Windows.Forms.RadioButton
        Me.optUnBound = New System.Windows.Forms.RadioButton
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.tvLibrary = New System.Windows.Forms.TreeView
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
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdOK.Location = New System.Drawing.Point(290, 394)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(72, 24)
        Me.cmdOK.TabIndex = 23
        Me.cmdOK.Text = "O&K"
        '
        'tvData
        '
        Me.tvData.Enabled = False
        Me.tvData.HideSelection = False
        Me.tvData.ImageList = Me.imlData
        Me.tvData.Location = New System.Drawing.Point(8, 24)
        Me.tvData.Name = "tvData"
        Me.tvData.Size = New System.Drawing.Size(210, 360)
        Me.tvData.TabIndex = 22
        '
        'optBound
        '
        Me.optBound.Location = New System.Drawing.Point(8, 8)
        Me.optBound.Name = "optBound"
        Me.optBound.Size = New System.Drawing.Size(200, 16)
        Me.optBound.TabIndex = 19
        Me.optBound.Text = "Bound"
        '
        'optUnBound
        '
        Me.optUnBound.Checked = True
        Me.optUnBound.Location = New System.Drawing.Point(232, 8)
        Me.optUnBound.Name = "optUnBound"
        Me.optUnBound.Size = New System.Drawing.Size(192, 16)
        Me.optUnBound.TabIndex = 20
        Me.optUnBound.TabStop = True
        Me.optUnBound.Text = "Un Bound Value"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(370, 394)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(72, 24)
        Me.cmdCancel.TabIndex = 24
        Me.cmdCancel.Text = "&Cancel"
        '
        'tvLibrary
        '
        Me.tvLibrary.HideSelection = False
        Me.tvLibrary.ImageList = Me.imlData
        Me.tvLibrary.Location = New System.Drawing.Point(232, 24)
        Me.tvLibrary.Name = "tvLibrary"
        Me.tvLibrary.PathSeparator = "/"
        Me.tvLibrary.Size = New System.Drawing.Size(208, 360)
        Me.tvLibrary.TabIndex = 25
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
        'frmSPSSitePropertyBindings
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(450, 423)
        Me.Controls.Add(Me.tvLibrary)
        Me.Controls.Add(Me.tvData)
        Me.Controls.Add(Me.optBound)
        Me.Controls.Add(Me.optUnBound)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmSPSSitePropertyBindings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SharePoint Site Property Bindings"
        Me.ResumeLayout(False)

    End Sub

End Class
