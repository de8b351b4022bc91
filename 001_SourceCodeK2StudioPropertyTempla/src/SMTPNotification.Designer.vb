<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SMTPNotification
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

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

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtFrom As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cmdBrowseTempDir As System.Windows.Forms.Button
    Friend WithEvents cmdAttachmentPath As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents txtEmailAddress As System.Windows.Forms.TextBox
    Friend WithEvents txtSubject As System.Windows.Forms.TextBox
    Friend WithEvents txtBody As System.Windows.Forms.TextBox
    Friend WithEvents optFile As System.Windows.Forms.RadioButton
    Friend WithEvents optProcessData As System.Windows.Forms.RadioButton
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents chkAttachment As System.Windows.Forms.CheckBox
    Friend WithEvents cmdProcDataField As System.Windows.Forms.Button
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents optEmailAddress As System.Windows.Forms.RadioButton
    Friend WithEvents optDestUser As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtMailServer As System.Windows.Forms.TextBox
    Friend WithEvents chkUseDefaultMailServer As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdFrom As System.Windows.Forms.Button
    Friend WithEvents cmdEmailAddress As System.Windows.Forms.Button
    Friend WithEvents cmdSubject As System.Windows.Forms.Button
    Friend WithEvents cmdBody As System.Windows.Forms.Button
    Friend WithEvents cmdSMTPServer As System.Windows.Forms.Button
    Friend WithEvents cmdTempDirectory As System.Windows.Forms.Button
    Friend WithEvents cmdFileName As System.Windows.Forms.Button
    Friend WithEvents cmdAttachmentPathDF As System.Windows.Forms.Button
    Friend WithEvents txtAttachmentPath As System.Windows.Forms.TextBox
    Friend WithEvents txtProcessDataField As System.Windows.Forms.TextBox
    Friend WithEvents txtTempDirectory As System.Windows.Forms.TextBox
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtFrom = New System.Windows.Forms.TextBox
        Me.txtEmailAddress = New System.Windows.Forms.TextBox
        Me.txtSubject = New System.Windows.Forms.TextBox
        Me.txtBody = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.optFile = New System.Windows.Forms.RadioButton
        Me.optProcessData = New System.Windows.Forms.RadioButton
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.cmdBrowseTempDir = New System.Windows.Forms.Button
        Me.cmdAttachmentPath = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.chkAttachment = New System.Windows.Forms.CheckBox
        Me.cmdProcDataField = New System.Windows.Forms.Button
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.optEmailAddress = New System.Windows.Forms.RadioButton
        Me.optDestUser = New System.Windows.Forms.RadioButton
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtMailServer = New System.Windows.Forms.TextBox
        Me.chkUseDefaultMailServer = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtFileName = New System.Windows.Forms.TextBox
        Me.txtTempDirectory = New System.Windows.Forms.TextBox
        Me.txtProcessDataField = New System.Windows.Forms.TextBox
        Me.txtAttachmentPath = New System.Windows.Forms.TextBox
        Me.cmdAttachmentPathDF = New System.Windows.Forms.Button
        Me.cmdFileName = New System.Windows.Forms.Button
        Me.cmdTempDirectory = New System.Windows.Forms.Button
        Me.cmdFrom = New System.Windows.Forms.Button
        Me.cmdEmailAddress = New System.Windows.Forms.Button
        Me.cmdSubject = New System.Windows.Forms.Button
        Me.cmdBody = New System.Windows.Forms.Button
        Me.cmdSMTPServer = New System.Windows.Forms.Button
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label1.Location = New System.Drawing.Point(15, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(34, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "From:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label2.Location = New System.Drawing.Point(15, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 17)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Email Address:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label3.Location = New System.Drawing.Point(15, 90)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(45, 17)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Subject:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label4.Location = New System.Drawing.Point(15, 112)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(33, 17)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Body:"
        '
        'txtFrom
        '
        Me.txtFrom.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtFrom.Location = New System.Drawing.Point(118, 16)
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.Size = New System.Drawing.Size(348, 21)
        Me.txtFrom.TabIndex = 0
        Me.txtFrom.Text = ""
        '
        'txtEmailAddress
        '
        Me.txtEmailAddress.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtEmailAddress.Location = New System.Drawing.Point(118, 64)
        Me.txtEmailAddress.Name = "txtEmailAddress"
        Me.txtEmailAddress.Size = New System.Drawing.Size(348, 21)
        Me.txtEmailAddress.TabIndex = 3
        Me.txtEmailAddress.Text = ""
        '
        'txtSubject
        '
        Me.txtSubject.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtSubject.Location = New System.Drawing.Point(118, 88)
        Me.txtSubject.Name = "txtSubject"
        Me.txtSubject.Size = New System.Drawing.Size(348, 21)
        Me.txtSubject.TabIndex = 5
        Me.txtSubject.Text = ""
        '
        'txtBody
        '
        Me.txtBody.AcceptsReturn = True
        Me.txtBody.AcceptsTab = True
        Me.txtBody.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtBody.Location = New System.Drawing.Point(118, 112)
        Me.txtBody.Multiline = True
        Me.txtBody.Name = "txtBody"
        Me.txtBody.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtBody.Size = New System.Drawing.Size(348, 88)
        Me.txtBody.TabIndex = 7
        Me.txtBody.Text = ""
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(11, 99)
        Me.Label7.Name = "Label7"
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "Process Data Field:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(11, 41)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(91, 17)
        Me.Label8.TabIndex = 11
        Me.Label8.Text = "Attachment Path:"
        '
        'optFile
        '
        Me.optFile.Checked = True
        Me.optFile.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optFile.Location = New System.Drawing.Point(8, 17)
        Me.optFile.Name = "optFile"
        Me.optFile.Size = New System.Drawing.Size(48, 16)
        Me.optFile.TabIndex = 0
        Me.optFile.TabStop = True
        Me.optFile.Text = "File"
        '
        'optProcessData
        '
        Me.optProcessData.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optProcessData.Location = New System.Drawing.Point(8, 73)
        Me.optProcessData.Name = "optProcessData"
        Me.optProcessData.TabIndex = 3
        Me.optProcessData.Text = "Process Data"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(11, 123)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(85, 17)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "Temp Directory:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(11, 147)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(58, 17)
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "File Name:"
        '
        'cmdBrowseTempDir
        '
        Me.cmdBrowseTempDir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseTempDir.Location = New System.Drawing.Point(437, 121)
        Me.cmdBrowseTempDir.Name = "cmdBrowseTempDir"
        Me.cmdBrowseTempDir.Size = New System.Drawing.Size(56, 21)
        Me.cmdBrowseTempDir.TabIndex = 8
        Me.cmdBrowseTempDir.Text = "B&rowse"
        '
        'cmdAttachmentPath
        '
        Me.cmdAttachmentPath.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAttachmentPath.Location = New System.Drawing.Point(437, 41)
        Me.cmdAttachmentPath.Name = "cmdAttachmentPath"
        Me.cmdAttachmentPath.Size = New System.Drawing.Size(56, 21)
        Me.cmdAttachmentPath.TabIndex = 3
        Me.cmdAttachmentPath.Text = "&Browse"
        '
        'cmdOK
        '
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdOK.Location = New System.Drawing.Point(352, 446)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 14
        Me.cmdOK.Text = "&OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdCancel.Location = New System.Drawing.Point(435, 446)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 15
        Me.cmdCancel.Text = "&Cancel"
        '
        'chkAttachment
        '
        Me.chkAttachment.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.chkAttachment.Location = New System.Drawing.Point(15, 235)
        Me.chkAttachment.Name = "chkAttachment"
        Me.chkAttachment.TabIndex = 12
        Me.chkAttachment.Text = "Attachment"
        '
        'cmdProcDataField
        '
        Me.cmdProcDataField.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdProcDataField.Location = New System.Drawing.Point(407, 97)
        Me.cmdProcDataField.Name = "cmdProcDataField"
        Me.cmdProcDataField.Size = New System.Drawing.Size(24, 21)
        Me.cmdProcDataField.TabIndex = 5
        Me.cmdProcDataField.Text = "..."
        '
        'GroupBox9
        '
        Me.GroupBox9.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.GroupBox9.Location = New System.Drawing.Point(8, 432)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(502, 4)
        Me.GroupBox9.TabIndex = 18
        Me.GroupBox9.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.optEmailAddress)
        Me.Panel1.Controls.Add(Me.optDestUser)
        Me.Panel1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Panel1.Location = New System.Drawing.Point(118, 40)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(224, 24)
        Me.Panel1.TabIndex = 2
        '
        'optEmailAddress
        '
        Me.optEmailAddress.Location = New System.Drawing.Point(0, 0)
        Me.optEmailAddress.Name = "optEmailAddress"
        Me.optEmailAddress.Size = New System.Drawing.Size(72, 24)
        Me.optEmailAddress.TabIndex = 0
        Me.optEmailAddress.Text = "Specify"
        '
        'optDestUser
        '
        Me.optDestUser.Location = New System.Drawing.Point(96, 0)
        Me.optDestUser.Name = "optDestUser"
        Me.optDestUser.Size = New System.Drawing.Size(112, 24)
        Me.optDestUser.TabIndex = 1
        Me.optDestUser.Text = "Destination User"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label5.Location = New System.Drawing.Point(15, 210)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 17)
        Me.Label5.TabIndex = 19
        Me.Label5.Text = "SMTP Server:"
        '
        'txtMailServer
        '
        Me.txtMailServer.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtMailServer.Location = New System.Drawing.Point(205, 208)
        Me.txtMailServer.Name = "txtMailServer"
        Me.txtMailServer.Size = New System.Drawing.Size(261, 21)
        Me.txtMailServer.TabIndex = 10
        Me.txtMailServer.Text = ""
        '
        'chkUseDefaultMailServer
        '
        Me.chkUseDefaultMailServer.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.chkUseDefaultMailServer.Location = New System.Drawing.Point(118, 210)
        Me.chkUseDefaultMailServer.Name = "chkUseDefaultMailServer"
        Me.chkUseDefaultMailServer.Size = New System.Drawing.Size(88, 16)
        Me.chkUseDefaultMailServer.TabIndex = 9
        Me.chkUseDefaultMailServer.Text = "Use Default"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtFileName)
        Me.GroupBox1.Controls.Add(Me.txtTempDirectory)
        Me.GroupBox1.Controls.Add(Me.txtProcessDataField)
        Me.GroupBox1.Controls.Add(Me.txtAttachmentPath)
        Me.GroupBox1.Controls.Add(Me.cmdAttachmentPathDF)
        Me.GroupBox1.Controls.Add(Me.cmdFileName)
        Me.GroupBox1.Controls.Add(Me.cmdTempDirectory)
        Me.GroupBox1.Controls.Add(Me.cmdBrowseTempDir)
        Me.GroupBox1.Controls.Add(Me.cmdProcDataField)
        Me.GroupBox1.Controls.Add(Me.cmdAttachmentPath)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.optProcessData)
        Me.GroupBox1.Controls.Add(Me.optFile)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 256)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(503, 176)
        Me.GroupBox1.TabIndex = 13
        Me.GroupBox1.TabStop = False
        '
        'txtFileName
        '
        Me.txtFileName.Location = New System.Drawing.Point(112, 145)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(288, 21)
        Me.txtFileName.TabIndex = 9
        Me.txtFileName.Text = ""
        '
        'txtTempDirectory
        '
        Me.txtTempDirectory.Location = New System.Drawing.Point(112, 121)
        Me.txtTempDirectory.Name = "txtTempDirectory"
        Me.txtTempDirectory.Size = New System.Drawing.Size(288, 21)
        Me.txtTempDirectory.TabIndex = 6
        Me.txtTempDirectory.Text = ""
        '
        'txtProcessDataField
        '
        Me.txtProcessDataField.Location = New System.Drawing.Point(112, 97)
        Me.txtProcessDataField.Name = "txtProcessDataField"
        Me.txtProcessDataField.Size = New System.Drawing.Size(288, 21)
        Me.txtProcessDataField.TabIndex = 4
        Me.txtProcessDataField.Text = ""
        '
        'txtAttachmentPath
        '
        Me.txtAttachmentPath.Location = New System.Drawing.Point(112, 41)
        Me.txtAttachmentPath.Name = "txtAttachmentPath"
        Me.txtAttachmentPath.Size = New System.Drawing.Size(288, 21)
        Me.txtAttachmentPath.TabIndex = 1
        Me.txtAttachmentPath.Text = ""
        '
        'cmdAttachmentPathDF
        '
        Me.cmdAttachmentPathDF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAttachmentPathDF.Location = New System.Drawing.Point(407, 41)
        Me.cmdAttachmentPathDF.Name = "cmdAttachmentPathDF"
        Me.cmdAttachmentPathDF.Size = New System.Drawing.Size(24, 21)
        Me.cmdAttachmentPathDF.TabIndex = 2
        Me.cmdAttachmentPathDF.Text = "..."
        '
        'cmdFileName
        '
        Me.cmdFileName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFileName.Location = New System.Drawing.Point(407, 145)
        Me.cmdFileName.Name = "cmdFileName"
        Me.cmdFileName.Size = New System.Drawing.Size(24, 21)
        Me.cmdFileName.TabIndex = 10
        Me.cmdFileName.Text = "..."
        '
        'cmdTempDirectory
        '
        Me.cmdTempDirectory.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTempDirectory.Location = New System.Drawing.Point(407, 121)
        Me.cmdTempDirectory.Name = "cmdTempDirectory"
        Me.cmdTempDirectory.Size = New System.Drawing.Size(24, 21)
        Me.cmdTempDirectory.TabIndex = 7
        Me.cmdTempDirectory.Text = "..."
        '
        'cmdFrom
        '
        Me.cmdFrom.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdFrom.Location = New System.Drawing.Point(475, 16)
        Me.cmdFrom.Name = "cmdFrom"
        Me.cmdFrom.Size = New System.Drawing.Size(24, 21)
        Me.cmdFrom.TabIndex = 1
        Me.cmdFrom.Text = "..."
        '
        'cmdEmailAddress
        '
        Me.cmdEmailAddress.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdEmailAddress.Location = New System.Drawing.Point(475, 64)
        Me.cmdEmailAddress.Name = "cmdEmailAddress"
        Me.cmdEmailAddress.Size = New System.Drawing.Size(24, 21)
        Me.cmdEmailAddress.TabIndex = 4
        Me.cmdEmailAddress.Text = "..."
        '
        'cmdSubject
        '
        Me.cmdSubject.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdSubject.Location = New System.Drawing.Point(475, 88)
        Me.cmdSubject.Name = "cmdSubject"
        Me.cmdSubject.Size = New System.Drawing.Size(24, 21)
        Me.cmdSubject.TabIndex = 6
        Me.cmdSubject.Text = "..."
        '
        'cmdBody
        '
        Me.cmdBody.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdBody.Location = New System.Drawing.Point(475, 112)
        Me.cmdBody.Name = "cmdBody"
        Me.cmdBody.Size = New System.Drawing.Size(24, 21)
        Me.cmdBody.TabIndex = 8
        Me.cmdBody.Text = "..."
        '
        'cmdSMTPServer
        '
        Me.cmdSMTPServer.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdSMTPServer.Location = New System.Drawing.Point(475, 208)
        Me.cmdSMTPServer.Name = "cmdSMTPServer"
        Me.cmdSMTPServer.Size = New System.Drawing.Size(24, 21)
        Me.cmdSMTPServer.TabIndex = 11
        Me.cmdSMTPServer.Text = "..."
        '
        'SMTPNotification
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(518, 479)
        Me.Controls.Add(Me.cmdSMTPServer)
        Me.Controls.Add(Me.cmdBody)
        Me.Controls.Add(Me.cmdSubject)
        Me.Controls.Add(Me.cmdEmailAddress)
        Me.Controls.Add(Me.cmdFrom)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtMailServer)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtBody)
        Me.Controls.Add(Me.txtSubject)
        Me.Controls.Add(Me.txtEmailAddress)
        Me.Controls.Add(Me.txtFrom)
        Me.Controls.Add(Me.chkUseDefaultMailServer)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupBox9)
        Me.Controls.Add(Me.chkAttachment)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SMTPNotification"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SMTP Notification Message"
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
