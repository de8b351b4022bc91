Partial Class ClientEventCodeItem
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents cmdOffice As System.Windows.Forms.Button
    Friend WithEvents cmdMSN As System.Windows.Forms.Button
    Friend WithEvents chkOffice As System.Windows.Forms.CheckBox
    Friend WithEvents chkMSN As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents cmdExchange As System.Windows.Forms.Button
    Friend WithEvents lblProfile As System.Windows.Forms.Label
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents pcClientEvent As System.Windows.Forms.PictureBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents chkScript As System.Windows.Forms.CheckBox
    Public WithEvents optGUI As System.Windows.Forms.RadioButton
    Public WithEvents optCode As System.Windows.Forms.RadioButton
    Public WithEvents cmdGenCode As System.Windows.Forms.Button
    Public WithEvents txtInternet As System.Windows.Forms.TextBox
    Public WithEvents cmdURL As System.Windows.Forms.Button
    Public WithEvents cmdSMTP As System.Windows.Forms.Button
    Public WithEvents chkSMTP As System.Windows.Forms.CheckBox
    Public WithEvents chkExchange As System.Windows.Forms.CheckBox
    Public WithEvents chkHTTP As System.Windows.Forms.CheckBox
    Public WithEvents chkMobile As System.Windows.Forms.CheckBox
    Public WithEvents cmdMobile As System.Windows.Forms.Button
    Public WithEvents txtMobile As System.Windows.Forms.TextBox
    Public WithEvents txtExchange As System.Windows.Forms.TextBox
    Public WithEvents cboProfile As System.Windows.Forms.ComboBox
    Public WithEvents chkAllowAnyone As System.Windows.Forms.CheckBox
    Public WithEvents cmdEditClientScript As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ClientEventCodeItem))
        Me.txtInternet = New System.Windows.Forms.TextBox
        Me.chkScript = New System.Windows.Forms.CheckBox
        Me.chkOffice = New System.Windows.Forms.CheckBox
        Me.chkSMTP = New System.Windows.Forms.CheckBox
        Me.chkMSN = New System.Windows.Forms.CheckBox
        Me.chkExchange = New System.Windows.Forms.CheckBox
        Me.chkHTTP = New System.Windows.Forms.CheckBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.cmdOffice = New System.Windows.Forms.Button
        Me.cmdEditClientScript = New System.Windows.Forms.Button
        Me.cmdURL = New System.Windows.Forms.Button
        Me.cmdExchange = New System.Windows.Forms.Button
        Me.cmdMSN = New System.Windows.Forms.Button
        Me.cmdSMTP = New System.Windows.Forms.Button
        Me.txtExchange = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.PictureBox4 = New System.Windows.Forms.PictureBox
        Me.pcClientEvent = New System.Windows.Forms.PictureBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmdMobile = New System.Windows.Forms.Button
        Me.GroupBox10 = New System.Windows.Forms.GroupBox
        Me.chkMobile = New System.Windows.Forms.CheckBox
        Me.txtMobile = New System.Windows.Forms.TextBox
        Me.PictureBox7 = New System.Windows.Forms.PictureBox
        Me.lblProfile = New System.Windows.Forms.Label
        Me.PictureBox5 = New System.Windows.Forms.PictureBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cboProfile = New System.Windows.Forms.ComboBox
        Me.optGUI = New System.Windows.Forms.RadioButton
        Me.optCode = New System.Windows.Forms.RadioButton
        Me.GroupBox11 = New System.Windows.Forms.GroupBox
        Me.cmdGenCode = New System.Windows.Forms.Button
        Me.GroupBox12 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkAllowAnyone = New System.Windows.Forms.CheckBox
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtInternet
        '
        Me.txtInternet.Enabled = False
        Me.txtInternet.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInternet.Location = New System.Drawing.Point(171, 98)
        Me.txtInternet.Name = "txtInternet"
        Me.txtInternet.ReadOnly = True
        Me.txtInternet.Size = New System.Drawing.Size(291, 21)
        Me.txtInternet.TabIndex = 2
        Me.txtInternet.Text = ""
        '
        'chkScript
        '
        Me.chkScript.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkScript.Location = New System.Drawing.Point(2, 24)
        Me.chkScript.Name = "chkScript"
        Me.chkScript.Size = New System.Drawing.Size(105, 24)
        Me.chkScript.TabIndex = 0
        Me.chkScript.Text = "Client Side Code "
        '
        'chkOffice
        '
        Me.chkOffice.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOffice.Location = New System.Drawing.Point(16, 400)
        Me.chkOffice.Name = "chkOffice"
        Me.chkOffice.Size = New System.Drawing.Size(56, 24)
        Me.chkOffice.TabIndex = 12
        Me.chkOffice.Text = "Office"
        Me.chkOffice.Visible = False
        '
        'chkSMTP
        '
        Me.chkSMTP.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSMTP.Location = New System.Drawing.Point(2, 185)
        Me.chkSMTP.Name = "chkSMTP"
        Me.chkSMTP.Size = New System.Drawing.Size(157, 24)
        Me.chkSMTP.TabIndex = 7
        Me.chkSMTP.Text = "SMTP Notification Message "
        '
        'chkMSN
        '
        Me.chkMSN.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMSN.Location = New System.Drawing.Point(88, 408)
        Me.chkMSN.Name = "chkMSN"
        Me.chkMSN.Size = New System.Drawing.Size(48, 24)
        Me.chkMSN.TabIndex = 8
        Me.chkMSN.Text = "MSN"
        Me.chkMSN.Visible = False
        '
        'chkExchange
        '
        Me.chkExchange.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkExchange.Location = New System.Drawing.Point(2, 237)
        Me.chkExchange.Name = "chkExchange"
        Me.chkExchange.Size = New System.Drawing.Size(71, 24)
        Me.chkExchange.TabIndex = 9
        Me.chkExchange.Text = "Exchange "
        '
        'chkHTTP
        '
        Me.chkHTTP.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkHTTP.Location = New System.Drawing.Point(2, 77)
        Me.chkHTTP.Name = "chkHTTP"
        Me.chkHTTP.Size = New System.Drawing.Size(64, 24)
        Me.chkHTTP.TabIndex = 1
        Me.chkHTTP.Text = "Internet "
        '
        'GroupBox3
        '
        Me.GroupBox3.Location = New System.Drawing.Point(40, 80)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(456, 4)
        Me.GroupBox3.TabIndex = 10
        Me.GroupBox3.TabStop = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.Location = New System.Drawing.Point(56, 241)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(440, 4)
        Me.GroupBox4.TabIndex = 11
        Me.GroupBox4.TabStop = False
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.GroupBox6)
        Me.GroupBox5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.Location = New System.Drawing.Point(136, 416)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(432, 3)
        Me.GroupBox5.TabIndex = 12
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Visible = False
        '
        'GroupBox6
        '
        Me.GroupBox6.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(360, 3)
        Me.GroupBox6.TabIndex = 13
        Me.GroupBox6.TabStop = False
        '
        'GroupBox9
        '
        Me.GroupBox9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox9.Location = New System.Drawing.Point(64, 448)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(424, 3)
        Me.GroupBox9.TabIndex = 14
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Visible = False
        '
        'cmdOffice
        '
        Me.cmdOffice.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOffice.Location = New System.Drawing.Point(472, 416)
        Me.cmdOffice.Name = "cmdOffice"
        Me.cmdOffice.Size = New System.Drawing.Size(24, 23)
        Me.cmdOffice.TabIndex = 13
        Me.cmdOffice.Text = "..."
        Me.cmdOffice.Visible = False
        '
        'cmdEditClientScript
        '
        Me.cmdEditClientScript.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEditClientScript.Location = New System.Drawing.Point(395, 16)
        Me.cmdEditClientScript.Name = "cmdEditClientScript"
        Me.cmdEditClientScript.Size = New System.Drawing.Size(92, 23)
        Me.cmdEditClientScript.TabIndex = 3
        Me.cmdEditClientScript.Text = "&Edit Code"
        '
        'cmdURL
        '
        Me.cmdURL.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdURL.Location = New System.Drawing.Point(472, 98)
        Me.cmdURL.Name = "cmdURL"
        Me.cmdURL.Size = New System.Drawing.Size(24, 21)
        Me.cmdURL.TabIndex = 3
        Me.cmdURL.Text = "..."
        '
        'cmdExchange
        '
        Me.cmdExchange.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExchange.Location = New System.Drawing.Point(496, 416)
        Me.cmdExchange.Name = "cmdExchange"
        Me.cmdExchange.Size = New System.Drawing.Size(24, 23)
        Me.cmdExchange.TabIndex = 7
        Me.cmdExchange.Text = "..."
        Me.cmdExchange.Visible = False
        '
        'cmdMSN
        '
        Me.cmdMSN.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMSN.Location = New System.Drawing.Point(552, 320)
        Me.cmdMSN.Name = "cmdMSN"
        Me.cmdMSN.Size = New System.Drawing.Size(24, 23)
        Me.cmdMSN.TabIndex = 9
        Me.cmdMSN.Text = "..."
        '
        'cmdSMTP
        '
        Me.cmdSMTP.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSMTP.Location = New System.Drawing.Point(472, 209)
        Me.cmdSMTP.Name = "cmdSMTP"
        Me.cmdSMTP.Size = New System.Drawing.Size(24, 21)
        Me.cmdSMTP.TabIndex = 8
        Me.cmdSMTP.Text = "..."
        '
        'txtExchange
        '
        Me.txtExchange.Enabled = False
        Me.txtExchange.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtExchange.Location = New System.Drawing.Point(171, 281)
        Me.txtExchange.Name = "txtExchange"
        Me.txtExchange.Size = New System.Drawing.Size(325, 21)
        Me.txtExchange.TabIndex = 11
        Me.txtExchange.Text = ""
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(83, 100)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 17)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "Web Page URL:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(83, 283)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 17)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "Outlook Form:"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(27, 101)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(24, 24)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 25
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(27, 261)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(24, 24)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 26
        Me.PictureBox2.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(112, 432)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox3.TabIndex = 27
        Me.PictureBox3.TabStop = False
        Me.PictureBox3.Visible = False
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(27, 209)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(24, 24)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox4.TabIndex = 28
        Me.PictureBox4.TabStop = False
        '
        'pcClientEvent
        '
        Me.pcClientEvent.Image = CType(resources.GetObject("pcClientEvent.Image"), System.Drawing.Image)
        Me.pcClientEvent.Location = New System.Drawing.Point(27, 50)
        Me.pcClientEvent.Name = "pcClientEvent"
        Me.pcClientEvent.Size = New System.Drawing.Size(24, 24)
        Me.pcClientEvent.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pcClientEvent.TabIndex = 30
        Me.pcClientEvent.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(83, 156)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 17)
        Me.Label3.TabIndex = 36
        Me.Label3.Text = "Mobile URL:"
        '
        'cmdMobile
        '
        Me.cmdMobile.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMobile.Location = New System.Drawing.Point(472, 154)
        Me.cmdMobile.Name = "cmdMobile"
        Me.cmdMobile.Size = New System.Drawing.Size(24, 21)
        Me.cmdMobile.TabIndex = 6
        Me.cmdMobile.Text = "..."
        '
        'GroupBox10
        '
        Me.GroupBox10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox10.Location = New System.Drawing.Point(32, 138)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(464, 4)
        Me.GroupBox10.TabIndex = 34
        Me.GroupBox10.TabStop = False
        '
        'chkMobile
        '
        Me.chkMobile.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMobile.Location = New System.Drawing.Point(2, 130)
        Me.chkMobile.Name = "chkMobile"
        Me.chkMobile.Size = New System.Drawing.Size(55, 24)
        Me.chkMobile.TabIndex = 4
        Me.chkMobile.Text = "Mobile "
        '
        'txtMobile
        '
        Me.txtMobile.Enabled = False
        Me.txtMobile.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMobile.Location = New System.Drawing.Point(171, 154)
        Me.txtMobile.Name = "txtMobile"
        Me.txtMobile.ReadOnly = True
        Me.txtMobile.Size = New System.Drawing.Size(291, 21)
        Me.txtMobile.TabIndex = 5
        Me.txtMobile.Text = ""
        '
        'PictureBox7
        '
        Me.PictureBox7.Image = CType(resources.GetObject("PictureBox7.Image"), System.Drawing.Image)
        Me.PictureBox7.Location = New System.Drawing.Point(27, 154)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(24, 24)
        Me.PictureBox7.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox7.TabIndex = 37
        Me.PictureBox7.TabStop = False
        '
        'lblProfile
        '
        Me.lblProfile.Location = New System.Drawing.Point(312, 408)
        Me.lblProfile.Name = "lblProfile"
        Me.lblProfile.Size = New System.Drawing.Size(184, 23)
        Me.lblProfile.TabIndex = 38
        Me.lblProfile.Visible = False
        '
        'PictureBox5
        '
        Me.PictureBox5.Image = CType(resources.GetObject("PictureBox5.Image"), System.Drawing.Image)
        Me.PictureBox5.Location = New System.Drawing.Point(40, 424)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox5.TabIndex = 29
        Me.PictureBox5.TabStop = False
        Me.PictureBox5.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(83, 259)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(39, 17)
        Me.Label4.TabIndex = 39
        Me.Label4.Text = "Profile:"
        '
        'cboProfile
        '
        Me.cboProfile.Location = New System.Drawing.Point(171, 257)
        Me.cboProfile.Name = "cboProfile"
        Me.cboProfile.Size = New System.Drawing.Size(325, 21)
        Me.cboProfile.TabIndex = 10
        '
        'optGUI
        '
        Me.optGUI.Location = New System.Drawing.Point(16, 16)
        Me.optGUI.Name = "optGUI"
        Me.optGUI.Size = New System.Drawing.Size(64, 24)
        Me.optGUI.TabIndex = 0
        Me.optGUI.Text = "Use GUI"
        '
        'optCode
        '
        Me.optCode.Location = New System.Drawing.Point(96, 16)
        Me.optCode.Name = "optCode"
        Me.optCode.Size = New System.Drawing.Size(72, 24)
        Me.optCode.TabIndex = 1
        Me.optCode.Text = "Use Code"
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.cmdGenCode)
        Me.GroupBox11.Controls.Add(Me.optCode)
        Me.GroupBox11.Controls.Add(Me.optGUI)
        Me.GroupBox11.Controls.Add(Me.cmdEditClientScript)
        Me.GroupBox11.Location = New System.Drawing.Point(2, 336)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(494, 48)
        Me.GroupBox11.TabIndex = 13
        Me.GroupBox11.TabStop = False
        '
        'cmdGenCode
        '
        Me.cmdGenCode.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdGenCode.Location = New System.Drawing.Point(295, 16)
        Me.cmdGenCode.Name = "cmdGenCode"
        Me.cmdGenCode.Size = New System.Drawing.Size(92, 23)
        Me.cmdGenCode.TabIndex = 2
        Me.cmdGenCode.Text = "&Generate Code"
        '
        'GroupBox12
        '
        Me.GroupBox12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox12.Location = New System.Drawing.Point(2, 9)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(494, 4)
        Me.GroupBox12.TabIndex = 41
        Me.GroupBox12.TabStop = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(2, 3)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(94, 17)
        Me.Label5.TabIndex = 40
        Me.Label5.Text = "Client Event Item "
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'GroupBox2
        '
        Me.GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(104, 34)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(392, 4)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(120, 193)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(376, 4)
        Me.GroupBox1.TabIndex = 42
        Me.GroupBox1.TabStop = False
        '
        'chkAllowAnyone
        '
        Me.chkAllowAnyone.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAllowAnyone.Location = New System.Drawing.Point(2, 308)
        Me.chkAllowAnyone.Name = "chkAllowAnyone"
        Me.chkAllowAnyone.Size = New System.Drawing.Size(232, 24)
        Me.chkAllowAnyone.TabIndex = 12
        Me.chkAllowAnyone.Text = "Allow Any User to finish this client event."
        '
        'ClientEventCodeItem
        '
        Me.Controls.Add(Me.chkAllowAnyone)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.GroupBox11)
        Me.Controls.Add(Me.cboProfile)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.PictureBox7)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmdMobile)
        Me.Controls.Add(Me.chkMobile)
        Me.Controls.Add(Me.txtMobile)
        Me.Controls.Add(Me.pcClientEvent)
        Me.Controls.Add(Me.PictureBox5)
        Me.Controls.Add(Me.PictureBox4)
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtExchange)
        Me.Controls.Add(Me.cmdSMTP)
        Me.Controls.Add(Me.cmdMSN)
        Me.Controls.Add(Me.cmdExchange)
        Me.Controls.Add(Me.cmdURL)
        Me.Controls.Add(Me.cmdOffice)
        Me.Controls.Add(Me.GroupBox9)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.chkHTTP)
        Me.Controls.Add(Me.chkExchange)
        Me.Controls.Add(Me.chkMSN)
        Me.Controls.Add(Me.chkSMTP)
        Me.Controls.Add(Me.chkOffice)
        Me.Controls.Add(Me.txtInternet)
        Me.Controls.Add(Me.lblProfile)
        Me.Controls.Add(Me.chkScript)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox10)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox12)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ClientEventCodeItem"
        Me.Size = New System.Drawing.Size(504, 384)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox11.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
