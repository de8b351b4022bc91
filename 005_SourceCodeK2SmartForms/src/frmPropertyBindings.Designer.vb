Partial Public Class frmPropertyBindings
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

    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents tvData As System.Windows.Forms.TreeView
    Friend WithEvents imlData As System.Windows.Forms.ImageList
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optBound As System.Windows.Forms.RadioButton
    Friend WithEvents optUnBound As System.Windows.Forms.RadioButton
    Friend WithEvents pnlUnBound As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtData As System.Windows.Forms.TextBox
    Friend WithEvents mnuPopup As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuAddDataField As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAddXMLDataField As System.Windows.Forms.MenuItem

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.tvData = New System.Windows.Forms.TreeView
        Me.imlData = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.optBound = New System.Windows.Forms.RadioButton
        Me.optUnBound = New System.Windows.Forms.RadioButton
        Me.pnlUnBound = New System.Windows.Forms.Panel
        Me.txtData = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.mnuPopup = New System.Windows.Forms.ContextMenu
        Me.mnuAddDataField = New System.Windows.Forms.MenuItem
        Me.mnuAddXMLDataField = New System.Windows.Forms.MenuItem
        Me.pnlUnBound.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(150, 397)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(72, 24)
        Me.cmdCancel.TabIndex = 17
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdOK.Location = New System.Drawing.Point(66, 397)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(72, 24)
        Me.cmdOK.TabIndex = 16
        Me.cmdOK.Text = "O&K"
        '
        'tvData
        '
        Me.tvData.Enabled = False
        Me.tvData.HideSelection = False
        Me.tvData.ImageList = Me.imlData
        Me.tvData.Location = New System.Drawing.Point(12, 25)
        Me.tvData.Name = "tvData"
        Me.tvData.Size = New System.Drawing.Size(210, 275)
        Me.tvData.TabIndex = 13
        '
        'imlData
        '
        Me.imlData.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imlData.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlData.TransparentColor = System.Drawing.Color.Transparent
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(12, 306)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(210, 8)
        Me.GroupBox1.TabIndex = 12
        Me.GroupBox1.TabStop = False
        '
        'optBound
        '
        Me.optBound.Location = New System.Drawing.Point(12, 9)
        Me.optBound.Name = "optBound"
        Me.optBound.Size = New System.Drawing.Size(200, 16)
        Me.optBound.TabIndex = 10
        Me.optBound.Text = "Bound"
        '
        'optUnBound
        '
        Me.optUnBound.Checked = True
        Me.optUnBound.Location = New System.Drawing.Point(12, 325)
        Me.optUnBound.Name = "optUnBound"
        Me.optUnBound.Size = New System.Drawing.Size(192, 16)
        Me.optUnBound.TabIndex = 11
        Me.optUnBound.TabStop = True
        Me.optUnBound.Text = "Un Bound"
        '
        'pnlUnBound
        '
        Me.pnlUnBound.Controls.Add(Me.txtData)
        Me.pnlUnBound.Controls.Add(Me.Label1)
        Me.pnlUnBound.Location = New System.Drawing.Point(12, 336)
        Me.pnlUnBound.Name = "pnlUnBound"
        Me.pnlUnBound.Size = New System.Drawing.Size(216, 60)
        Me.pnlUnBound.TabIndex = 18
        '
        'txtData
        '
        Me.txtData.Location = New System.Drawing.Point(0, 24)
        Me.txtData.Name = "txtData"
        Me.txtData.Size = New System.Drawing.Size(210, 20)
        Me.txtData.TabIndex = 18
        Me.txtData.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(0, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 12)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Value:"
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
        'frmPropertyBindings
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(234, 431)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.tvData)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.optBound)
        Me.Controls.Add(Me.optUnBound)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.pnlUnBound)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPropertyBindings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Property Bindings"
        Me.pnlUnBound.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
