<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GotoEscalationItem
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents OpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdEditCode As System.Windows.Forms.Button
    Friend WithEvents optGotoActivity As System.Windows.Forms.RadioButton
    Friend WithEvents cboActivity As System.Windows.Forms.ComboBox
    Friend WithEvents optExpireActivity As System.Windows.Forms.RadioButton
    Friend WithEvents cmdGenCode As System.Windows.Forms.Button
    Friend WithEvents optGUI As System.Windows.Forms.RadioButton
    Friend WithEvents optCode As System.Windows.Forms.RadioButton
    Friend WithEvents grpCodeGen As System.Windows.Forms.GroupBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cmdEditCode = New System.Windows.Forms.Button
        Me.OpenFile = New System.Windows.Forms.OpenFileDialog
        Me.Label1 = New System.Windows.Forms.Label
        Me.optGotoActivity = New System.Windows.Forms.RadioButton
        Me.optExpireActivity = New System.Windows.Forms.RadioButton
        Me.cboActivity = New System.Windows.Forms.ComboBox
        Me.grpCodeGen = New System.Windows.Forms.GroupBox
        Me.cmdGenCode = New System.Windows.Forms.Button
        Me.optGUI = New System.Windows.Forms.RadioButton
        Me.optCode = New System.Windows.Forms.RadioButton
        Me.GroupBox1.SuspendLayout()
        Me.grpCodeGen.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(494, 3)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(368, 3)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        '
        'cmdEditCode
        '
        Me.cmdEditCode.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEditCode.Location = New System.Drawing.Point(384, 16)
        Me.cmdEditCode.Name = "cmdEditCode"
        Me.cmdEditCode.Size = New System.Drawing.Size(92, 23)
        Me.cmdEditCode.TabIndex = 0
        Me.cmdEditCode.Text = "&Edit Code"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label1.Location = New System.Drawing.Point(2, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(119, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Goto Escalation Action "
        '
        'optGotoActivity
        '
        Me.optGotoActivity.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.optGotoActivity.Location = New System.Drawing.Point(2, 32)
        Me.optGotoActivity.Name = "optGotoActivity"
        Me.optGotoActivity.Size = New System.Drawing.Size(104, 16)
        Me.optGotoActivity.TabIndex = 1
        Me.optGotoActivity.Text = "Goto Activity"
        '
        'optExpireActivity
        '
        Me.optExpireActivity.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.optExpireActivity.Location = New System.Drawing.Point(2, 64)
        Me.optExpireActivity.Name = "optExpireActivity"
        Me.optExpireActivity.Size = New System.Drawing.Size(104, 16)
        Me.optExpireActivity.TabIndex = 3
        Me.optExpireActivity.Text = "Expire Activity"
        '
        'cboActivity
        '
        Me.cboActivity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboActivity.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cboActivity.Location = New System.Drawing.Point(112, 30)
        Me.cboActivity.Name = "cboActivity"
        Me.cboActivity.Size = New System.Drawing.Size(200, 21)
        Me.cboActivity.Sorted = True
        Me.cboActivity.TabIndex = 2
        '
        'grpCodeGen
        '
        Me.grpCodeGen.Controls.Add(Me.cmdGenCode)
        Me.grpCodeGen.Controls.Add(Me.optGUI)
        Me.grpCodeGen.Controls.Add(Me.optCode)
        Me.grpCodeGen.Controls.Add(Me.cmdEditCode)
        Me.grpCodeGen.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.grpCodeGen.Location = New System.Drawing.Point(2, 336)
        Me.grpCodeGen.Name = "grpCodeGen"
        Me.grpCodeGen.Size = New System.Drawing.Size(494, 48)
        Me.grpCodeGen.TabIndex = 70
        Me.grpCodeGen.TabStop = False
        '
        'cmdGenCode
        '
        Me.cmdGenCode.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdGenCode.Location = New System.Drawing.Point(285, 16)
        Me.cmdGenCode.Name = "cmdGenCode"
        Me.cmdGenCode.Size = New System.Drawing.Size(92, 23)
        Me.cmdGenCode.TabIndex = 68
        Me.cmdGenCode.Text = "&Generate Code"
        '
        'optGUI
        '
        Me.optGUI.Location = New System.Drawing.Point(24, 16)
        Me.optGUI.Name = "optGUI"
        Me.optGUI.Size = New System.Drawing.Size(72, 24)
        Me.optGUI.TabIndex = 66
        Me.optGUI.Text = "Use GUI"
        '
        'optCode
        '
        Me.optCode.Location = New System.Drawing.Point(104, 16)
        Me.optCode.Name = "optCode"
        Me.optCode.Size = New System.Drawing.Size(72, 24)
        Me.optCode.TabIndex = 67
        Me.optCode.Text = "Use Code"
        '
        'GotoEscalationItem
        '
        Me.Controls.Add(Me.grpCodeGen)
        Me.Controls.Add(Me.cboActivity)
        Me.Controls.Add(Me.optExpireActivity)
        Me.Controls.Add(Me.optGotoActivity)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Name = "GotoEscalationItem"
        Me.Size = New System.Drawing.Size(504, 384)
        Me.GroupBox1.ResumeLayout(False)
        Me.grpCodeGen.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
