Partial Class frmSelectSTBRedirect
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents cmdYes As System.Windows.Forms.Button
    Friend WithEvents cmdNo As System.Windows.Forms.Button
    Friend WithEvents cboSTB As System.Windows.Forms.ComboBox
    Friend WithEvents lblPrompt As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cboDestinations As System.Windows.Forms.ComboBox
    Friend WithEvents txtLocationName As System.Windows.Forms.TextBox

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblPrompt = New System.Windows.Forms.Label()
        Me.cmdYes = New System.Windows.Forms.Button()
        Me.cmdNo = New System.Windows.Forms.Button()
        Me.cboSTB = New System.Windows.Forms.ComboBox()
        Me.cboDestinations = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtLocationName = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblPrompt
        '
        Me.lblPrompt.Location = New System.Drawing.Point(8, 12)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.Size = New System.Drawing.Size(296, 16)
        Me.lblPrompt.TabIndex = 0
        Me.lblPrompt.Text = "Prompt"
        '
        'cmdYes
        '
        Me.cmdYes.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdYes.Location = New System.Drawing.Point(144, 133)
        Me.cmdYes.Name = "cmdYes"
        Me.cmdYes.TabIndex = 1
        Me.cmdYes.Text = "&Ok"
        '
        'cmdNo
        '
        Me.cmdNo.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdNo.Location = New System.Drawing.Point(229, 133)
        Me.cmdNo.Name = "cmdNo"
        Me.cmdNo.TabIndex = 2
        Me.cmdNo.Text = "&Cancel"
        '
        'cboSTB
        '
        Me.cboSTB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSTB.Location = New System.Drawing.Point(8, 56)
        Me.cboSTB.Name = "cboSTB"
        Me.cboSTB.Size = New System.Drawing.Size(280, 21)
        Me.cboSTB.TabIndex = 3
        '
        'cboDestinations
        '
        Me.cboDestinations.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDestinations.Location = New System.Drawing.Point(8, 24)
        Me.cboDestinations.Name = "cboDestinations"
        Me.cboDestinations.Size = New System.Drawing.Size(280, 21)
        Me.cboDestinations.Sorted = True
        Me.cboDestinations.TabIndex = 6
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtLocationName)
        Me.GroupBox1.Controls.Add(Me.cboSTB)
        Me.GroupBox1.Controls.Add(Me.cboDestinations)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 37)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(296, 88)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Location "
        '
        'txtLocationName
        '
        Me.txtLocationName.Location = New System.Drawing.Point(8, 24)
        Me.txtLocationName.Name = "txtLocationName"
        Me.txtLocationName.Size = New System.Drawing.Size(280, 21)
        Me.txtLocationName.TabIndex = 2
        Me.txtLocationName.Text = ""
        '
        'frmSelectSTBRedirect
        '
        Me.AcceptButton = Me.cmdYes
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdNo
        Me.ClientSize = New System.Drawing.Size(311, 165)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdNo)
        Me.Controls.Add(Me.cmdYes)
        Me.Controls.Add(Me.lblPrompt)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelectSTB"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "K2.net Studio"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
