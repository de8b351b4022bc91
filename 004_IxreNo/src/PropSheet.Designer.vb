Partial Class PropSheet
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
    Friend WithEvents K2Tree As System.Windows.Forms.TreeView
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Cancel_cmd As System.Windows.Forms.Button
    Friend WithEvents Help_cmd As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents OK_cmd As System.Windows.Forms.Button
    Friend WithEvents cmdApply As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(PropSheet))
        Me.K2Tree = New System.Windows.Forms.TreeView
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Cancel_cmd = New System.Windows.Forms.Button
        Me.Help_cmd = New System.Windows.Forms.Button
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.OK_cmd = New System.Windows.Forms.Button
        Me.cmdApply = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'K2Tree
        '
        Me.K2Tree.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.K2Tree.ImageIndex = -1
        Me.K2Tree.Location = New System.Drawing.Point(8, 8)
        Me.K2Tree.Name = "K2Tree"
        Me.K2Tree.Scrollable = False
        Me.K2Tree.SelectedImageIndex = -1
        Me.K2Tree.ShowLines = False
        Me.K2Tree.ShowPlusMinus = False
        Me.K2Tree.ShowRootLines = False
        Me.K2Tree.Size = New System.Drawing.Size(168, 397)
        Me.K2Tree.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.GroupBox1.Location = New System.Drawing.Point(192, 400)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(496, 5)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'Cancel_cmd
        '
        Me.Cancel_cmd.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_cmd.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Cancel_cmd.Location = New System.Drawing.Point(529, 416)
        Me.Cancel_cmd.Name = "Cancel_cmd"
        Me.Cancel_cmd.TabIndex = 4
        Me.Cancel_cmd.Text = "&Cancel"
        '
        'Help_cmd
        '
        Me.Help_cmd.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Help_cmd.Location = New System.Drawing.Point(8, 416)
        Me.Help_cmd.Name = "Help_cmd"
        Me.Help_cmd.TabIndex = 2
        Me.Help_cmd.Text = "&Help"
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'Panel1
        '
        Me.Panel1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Panel1.Location = New System.Drawing.Point(192, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(496, 384)
        Me.Panel1.TabIndex = 1
        '
        'OK_cmd
        '
        Me.OK_cmd.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.OK_cmd.Location = New System.Drawing.Point(446, 416)
        Me.OK_cmd.Name = "OK_cmd"
        Me.OK_cmd.TabIndex = 3
        Me.OK_cmd.Text = "&OK"
        '
        'cmdApply
        '
        Me.cmdApply.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdApply.Location = New System.Drawing.Point(613, 416)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.TabIndex = 5
        Me.cmdApply.Text = "&Apply"
        '
        'PropSheet
        '
        Me.AcceptButton = Me.OK_cmd
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.Cancel_cmd
        Me.ClientSize = New System.Drawing.Size(704, 460)
        Me.Controls.Add(Me.cmdApply)
        Me.Controls.Add(Me.Help_cmd)
        Me.Controls.Add(Me.Cancel_cmd)
        Me.Controls.Add(Me.OK_cmd)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.K2Tree)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PropSheet"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "PropSheet"
        Me.ResumeLayout(False)

    End Sub

End Class
