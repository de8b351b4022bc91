<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RedirectEscalationItem
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblDomain As System.Windows.Forms.Label
    Friend WithEvents txtDomain As System.Windows.Forms.TextBox
    Friend WithEvents tvDest As SourceCode.K2Utilities.DestinationTreeView
    Friend WithEvents cmdNewDest As System.Windows.Forms.Button
    Friend WithEvents cmdAddDest As System.Windows.Forms.Button
    Friend WithEvents chkAllTrue As System.Windows.Forms.CheckBox
    Friend WithEvents grpCodeGen As System.Windows.Forms.GroupBox
    Friend WithEvents cmdGenCode As System.Windows.Forms.Button
    Friend WithEvents optGUI As System.Windows.Forms.RadioButton
    Friend WithEvents optCode As System.Windows.Forms.RadioButton
    Friend WithEvents cmdEditCode As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblDomain = New System.Windows.Forms.Label
        Me.txtDomain = New System.Windows.Forms.TextBox
        Me.tvDest = New SourceCode.K2Utilities.DestinationTreeView
        Me.cmdNewDest = New System.Windows.Forms.Button
        Me.cmdAddDest = New System.Windows.Forms.Button
        Me.chkAllTrue = New System.Windows.Forms.CheckBox
        Me.grpCodeGen = New System.Windows.Forms.GroupBox
        Me.cmdGenCode = New System.Windows.Forms.Button
        Me.optGUI = New System.Windows.Forms.RadioButton
        Me.optCode = New System.Windows.Forms.RadioButton
        Me.cmdEditCode = New System.Windows.Forms.Button
        Me.grpCodeGen.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label1.Location = New System.Drawing.Point(2, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(135, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Redirect Escalation Action "
        '
        'GroupBox1
        '
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.GroupBox1.Location = New System.Drawing.Point(140, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(356, 3)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        '
        'lblDomain
        '
        Me.lblDomain.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lblDomain.Location = New System.Drawing.Point(2, 28)
        Me.lblDomain.Name = "lblDomain"
        Me.lblDomain.Size = New System.Drawing.Size(56, 16)
        Me.lblDomain.TabIndex = 1
        Me.lblDomain.Text = "Domain:"
        '
        'txtDomain
        '
        Me.txtDomain.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtDomain.Location = New System.Drawing.Point(64, 24)
        Me.txtDomain.Name = "txtDomain"
        Me.txtDomain.Size = New System.Drawing.Size(432, 21)
        Me.txtDomain.TabIndex = 2
        '
        'tvDest
        '
        Me.tvDest.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.tvDest.HideSelection = False
        Me.tvDest.Location = New System.Drawing.Point(2, 52)
        Me.tvDest.Name = "tvDest"
        Me.tvDest.Size = New System.Drawing.Size(494, 168)
        Me.tvDest.TabIndex = 3
        '
        'cmdNewDest
        '
        Me.cmdNewDest.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdNewDest.Location = New System.Drawing.Point(2, 226)
        Me.cmdNewDest.Name = "cmdNewDest"
        Me.cmdNewDest.Size = New System.Drawing.Size(104, 23)
        Me.cmdNewDest.TabIndex = 4
        Me.cmdNewDest.Text = "&New Destination"
        '
        'cmdAddDest
        '
        Me.cmdAddDest.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdAddDest.Location = New System.Drawing.Point(112, 226)
        Me.cmdAddDest.Name = "cmdAddDest"
        Me.cmdAddDest.Size = New System.Drawing.Size(104, 23)
        Me.cmdAddDest.TabIndex = 5
        Me.cmdAddDest.Text = "&Find and Add..."
        '
        'chkAllTrue
        '
        Me.chkAllTrue.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.chkAllTrue.Location = New System.Drawing.Point(2, 254)
        Me.chkAllTrue.Name = "chkAllTrue"
        Me.chkAllTrue.Size = New System.Drawing.Size(494, 20)
        Me.chkAllTrue.TabIndex = 6
        Me.chkAllTrue.Text = "Send to every destination whose rule is true (otherwise only the first)"
        '
        'grpCodeGen
        '
        Me.grpCodeGen.Controls.Add(Me.cmdGenCode)
        Me.grpCodeGen.Controls.Add(Me.optGUI)
        Me.grpCodeGen.Controls.Add(Me.optCode)
        Me.grpCodeGen.Controls.Add(Me.cmdEditCode)
        Me.grpCodeGen.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.grpCodeGen.Location = New System.Drawing.Point(2, 296)
        Me.grpCodeGen.Name = "grpCodeGen"
        Me.grpCodeGen.Size = New System.Drawing.Size(494, 48)
        Me.grpCodeGen.TabIndex = 70
        Me.grpCodeGen.TabStop = False
        '
        'cmdGenCode
        '
        Me.cmdGenCode.Font = New System.Drawing.Font("Tahoma", 8.25!)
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
        'cmdEditCode
        '
        Me.cmdEditCode.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdEditCode.Location = New System.Drawing.Point(384, 16)
        Me.cmdEditCode.Name = "cmdEditCode"
        Me.cmdEditCode.Size = New System.Drawing.Size(92, 23)
        Me.cmdEditCode.TabIndex = 69
        Me.cmdEditCode.Text = "&Edit Code"
        '
        'RedirectEscalationItem
        '
        Me.Controls.Add(Me.grpCodeGen)
        Me.Controls.Add(Me.chkAllTrue)
        Me.Controls.Add(Me.cmdAddDest)
        Me.Controls.Add(Me.cmdNewDest)
        Me.Controls.Add(Me.tvDest)
        Me.Controls.Add(Me.txtDomain)
        Me.Controls.Add(Me.lblDomain)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Name = "RedirectEscalationItem"
        Me.Size = New System.Drawing.Size(504, 352)
        Me.grpCodeGen.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
