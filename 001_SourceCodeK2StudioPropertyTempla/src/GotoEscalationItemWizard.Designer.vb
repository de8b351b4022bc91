<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GotoEscalationItemWizard
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents OpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents optGotoActivity As System.Windows.Forms.RadioButton
    Friend WithEvents cboActivity As System.Windows.Forms.ComboBox
    Friend WithEvents optExpireActivity As System.Windows.Forms.RadioButton
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.OpenFile = New System.Windows.Forms.OpenFileDialog
        Me.Label1 = New System.Windows.Forms.Label
        Me.optGotoActivity = New System.Windows.Forms.RadioButton
        Me.optExpireActivity = New System.Windows.Forms.RadioButton
        Me.cboActivity = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(120, 32)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(408, 4)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(24, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Goto Escalation "
        '
        'optGotoActivity
        '
        Me.optGotoActivity.Location = New System.Drawing.Point(32, 56)
        Me.optGotoActivity.Name = "optGotoActivity"
        Me.optGotoActivity.TabIndex = 1
        Me.optGotoActivity.Text = "Goto Activity"
        '
        'optExpireActivity
        '
        Me.optExpireActivity.Location = New System.Drawing.Point(32, 96)
        Me.optExpireActivity.Name = "optExpireActivity"
        Me.optExpireActivity.TabIndex = 3
        Me.optExpireActivity.Text = "Expire Activity"
        '
        'cboActivity
        '
        Me.cboActivity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboActivity.Location = New System.Drawing.Point(136, 58)
        Me.cboActivity.Name = "cboActivity"
        Me.cboActivity.Size = New System.Drawing.Size(200, 21)
        Me.cboActivity.Sorted = True
        Me.cboActivity.TabIndex = 2
        '
        'GotoEscalationItemWizard
        '
        Me.Controls.Add(Me.cboActivity)
        Me.Controls.Add(Me.optExpireActivity)
        Me.Controls.Add(Me.optGotoActivity)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "GotoEscalationItemWizard"
        Me.Size = New System.Drawing.Size(552, 256)
        Me.ResumeLayout(False)

    End Sub

End Class
