Partial Class ServerMailWiz1
    Inherits System.Windows.Forms.UserControl

    'UserControl1 overrides dispose to clean up the component list.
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
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtBody As System.Windows.Forms.TextBox
    Friend WithEvents txtSubject As System.Windows.Forms.TextBox
    Friend WithEvents txtFrom As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents optEmailAddress As System.Windows.Forms.RadioButton
    Friend WithEvents optDestUser As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtEmailAddress As System.Windows.Forms.TextBox
    Friend WithEvents optOriginator As System.Windows.Forms.RadioButton
    Friend WithEvents chkUseDefaultMailServer As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtMailServer As System.Windows.Forms.TextBox
    Friend WithEvents cmdFrom As System.Windows.Forms.Button
    Friend WithEvents cmdEmailAddress As System.Windows.Forms.Button
    Friend WithEvents cmdSubject As System.Windows.Forms.Button
    Friend WithEvents cmdBody As System.Windows.Forms.Button
    Friend WithEvents cmdSMTPServer As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtBody = New System.Windows.Forms.TextBox
        Me.txtSubject = New System.Windows.Forms.TextBox
        Me.txtFrom = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.optOriginator = New System.Windows.Forms.RadioButton
        Me.optDestUser = New System.Windows.Forms.RadioButton
        Me.optEmailAddress = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtEmailAddress = New System.Windows.Forms.TextBox
        Me.chkUseDefaultMailServer = New System.Windows.Forms.CheckBox
        Me.txtMailServer = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.cmdFrom = New System.Windows.Forms.Button
        Me.cmdEmailAddress = New System.Windows.Forms.Button
        Me.cmdSubject = New System.Windows.Forms.Button
        Me.cmdBody = New System.Windows.Forms.Button
        Me.cmdSMTPServer = New System.Windows.Forms.Button
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label4.Location = New System.Drawing.Point(16, 143)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(33, 17)
        Me.Label4.TabIndex = 22
        Me.Label4.Text = "Body:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label3.Location = New System.Drawing.Point(16, 119)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(45, 17)
        Me.Label3.TabIndex = 21
        Me.Label3.Text = "Subject:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label1.Location = New System.Drawing.Point(16, 42)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(34, 17)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "From:"
        '
        'txtBody
        '
        Me.txtBody.AcceptsReturn = True
        Me.txtBody.AcceptsTab = True
        Me.txtBody.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtBody.Location = New System.Drawing.Point(112, 143)
        Me.txtBody.Multiline = True
        Me.txtBody.Name = "txtBody"
        Me.txtBody.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtBody.Size = New System.Drawing.Size(392, 100)
        Me.txtBody.TabIndex = 7
        Me.txtBody.Text = ""
        '
        'txtSubject
        '
        Me.txtSubject.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtSubject.Location = New System.Drawing.Point(112, 117)
        Me.txtSubject.Name = "txtSubject"
        Me.txtSubject.Size = New System.Drawing.Size(392, 21)
        Me.txtSubject.TabIndex = 5
        Me.txtSubject.Text = ""
        '
        'txtFrom
        '
        Me.txtFrom.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtFrom.Location = New System.Drawing.Point(112, 40)
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.Size = New System.Drawing.Size(392, 21)
        Me.txtFrom.TabIndex = 0
        Me.txtFrom.Text = ""
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(16, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(120, 23)
        Me.Label5.TabIndex = 28
        Me.Label5.Text = "General Mail Details"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.optOriginator)
        Me.Panel1.Controls.Add(Me.optDestUser)
        Me.Panel1.Controls.Add(Me.optEmailAddress)
        Me.Panel1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Panel1.Location = New System.Drawing.Point(112, 64)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(392, 24)
        Me.Panel1.TabIndex = 2
        '
        'optOriginator
        '
        Me.optOriginator.Location = New System.Drawing.Point(232, 7)
        Me.optOriginator.Name = "optOriginator"
        Me.optOriginator.Size = New System.Drawing.Size(112, 16)
        Me.optOriginator.TabIndex = 2
        Me.optOriginator.Text = "Originator"
        '
        'optDestUser
        '
        Me.optDestUser.Location = New System.Drawing.Point(96, 7)
        Me.optDestUser.Name = "optDestUser"
        Me.optDestUser.Size = New System.Drawing.Size(112, 16)
        Me.optDestUser.TabIndex = 1
        Me.optDestUser.Text = "Destination User"
        '
        'optEmailAddress
        '
        Me.optEmailAddress.Location = New System.Drawing.Point(8, 7)
        Me.optEmailAddress.Name = "optEmailAddress"
        Me.optEmailAddress.Size = New System.Drawing.Size(104, 16)
        Me.optEmailAddress.TabIndex = 0
        Me.optEmailAddress.Text = "Specify"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label2.Location = New System.Drawing.Point(16, 70)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 17)
        Me.Label2.TabIndex = 29
        Me.Label2.Text = "Email Address:"
        '
        'txtEmailAddress
        '
        Me.txtEmailAddress.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtEmailAddress.Location = New System.Drawing.Point(112, 91)
        Me.txtEmailAddress.Name = "txtEmailAddress"
        Me.txtEmailAddress.Size = New System.Drawing.Size(392, 21)
        Me.txtEmailAddress.TabIndex = 3
        Me.txtEmailAddress.Text = ""
        '
        'chkUseDefaultMailServer
        '
        Me.chkUseDefaultMailServer.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.chkUseDefaultMailServer.Location = New System.Drawing.Point(112, 250)
        Me.chkUseDefaultMailServer.Name = "chkUseDefaultMailServer"
        Me.chkUseDefaultMailServer.Size = New System.Drawing.Size(88, 16)
        Me.chkUseDefaultMailServer.TabIndex = 9
        Me.chkUseDefaultMailServer.Text = "Use Default"
        '
        'txtMailServer
        '
        Me.txtMailServer.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtMailServer.Location = New System.Drawing.Point(200, 248)
        Me.txtMailServer.Name = "txtMailServer"
        Me.txtMailServer.Size = New System.Drawing.Size(304, 21)
        Me.txtMailServer.TabIndex = 10
        Me.txtMailServer.Text = ""
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label6.Location = New System.Drawing.Point(16, 250)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 17)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "SMTP Server:"
        '
        'cmdFrom
        '
        Me.cmdFrom.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdFrom.Location = New System.Drawing.Point(512, 40)
        Me.cmdFrom.Name = "cmdFrom"
        Me.cmdFrom.Size = New System.Drawing.Size(24, 21)
        Me.cmdFrom.TabIndex = 1
        Me.cmdFrom.Text = "..."
        '
        'cmdEmailAddress
        '
        Me.cmdEmailAddress.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdEmailAddress.Location = New System.Drawing.Point(512, 91)
        Me.cmdEmailAddress.Name = "cmdEmailAddress"
        Me.cmdEmailAddress.Size = New System.Drawing.Size(24, 21)
        Me.cmdEmailAddress.TabIndex = 4
        Me.cmdEmailAddress.Text = "..."
        '
        'cmdSubject
        '
        Me.cmdSubject.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdSubject.Location = New System.Drawing.Point(512, 117)
        Me.cmdSubject.Name = "cmdSubject"
        Me.cmdSubject.Size = New System.Drawing.Size(24, 21)
        Me.cmdSubject.TabIndex = 6
        Me.cmdSubject.Text = "..."
        '
        'cmdBody
        '
        Me.cmdBody.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdBody.Location = New System.Drawing.Point(512, 143)
        Me.cmdBody.Name = "cmdBody"
        Me.cmdBody.Size = New System.Drawing.Size(24, 21)
        Me.cmdBody.TabIndex = 8
        Me.cmdBody.Text = "..."
        '
        'cmdSMTPServer
        '
        Me.cmdSMTPServer.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdSMTPServer.Location = New System.Drawing.Point(512, 251)
        Me.cmdSMTPServer.Name = "cmdSMTPServer"
        Me.cmdSMTPServer.Size = New System.Drawing.Size(24, 21)
        Me.cmdSMTPServer.TabIndex = 11
        Me.cmdSMTPServer.Text = "..."
        '
        'ServerMailWiz1
        '
        Me.Controls.Add(Me.cmdSMTPServer)
        Me.Controls.Add(Me.cmdBody)
        Me.Controls.Add(Me.cmdSubject)
        Me.Controls.Add(Me.cmdEmailAddress)
        Me.Controls.Add(Me.cmdFrom)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtMailServer)
        Me.Controls.Add(Me.chkUseDefaultMailServer)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtEmailAddress)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtBody)
        Me.Controls.Add(Me.txtSubject)
        Me.Controls.Add(Me.txtFrom)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Name = "ServerMailWiz1"
        Me.Size = New System.Drawing.Size(552, 280)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
