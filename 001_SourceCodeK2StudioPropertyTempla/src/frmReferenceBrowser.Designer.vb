Partial Class frmReferenceBrowser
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

    Friend WithEvents tbNET As System.Windows.Forms.TabPage
    Friend WithEvents tbCOM As System.Windows.Forms.TabPage
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents cmdSelect As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lstAssemblies As System.Windows.Forms.ListView
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents lstCom As System.Windows.Forms.ListView
    Friend WithEvents lstSelectedReferences As System.Windows.Forms.ListView
    Friend WithEvents FileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cmdRemoveReference As System.Windows.Forms.Button
    Friend WithEvents tbWeb As System.Windows.Forms.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtURL As System.Windows.Forms.TextBox
    Friend WithEvents cmdDiscover As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblFilePath As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkUseCredentials As System.Windows.Forms.CheckBox
    Friend WithEvents txtDomain As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tbNET = New System.Windows.Forms.TabPage
        Me.lstAssemblies = New System.Windows.Forms.ListView
        Me.tbCOM = New System.Windows.Forms.TabPage
        Me.lstCom = New System.Windows.Forms.ListView
        Me.tbWeb = New System.Windows.Forms.TabPage
        Me.txtDomain = New System.Windows.Forms.TextBox
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.txtUserName = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.chkUseCredentials = New System.Windows.Forms.CheckBox
        Me.lblName = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblFilePath = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmdDiscover = New System.Windows.Forms.Button
        Me.txtURL = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.cmdSelect = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdRemoveReference = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.lstSelectedReferences = New System.Windows.Forms.ListView
        Me.FileDialog = New System.Windows.Forms.OpenFileDialog
        Me.TabControl1.SuspendLayout()
        Me.tbNET.SuspendLayout()
        Me.tbCOM.SuspendLayout()
        Me.tbWeb.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tbNET)
        Me.TabControl1.Controls.Add(Me.tbCOM)
        Me.TabControl1.Controls.Add(Me.tbWeb)
        Me.TabControl1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(456, 240)
        Me.TabControl1.TabIndex = 0
        '
        'tbNET
        '
        Me.tbNET.Controls.Add(Me.lstAssemblies)
        Me.tbNET.Location = New System.Drawing.Point(4, 22)
        Me.tbNET.Name = "tbNET"
        Me.tbNET.Size = New System.Drawing.Size(448, 214)
        Me.tbNET.TabIndex = 0
        Me.tbNET.Text = ".NET"
        '
        'lstAssemblies
        '
        Me.lstAssemblies.AllowColumnReorder = True
        Me.lstAssemblies.FullRowSelect = True
        Me.lstAssemblies.Location = New System.Drawing.Point(8, 8)
        Me.lstAssemblies.Name = "lstAssemblies"
        Me.lstAssemblies.Size = New System.Drawing.Size(432, 192)
        Me.lstAssemblies.TabIndex = 0
        Me.lstAssemblies.View = System.Windows.Forms.View.Details
        '
        'tbCOM
        '
        Me.tbCOM.Controls.Add(Me.lstCom)
        Me.tbCOM.Location = New System.Drawing.Point(4, 22)
        Me.tbCOM.Name = "tbCOM"
        Me.tbCOM.Size = New System.Drawing.Size(448, 214)
        Me.tbCOM.TabIndex = 1
        Me.tbCOM.Text = "COM"
        '
        'lstCom
        '
        Me.lstCom.AllowColumnReorder = True
        Me.lstCom.FullRowSelect = True
        Me.lstCom.Location = New System.Drawing.Point(8, 8)
        Me.lstCom.Name = "lstCom"
        Me.lstCom.Size = New System.Drawing.Size(432, 192)
        Me.lstCom.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lstCom.TabIndex = 1
        Me.lstCom.View = System.Windows.Forms.View.Details
        '
        'tbWeb
        '
        Me.tbWeb.Controls.Add(Me.txtDomain)
        Me.tbWeb.Controls.Add(Me.txtPassword)
        Me.tbWeb.Controls.Add(Me.txtUserName)
        Me.tbWeb.Controls.Add(Me.Label7)
        Me.tbWeb.Controls.Add(Me.Label6)
        Me.tbWeb.Controls.Add(Me.Label4)
        Me.tbWeb.Controls.Add(Me.chkUseCredentials)
        Me.tbWeb.Controls.Add(Me.lblName)
        Me.tbWeb.Controls.Add(Me.Label5)
        Me.tbWeb.Controls.Add(Me.lblFilePath)
        Me.tbWeb.Controls.Add(Me.Label3)
        Me.tbWeb.Controls.Add(Me.cmdDiscover)
        Me.tbWeb.Controls.Add(Me.txtURL)
        Me.tbWeb.Controls.Add(Me.Label2)
        Me.tbWeb.Location = New System.Drawing.Point(4, 22)
        Me.tbWeb.Name = "tbWeb"
        Me.tbWeb.Size = New System.Drawing.Size(448, 214)
        Me.tbWeb.TabIndex = 2
        Me.tbWeb.Text = "WEB"
        '
        'txtDomain
        '
        Me.txtDomain.Enabled = False
        Me.txtDomain.Location = New System.Drawing.Point(184, 113)
        Me.txtDomain.Name = "txtDomain"
        Me.txtDomain.Size = New System.Drawing.Size(248, 21)
        Me.txtDomain.TabIndex = 13
        Me.txtDomain.Text = ""
        '
        'txtPassword
        '
        Me.txtPassword.Enabled = False
        Me.txtPassword.Location = New System.Drawing.Point(184, 89)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(248, 21)
        Me.txtPassword.TabIndex = 12
        Me.txtPassword.Text = ""
        '
        'txtUserName
        '
        Me.txtUserName.Enabled = False
        Me.txtUserName.Location = New System.Drawing.Point(184, 64)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(248, 21)
        Me.txtUserName.TabIndex = 11
        Me.txtUserName.Text = ""
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(120, 113)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(46, 17)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "Domain:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(120, 89)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(55, 17)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "Password:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(120, 67)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(63, 17)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "User Name:"
        '
        'chkUseCredentials
        '
        Me.chkUseCredentials.Location = New System.Drawing.Point(16, 64)
        Me.chkUseCredentials.Name = "chkUseCredentials"
        Me.chkUseCredentials.TabIndex = 7
        Me.chkUseCredentials.Text = "Use Credentials"
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(64, 144)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(296, 23)
        Me.lblName.TabIndex = 6
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 144)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 16)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Name:"
        '
        'lblFilePath
        '
        Me.lblFilePath.Location = New System.Drawing.Point(64, 168)
        Me.lblFilePath.Name = "lblFilePath"
        Me.lblFilePath.Size = New System.Drawing.Size(368, 40)
        Me.lblFilePath.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 168)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 16)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "File Path:"
        '
        'cmdDiscover
        '
        Me.cmdDiscover.Location = New System.Drawing.Point(368, 139)
        Me.cmdDiscover.Name = "cmdDiscover"
        Me.cmdDiscover.Size = New System.Drawing.Size(64, 23)
        Me.cmdDiscover.TabIndex = 2
        Me.cmdDiscover.Text = "&Discover"
        '
        'txtURL
        '
        Me.txtURL.Location = New System.Drawing.Point(16, 24)
        Me.txtURL.Multiline = True
        Me.txtURL.Name = "txtURL"
        Me.txtURL.Size = New System.Drawing.Size(416, 32)
        Me.txtURL.TabIndex = 1
        Me.txtURL.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "WSDL URL:"
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdBrowse.Location = New System.Drawing.Point(472, 29)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.TabIndex = 1
        Me.cmdBrowse.Text = "&Browse..."
        '
        'cmdSelect
        '
        Me.cmdSelect.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdSelect.Location = New System.Drawing.Point(472, 61)
        Me.cmdSelect.Name = "cmdSelect"
        Me.cmdSelect.TabIndex = 2
        Me.cmdSelect.Text = "S&elect"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label1.Location = New System.Drawing.Point(8, 256)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(116, 17)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "&Selected Components:"
        '
        'cmdRemoveReference
        '
        Me.cmdRemoveReference.Enabled = False
        Me.cmdRemoveReference.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdRemoveReference.Location = New System.Drawing.Point(472, 272)
        Me.cmdRemoveReference.Name = "cmdRemoveReference"
        Me.cmdRemoveReference.TabIndex = 4
        Me.cmdRemoveReference.Text = "Remo&ve"
        '
        'cmdOK
        '
        Me.cmdOK.Enabled = False
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdOK.Location = New System.Drawing.Point(312, 360)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(72, 23)
        Me.cmdOK.TabIndex = 5
        Me.cmdOK.Text = "&OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdCancel.Location = New System.Drawing.Point(392, 360)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "&Cancel"
        '
        'lstSelectedReferences
        '
        Me.lstSelectedReferences.AllowColumnReorder = True
        Me.lstSelectedReferences.Enabled = False
        Me.lstSelectedReferences.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lstSelectedReferences.FullRowSelect = True
        Me.lstSelectedReferences.Location = New System.Drawing.Point(8, 272)
        Me.lstSelectedReferences.Name = "lstSelectedReferences"
        Me.lstSelectedReferences.Size = New System.Drawing.Size(456, 80)
        Me.lstSelectedReferences.TabIndex = 7
        Me.lstSelectedReferences.View = System.Windows.Forms.View.Details
        '
        'frmReferenceBrowser
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(553, 393)
        Me.Controls.Add(Me.lstSelectedReferences)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdRemoveReference)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdSelect)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReferenceBrowser"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add Reference"
        Me.TabControl1.ResumeLayout(False)
        Me.tbNET.ResumeLayout(False)
        Me.tbCOM.ResumeLayout(False)
        Me.tbWeb.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
