<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ServerMailCodeItem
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.cmdProcDataField = New System.Windows.Forms.Button()
        Me.chkAttachment = New System.Windows.Forms.CheckBox()
        Me.cmdAttachmentPath = New System.Windows.Forms.Button()
        Me.cmdBrowseTempDir = New System.Windows.Forms.Button()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.lblTempDir = New System.Windows.Forms.Label()
        Me.lblAttachmentPath = New System.Windows.Forms.Label()
        Me.lblProcessDataField = New System.Windows.Forms.Label()
        Me.optProcessData = New System.Windows.Forms.RadioButton()
        Me.optFile = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtMailServer = New System.Windows.Forms.TextBox()
        Me.chkUseDefaultMailServer = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.optOriginator = New System.Windows.Forms.RadioButton()
        Me.optEmailAddress = New System.Windows.Forms.RadioButton()
        Me.optDestUser = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtEmailAddress = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtBody = New System.Windows.Forms.TextBox()
        Me.txtSubject = New System.Windows.Forms.TextBox()
        Me.txtFrom = New System.Windows.Forms.TextBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.cmdSMTPServer = New System.Windows.Forms.Button()
        Me.cmdBody = New System.Windows.Forms.Button()
        Me.cmdSubject = New System.Windows.Forms.Button()
        Me.cmdEmailAddress = New System.Windows.Forms.Button()
        Me.cmdFrom = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.txtTempDirectory = New System.Windows.Forms.TextBox()
        Me.txtProcessDataField = New System.Windows.Forms.TextBox()
        Me.txtAttachmentPath = New System.Windows.Forms.TextBox()
        Me.cmdFileName = New System.Windows.Forms.Button()
        Me.cmdTempDirectory = New System.Windows.Forms.Button()
        Me.cmdAttachmentPathDF = New System.Windows.Forms.Button()
        Me.cmdGenCode = New System.Windows.Forms.Button()
        Me.optCode = New System.Windows.Forms.RadioButton()
        Me.optGUI = New System.Windows.Forms.RadioButton()
        Me.cmdEditClientScript = New System.Windows.Forms.Button()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdProcDataField
        '
        Me.cmdProcDataField.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdProcDataField.Location = New System.Drawing.Point(375, 120)
        Me.cmdProcDataField.Name = "cmdProcDataField"
        Me.cmdProcDataField.Size = New System.Drawing.Size(24, 21)
        Me.cmdProcDataField.TabIndex = 6
        Me.cmdProcDataField.Text = "..."
        '
        'chkAttachment
        '
        Me.chkAttachment.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAttachment.Location = New System.Drawing.Point(13, 18)
        Me.chkAttachment.Name = "chkAttachment"
        Me.chkAttachment.Size = New System.Drawing.Size(86, 14)
        Me.chkAttachment.TabIndex = 0
        Me.chkAttachment.Text = "Attachment"
        '
        'cmdAttachmentPath
        '
        Me.cmdAttachmentPath.Enabled = False
        Me.cmdAttachmentPath.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAttachmentPath.Location = New System.Drawing.Point(404, 40)
        Me.cmdAttachmentPath.Name = "cmdAttachmentPath"
        Me.cmdAttachmentPath.Size = New System.Drawing.Size(56, 21)
        Me.cmdAttachmentPath.TabIndex = 3
        Me.cmdAttachmentPath.Text = "&Browse"
        '
        'cmdBrowseTempDir
        '
        Me.cmdBrowseTempDir.Enabled = False
        Me.cmdBrowseTempDir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseTempDir.Location = New System.Drawing.Point(404, 144)
        Me.cmdBrowseTempDir.Name = "cmdBrowseTempDir"
        Me.cmdBrowseTempDir.Size = New System.Drawing.Size(56, 21)
        Me.cmdBrowseTempDir.TabIndex = 9
        Me.cmdBrowseTempDir.Text = "B&rowse"
        '
        'lblFileName
        '
        Me.lblFileName.AutoSize = True
        Me.lblFileName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileName.Location = New System.Drawing.Point(12, 170)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(54, 17)
        Me.lblFileName.TabIndex = 68
        Me.lblFileName.Text = "FileName:"
        '
        'lblTempDir
        '
        Me.lblTempDir.AutoSize = True
        Me.lblTempDir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTempDir.Location = New System.Drawing.Point(12, 146)
        Me.lblTempDir.Name = "lblTempDir"
        Me.lblTempDir.Size = New System.Drawing.Size(85, 17)
        Me.lblTempDir.TabIndex = 67
        Me.lblTempDir.Text = "Temp Directory:"
        '
        'lblAttachmentPath
        '
        Me.lblAttachmentPath.AutoSize = True
        Me.lblAttachmentPath.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAttachmentPath.Location = New System.Drawing.Point(12, 42)
        Me.lblAttachmentPath.Name = "lblAttachmentPath"
        Me.lblAttachmentPath.Size = New System.Drawing.Size(91, 17)
        Me.lblAttachmentPath.TabIndex = 1
        Me.lblAttachmentPath.Text = "Attachment Path:"
        '
        'lblProcessDataField
        '
        Me.lblProcessDataField.AutoSize = True
        Me.lblProcessDataField.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProcessDataField.Location = New System.Drawing.Point(12, 122)
        Me.lblProcessDataField.Name = "lblProcessDataField"
        Me.lblProcessDataField.TabIndex = 65
        Me.lblProcessDataField.Text = "Process Data Field:"
        '
        'optProcessData
        '
        Me.optProcessData.Enabled = False
        Me.optProcessData.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optProcessData.Location = New System.Drawing.Point(12, 96)
        Me.optProcessData.Name = "optProcessData"
        Me.optProcessData.Size = New System.Drawing.Size(104, 16)
        Me.optProcessData.TabIndex = 4
        Me.optProcessData.Text = "Process Data"
        '
        'optFile
        '
        Me.optFile.Enabled = False
        Me.optFile.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optFile.Location = New System.Drawing.Point(12, 16)
        Me.optFile.Name = "optFile"
        Me.optFile.Size = New System.Drawing.Size(48, 16)
        Me.optFile.TabIndex = 0
        Me.optFile.Text = "File"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(16, 200)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 17)
        Me.Label6.TabIndex = 74
        Me.Label6.Text = "SMTP Server:"
        '
        'txtMailServer
        '
        Me.txtMailServer.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMailServer.Location = New System.Drawing.Point(96, 224)
        Me.txtMailServer.Name = "txtMailServer"
        Me.txtMailServer.Size = New System.Drawing.Size(344, 21)
        Me.txtMailServer.TabIndex = 10
        Me.txtMailServer.Text = ""
        '
        'chkUseDefaultMailServer
        '
        Me.chkUseDefaultMailServer.Location = New System.Drawing.Point(96, 200)
        Me.chkUseDefaultMailServer.Name = "chkUseDefaultMailServer"
        Me.chkUseDefaultMailServer.Size = New System.Drawing.Size(88, 16)
        Me.chkUseDefaultMailServer.TabIndex = 9
        Me.chkUseDefaultMailServer.Text = "Use Default"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.optOriginator)
        Me.Panel1.Controls.Add(Me.optEmailAddress)
        Me.Panel1.Controls.Add(Me.optDestUser)
        Me.Panel1.Location = New System.Drawing.Point(96, 48)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(344, 24)
        Me.Panel1.TabIndex = 2
        '
        'optOriginator
        '
        Me.optOriginator.Location = New System.Drawing.Point(234, 7)
        Me.optOriginator.Name = "optOriginator"
        Me.optOriginator.Size = New System.Drawing.Size(112, 16)
        Me.optOriginator.TabIndex = 2
        Me.optOriginator.Text = "Originator"
        '
        'optEmailAddress
        '
        Me.optEmailAddress.Location = New System.Drawing.Point(0, 7)
        Me.optEmailAddress.Name = "optEmailAddress"
        Me.optEmailAddress.Size = New System.Drawing.Size(64, 16)
        Me.optEmailAddress.TabIndex = 0
        Me.optEmailAddress.Text = "Specify"
        '
        'optDestUser
        '
        Me.optDestUser.Location = New System.Drawing.Point(96, 7)
        Me.optDestUser.Name = "optDestUser"
        Me.optDestUser.Size = New System.Drawing.Size(112, 16)
        Me.optDestUser.TabIndex = 1
        Me.optDestUser.Text = "Destination User"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(16, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 17)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Email Address:"
        '
        'txtEmailAddress
        '
        Me.txtEmailAddress.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEmailAddress.Location = New System.Drawing.Point(96, 80)
        Me.txtEmailAddress.Name = "txtEmailAddress"
        Me.txtEmailAddress.Size = New System.Drawing.Size(344, 21)
        Me.txtEmailAddress.TabIndex = 3
        Me.txtEmailAddress.Text = ""
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(16, 128)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(33, 17)
        Me.Label4.TabIndex = 61
        Me.Label4.Text = "Body:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(16, 104)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(45, 17)
        Me.Label3.TabIndex = 60
        Me.Label3.Text = "Subject:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(34, 17)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "From:"
        '
        'txtBody
        '
        Me.txtBody.AcceptsReturn = True
        Me.txtBody.AcceptsTab = True
        Me.txtBody.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBody.Location = New System.Drawing.Point(96, 128)
        Me.txtBody.Multiline = True
        Me.txtBody.Name = "txtBody"
        Me.txtBody.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtBody.Size = New System.Drawing.Size(344, 64)
        Me.txtBody.TabIndex = 7
        Me.txtBody.Text = ""
        '
        'txtSubject
        '
        Me.txtSubject.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSubject.Location = New System.Drawing.Point(96, 104)
        Me.txtSubject.Name = "txtSubject"
        Me.txtSubject.Size = New System.Drawing.Size(344, 21)
        Me.txtSubject.TabIndex = 5
        Me.txtSubject.Text = ""
        '
        'txtFrom
        '
        Me.txtFrom.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFrom.Location = New System.Drawing.Point(96, 24)
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.Size = New System.Drawing.Size(344, 21)
        Me.txtFrom.TabIndex = 0
        Me.txtFrom.Text = ""
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(2, 32)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(493, 310)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.cmdSMTPServer)
        Me.TabPage1.Controls.Add(Me.cmdBody)
        Me.TabPage1.Controls.Add(Me.cmdSubject)
        Me.TabPage1.Controls.Add(Me.cmdEmailAddress)
        Me.TabPage1.Controls.Add(Me.cmdFrom)
        Me.TabPage1.Controls.Add(Me.txtBody)
        Me.TabPage1.Controls.Add(Me.txtMailServer)
        Me.TabPage1.Controls.Add(Me.txtFrom)
        Me.TabPage1.Controls.Add(Me.Panel1)
        Me.TabPage1.Controls.Add(Me.txtEmailAddress)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.chkUseDefaultMailServer)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.txtSubject)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(485, 284)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Mail Content"
        '
        'cmdSMTPServer
        '
        Me.cmdSMTPServer.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSMTPServer.Location = New System.Drawing.Point(448, 224)
        Me.cmdSMTPServer.Name = "cmdSMTPServer"
        Me.cmdSMTPServer.Size = New System.Drawing.Size(24, 21)
        Me.cmdSMTPServer.TabIndex = 11
        Me.cmdSMTPServer.Text = "..."
        '
        'cmdBody
        '
        Me.cmdBody.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBody.Location = New System.Drawing.Point(448, 128)
        Me.cmdBody.Name = "cmdBody"
        Me.cmdBody.Size = New System.Drawing.Size(24, 21)
        Me.cmdBody.TabIndex = 8
        Me.cmdBody.Text = "..."
        '
        'cmdSubject
        '
        Me.cmdSubject.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSubject.Location = New System.Drawing.Point(448, 104)
        Me.cmdSubject.Name = "cmdSubject"
        Me.cmdSubject.Size = New System.Drawing.Size(24, 21)
        Me.cmdSubject.TabIndex = 6
        Me.cmdSubject.Text = "..."
        '
        'cmdEmailAddress
        '
        Me.cmdEmailAddress.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEmailAddress.Location = New System.Drawing.Point(448, 80)
        Me.cmdEmailAddress.Name = "cmdEmailAddress"
        Me.cmdEmailAddress.Size = New System.Drawing.Size(24, 21)
        Me.cmdEmailAddress.TabIndex = 4
        Me.cmdEmailAddress.Text = "..."
        '
        'cmdFrom
        '
        Me.cmdFrom.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFrom.Location = New System.Drawing.Point(448, 24)
        Me.cmdFrom.Name = "cmdFrom"
        Me.cmdFrom.Size = New System.Drawing.Size(24, 21)
        Me.cmdFrom.TabIndex = 1
        Me.cmdFrom.Text = "..."
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Controls.Add(Me.chkAttachment)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(485, 284)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Attachment"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtFileName)
        Me.GroupBox1.Controls.Add(Me.txtTempDirectory)
        Me.GroupBox1.Controls.Add(Me.txtProcessDataField)
        Me.GroupBox1.Controls.Add(Me.txtAttachmentPath)
        Me.GroupBox1.Controls.Add(Me.cmdFileName)
        Me.GroupBox1.Controls.Add(Me.cmdTempDirectory)
        Me.GroupBox1.Controls.Add(Me.cmdAttachmentPathDF)
        Me.GroupBox1.Controls.Add(Me.optProcessData)
        Me.GroupBox1.Controls.Add(Me.optFile)
        Me.GroupBox1.Controls.Add(Me.cmdProcDataField)
        Me.GroupBox1.Controls.Add(Me.cmdAttachmentPath)
        Me.GroupBox1.Controls.Add(Me.cmdBrowseTempDir)
        Me.GroupBox1.Controls.Add(Me.lblFileName)
        Me.GroupBox1.Controls.Add(Me.lblTempDir)
        Me.GroupBox1.Controls.Add(Me.lblAttachmentPath)
        Me.GroupBox1.Controls.Add(Me.lblProcessDataField)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 41)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(472, 208)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'txtFileName
        '
        Me.txtFileName.Location = New System.Drawing.Point(112, 168)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(256, 21)
        Me.txtFileName.TabIndex = 10
        Me.txtFileName.Text = ""
        '
        'txtTempDirectory
        '
        Me.txtTempDirectory.Location = New System.Drawing.Point(112, 144)
        Me.txtTempDirectory.Name = "txtTempDirectory"
        Me.txtTempDirectory.Size = New System.Drawing.Size(256, 21)
        Me.txtTempDirectory.TabIndex = 7
        Me.txtTempDirectory.Text = ""
        '
        'txtProcessDataField
        '
        Me.txtProcessDataField.Location = New System.Drawing.Point(112, 120)
        Me.txtProcessDataField.Name = "txtProcessDataField"
        Me.txtProcessDataField.Size = New System.Drawing.Size(256, 21)
        Me.txtProcessDataField.TabIndex = 5
        Me.txtProcessDataField.Text = ""
        '
        'txtAttachmentPath
        '
        Me.txtAttachmentPath.Location = New System.Drawing.Point(112, 40)
        Me.txtAttachmentPath.Name = "txtAttachmentPath"
        Me.txtAttachmentPath.Size = New System.Drawing.Size(256, 21)
        Me.txtAttachmentPath.TabIndex = 1
        Me.txtAttachmentPath.Text = ""
        '
        'cmdFileName
        '
        Me.cmdFileName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFileName.Location = New System.Drawing.Point(375, 168)
        Me.cmdFileName.Name = "cmdFileName"
        Me.cmdFileName.Size = New System.Drawing.Size(24, 21)
        Me.cmdFileName.TabIndex = 11
        Me.cmdFileName.Text = "..."
        '
        'cmdTempDirectory
        '
        Me.cmdTempDirectory.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTempDirectory.Location = New System.Drawing.Point(375, 144)
        Me.cmdTempDirectory.Name = "cmdTempDirectory"
        Me.cmdTempDirectory.Size = New System.Drawing.Size(24, 21)
        Me.cmdTempDirectory.TabIndex = 8
        Me.cmdTempDirectory.Text = "..."
        '
        'cmdAttachmentPathDF
        '
        Me.cmdAttachmentPathDF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAttachmentPathDF.Location = New System.Drawing.Point(375, 40)
        Me.cmdAttachmentPathDF.Name = "cmdAttachmentPathDF"
        Me.cmdAttachmentPathDF.Size = New System.Drawing.Size(24, 21)
        Me.cmdAttachmentPathDF.TabIndex = 2
        Me.cmdAttachmentPathDF.Text = "..."
        '
        'cmdGenCode
        '
        Me.cmdGenCode.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdGenCode.Location = New System.Drawing.Point(302, 356)
        Me.cmdGenCode.Name = "cmdGenCode"
        Me.cmdGenCode.Size = New System.Drawing.Size(92, 23)
        Me.cmdGenCode.TabIndex = 3
        Me.cmdGenCode.Text = "&Generate Code"
        '
        'optCode
        '
        Me.optCode.Location = New System.Drawing.Point(80, 356)
        Me.optCode.Name = "optCode"
        Me.optCode.Size = New System.Drawing.Size(72, 24)
        Me.optCode.TabIndex = 2
        Me.optCode.Text = "Use Code"
        '
        'optGUI
        '
        Me.optGUI.Location = New System.Drawing.Point(4, 356)
        Me.optGUI.Name = "optGUI"
        Me.optGUI.Size = New System.Drawing.Size(72, 24)
        Me.optGUI.TabIndex = 1
        Me.optGUI.Text = "Use GUI"
        '
        'cmdEditClientScript
        '
        Me.cmdEditClientScript.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEditClientScript.Location = New System.Drawing.Point(404, 356)
        Me.cmdEditClientScript.Name = "cmdEditClientScript"
        Me.cmdEditClientScript.Size = New System.Drawing.Size(92, 23)
        Me.cmdEditClientScript.TabIndex = 4
        Me.cmdEditClientScript.Text = "&Edit Code"
        '
        'GroupBox12
        '
        Me.GroupBox12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox12.Location = New System.Drawing.Point(2, 9)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(494, 4)
        Me.GroupBox12.TabIndex = 77
        Me.GroupBox12.TabStop = False
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(2, 3)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(122, 17)
        Me.lblTitle.TabIndex = 76
        Me.lblTitle.Text = "Server Mail Event Item "
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ServerMailCodeItem
        '
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.GroupBox12)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.optGUI)
        Me.Controls.Add(Me.cmdGenCode)
        Me.Controls.Add(Me.cmdEditClientScript)
        Me.Controls.Add(Me.optCode)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ServerMailCodeItem"
        Me.Size = New System.Drawing.Size(504, 392)
        Me.Panel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cmdProcDataField As System.Windows.Forms.Button
    Friend WithEvents chkAttachment As System.Windows.Forms.CheckBox
    Friend WithEvents cmdAttachmentPath As System.Windows.Forms.Button
    Friend WithEvents cmdBrowseTempDir As System.Windows.Forms.Button
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents lblTempDir As System.Windows.Forms.Label
    Friend WithEvents lblAttachmentPath As System.Windows.Forms.Label
    Friend WithEvents lblProcessDataField As System.Windows.Forms.Label
    Friend WithEvents optProcessData As System.Windows.Forms.RadioButton
    Friend WithEvents optFile As System.Windows.Forms.RadioButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtMailServer As System.Windows.Forms.TextBox
    Friend WithEvents chkUseDefaultMailServer As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents optOriginator As System.Windows.Forms.RadioButton
    Friend WithEvents optEmailAddress As System.Windows.Forms.RadioButton
    Friend WithEvents optDestUser As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtEmailAddress As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtBody As System.Windows.Forms.TextBox
    Friend WithEvents txtSubject As System.Windows.Forms.TextBox
    Friend WithEvents txtFrom As System.Windows.Forms.TextBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents cmdGenCode As System.Windows.Forms.Button
    Friend WithEvents optCode As System.Windows.Forms.RadioButton
    Friend WithEvents optGUI As System.Windows.Forms.RadioButton
    Friend WithEvents cmdEditClientScript As System.Windows.Forms.Button
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdFrom As System.Windows.Forms.Button
    Friend WithEvents cmdEmailAddress As System.Windows.Forms.Button
    Friend WithEvents cmdSubject As System.Windows.Forms.Button
    Friend WithEvents cmdBody As System.Windows.Forms.Button
    Friend WithEvents cmdSMTPServer As System.Windows.Forms.Button
    Friend WithEvents cmdTempDirectory As System.Windows.Forms.Button
    Friend WithEvents cmdFileName As System.Windows.Forms.Button
    Friend WithEvents cmdAttachmentPathDF As System.Windows.Forms.Button
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents txtTempDirectory As System.Windows.Forms.TextBox
    Friend WithEvents txtProcessDataField As System.Windows.Forms.TextBox
    Friend WithEvents txtAttachmentPath As System.Windows.Forms.TextBox

End Class
