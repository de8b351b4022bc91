Option Strict On
Option Explicit On
Partial Public Class ucIPCAuth
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblDomain As System.Windows.Forms.Label
    Public WithEvents lblPassword As System.Windows.Forms.Label
    Public WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtDomain As System.Windows.Forms.TextBox
    Friend WithEvents optIntegrated As System.Windows.Forms.RadioButton
    Friend WithEvents optClearText As System.Windows.Forms.RadioButton
    Friend WithEvents txtConString As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents optAuthWindows As System.Windows.Forms.RadioButton
    Friend WithEvents optAuthExt As System.Windows.Forms.RadioButton
    Friend WithEvents gbpWindows As System.Windows.Forms.GroupBox
    Friend WithEvents gbpExternal As System.Windows.Forms.GroupBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents optAnonymous As System.Windows.Forms.RadioButton
    Friend WithEvents optOriginator As System.Windows.Forms.RadioButton
    Friend WithEvents optConString As System.Windows.Forms.RadioButton
    Friend WithEvents optExOriginator As System.Windows.Forms.RadioButton
    Friend WithEvents optExAnonymous As System.Windows.Forms.RadioButton
    Friend WithEvents cboSecPac As System.Windows.Forms.ComboBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblDomain = New System.Windows.Forms.Label
        Me.lblPassword = New System.Windows.Forms.Label
        Me.lblUserName = New System.Windows.Forms.Label
        Me.txtUser = New System.Windows.Forms.TextBox
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.txtDomain = New System.Windows.Forms.TextBox
        Me.optIntegrated = New System.Windows.Forms.RadioButton
        Me.optClearText = New System.Windows.Forms.RadioButton
        Me.txtConString = New System.Windows.Forms.TextBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.optAuthWindows = New System.Windows.Forms.RadioButton
        Me.optAuthExt = New System.Windows.Forms.RadioButton
        Me.gbpWindows = New System.Windows.Forms.GroupBox
        Me.cboSecPac = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.optAnonymous = New System.Windows.Forms.RadioButton
        Me.optOriginator = New System.Windows.Forms.RadioButton
        Me.gbpExternal = New System.Windows.Forms.GroupBox
        Me.optExAnonymous = New System.Windows.Forms.RadioButton
        Me.optExOriginator = New System.Windows.Forms.RadioButton
        Me.optConString = New System.Windows.Forms.RadioButton
        Me.Panel1.SuspendLayout()
        Me.gbpWindows.SuspendLayout()
        Me.gbpExternal.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(24, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(183, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Enter Connection Information"
        '
        'lblDomain
        '
        Me.lblDomain.AutoSize = True
        Me.lblDomain.BackColor = System.Drawing.SystemColors.Control
        Me.lblDomain.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDomain.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDomain.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDomain.Location = New System.Drawing.Point(32, 116)
        Me.lblDomain.Name = "lblDomain"
        Me.lblDomain.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDomain.Size = New System.Drawing.Size(46, 17)
        Me.lblDomain.TabIndex = 9
        Me.lblDomain.Text = "Domain:"
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.BackColor = System.Drawing.SystemColors.Control
        Me.lblPassword.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPassword.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPassword.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPassword.Location = New System.Drawing.Point(32, 92)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPassword.Size = New System.Drawing.Size(55, 17)
        Me.lblPassword.TabIndex = 7
        Me.lblPassword.Text = "Password:"
        '
        'lblUserName
        '
        Me.lblUserName.AutoSize = True
        Me.lblUserName.BackColor = System.Drawing.SystemColors.Control
        Me.lblUserName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUserName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUserName.Location = New System.Drawing.Point(32, 68)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUserName.Size = New System.Drawing.Size(63, 17)
        Me.lblUserName.TabIndex = 5
        Me.lblUserName.Text = "User Name:"
        '
        'txtUser
        '
        Me.txtUser.Enabled = False
        Me.txtUser.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUser.Location = New System.Drawing.Point(128, 66)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(264, 21)
        Me.txtUser.TabIndex = 6
        Me.txtUser.Text = ""
        '
        'txtPassword
        '
        Me.txtPassword.Enabled = False
        Me.txtPassword.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPassword.Location = New System.Drawing.Point(128, 90)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(264, 21)
        Me.txtPassword.TabIndex = 8
        Me.txtPassword.Text = ""
        '
        'txtDomain
        '
        Me.txtDomain.Enabled = False
        Me.txtDomain.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDomain.Location = New System.Drawing.Point(128, 114)
        Me.txtDomain.Name = "txtDomain"
        Me.txtDomain.Size = New System.Drawing.Size(264, 21)
        Me.txtDomain.TabIndex = 10
        Me.txtDomain.Text = ""
        '
        'optIntegrated
        '
        Me.optIntegrated.Checked = True
        Me.optIntegrated.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optIntegrated.Location = New System.Drawing.Point(16, 21)
        Me.optIntegrated.Name = "optIntegrated"
        Me.optIntegrated.Size = New System.Drawing.Size(232, 16)
        Me.optIntegrated.TabIndex = 1
        Me.optIntegrated.TabStop = True
        Me.optIntegrated.Text = "Use Integrated Windows Authentication"
        '
        'optClearText
        '
        Me.optClearText.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optClearText.Location = New System.Drawing.Point(16, 45)
        Me.optClearText.Name = "optClearText"
        Me.optClearText.Size = New System.Drawing.Size(216, 16)
        Me.optClearText.TabIndex = 3
        Me.optClearText.Text = "Specify User Information in Clear Text"
        '
        'txtConString
        '
        Me.txtConString.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtConString.Location = New System.Drawing.Point(16, 40)
        Me.txtConString.Multiline = True
        Me.txtConString.Name = "txtConString"
        Me.txtConString.Size = New System.Drawing.Size(376, 40)
        Me.txtConString.TabIndex = 14
        Me.txtConString.Text = ""
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.optAuthWindows)
        Me.Panel1.Controls.Add(Me.optAuthExt)
        Me.Panel1.Location = New System.Drawing.Point(24, 40)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(408, 32)
        Me.Panel1.TabIndex = 15
        '
        'optAuthWindows
        '
        Me.optAuthWindows.Checked = True
        Me.optAuthWindows.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAuthWindows.Location = New System.Drawing.Point(0, 8)
        Me.optAuthWindows.Name = "optAuthWindows"
        Me.optAuthWindows.Size = New System.Drawing.Size(144, 16)
        Me.optAuthWindows.TabIndex = 3
        Me.optAuthWindows.TabStop = True
        Me.optAuthWindows.Text = "Windows Authentication"
        '
        'optAuthExt
        '
        Me.optAuthExt.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAuthExt.Location = New System.Drawing.Point(168, 8)
        Me.optAuthExt.Name = "optAuthExt"
        Me.optAuthExt.Size = New System.Drawing.Size(156, 16)
        Me.optAuthExt.TabIndex = 4
        Me.optAuthExt.Text = "External Authentication"
        '
        'gbpWindows
        '
        Me.gbpWindows.Controls.Add(Me.cboSecPac)
        Me.gbpWindows.Controls.Add(Me.Label2)
        Me.gbpWindows.Controls.Add(Me.optAnonymous)
        Me.gbpWindows.Controls.Add(Me.optOriginator)
        Me.gbpWindows.Controls.Add(Me.lblPassword)
        Me.gbpWindows.Controls.Add(Me.lblUserName)
        Me.gbpWindows.Controls.Add(Me.txtUser)
        Me.gbpWindows.Controls.Add(Me.txtPassword)
        Me.gbpWindows.Controls.Add(Me.optIntegrated)
        Me.gbpWindows.Controls.Add(Me.optClearText)
        Me.gbpWindows.Controls.Add(Me.txtDomain)
        Me.gbpWindows.Controls.Add(Me.lblDomain)
        Me.gbpWindows.Location = New System.Drawing.Point(24, 70)
        Me.gbpWindows.Name = "gbpWindows"
        Me.gbpWindows.Size = New System.Drawing.Size(408, 194)
        Me.gbpWindows.TabIndex = 16
        Me.gbpWindows.TabStop = False
        '
        'cboSecPac
        '
        Me.cboSecPac.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSecPac.Items.AddRange(New Object() {"Kerberos", "Kerberos,NTLM", "NTLM", "NTLM,Kerberos"})
        Me.cboSecPac.Location = New System.Drawing.Point(128, 141)
        Me.cboSecPac.Name = "cboSecPac"
        Me.cboSecPac.Size = New System.Drawing.Size(144, 21)
        Me.cboSecPac.TabIndex = 16
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(16, 143)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(93, 17)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Security Package:"
        '
        'optAnonymous
        '
        Me.optAnonymous.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAnonymous.Location = New System.Drawing.Point(16, 170)
        Me.optAnonymous.Name = "optAnonymous"
        Me.optAnonymous.Size = New System.Drawing.Size(96, 16)
        Me.optAnonymous.TabIndex = 14
        Me.optAnonymous.Text = "Anonymous"
        '
        'optOriginator
        '
        Me.optOriginator.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optOriginator.Location = New System.Drawing.Point(128, 170)
        Me.optOriginator.Name = "optOriginator"
        Me.optOriginator.Size = New System.Drawing.Size(80, 16)
        Me.optOriginator.TabIndex = 13
        Me.optOriginator.Text = "Originator"
        '
        'gbpExternal
        '
        Me.gbpExternal.Controls.Add(Me.optExAnonymous)
        Me.gbpExternal.Controls.Add(Me.optExOriginator)
        Me.gbpExternal.Controls.Add(Me.txtConString)
        Me.gbpExternal.Controls.Add(Me.optConString)
        Me.gbpExternal.Location = New System.Drawing.Point(24, 70)
        Me.gbpExternal.Name = "gbpExternal"
        Me.gbpExternal.Size = New System.Drawing.Size(408, 194)
        Me.gbpExternal.TabIndex = 0
        Me.gbpExternal.TabStop = False
        '
        'optExAnonymous
        '
        Me.optExAnonymous.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optExAnonymous.Location = New System.Drawing.Point(16, 88)
        Me.optExAnonymous.Name = "optExAnonymous"
        Me.optExAnonymous.Size = New System.Drawing.Size(96, 16)
        Me.optExAnonymous.TabIndex = 16
        Me.optExAnonymous.Text = "Anonymous"
        '
        'optExOriginator
        '
        Me.optExOriginator.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optExOriginator.Location = New System.Drawing.Point(16, 112)
        Me.optExOriginator.Name = "optExOriginator"
        Me.optExOriginator.Size = New System.Drawing.Size(80, 16)
        Me.optExOriginator.TabIndex = 15
        Me.optExOriginator.Text = "Originator"
        '
        'optConString
        '
        Me.optConString.Checked = True
        Me.optConString.Location = New System.Drawing.Point(16, 21)
        Me.optConString.Name = "optConString"
        Me.optConString.Size = New System.Drawing.Size(120, 16)
        Me.optConString.TabIndex = 17
        Me.optConString.TabStop = True
        Me.optConString.Text = "Connection String"
        '
        'ucIPCAuth
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.gbpWindows)
        Me.Controls.Add(Me.gbpExternal)
        Me.Name = "ucIPCAuth"
        Me.Size = New System.Drawing.Size(480, 288)
        Me.Panel1.ResumeLayout(False)
        Me.gbpWindows.ResumeLayout(False)
        Me.gbpExternal.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
