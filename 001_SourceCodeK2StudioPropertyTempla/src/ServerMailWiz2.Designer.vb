Partial Class ServerMailWiz2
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
    Friend WithEvents cmdProcDataField As System.Windows.Forms.Button
    Friend WithEvents chkAttachment As System.Windows.Forms.CheckBox
    Friend WithEvents cmdAttachmentPath As System.Windows.Forms.Button
    Friend WithEvents cmdBrowseTempDir As System.Windows.Forms.Button
    Friend WithEvents optProcessData As System.Windows.Forms.RadioButton
    Friend WithEvents optFile As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents lblTempDir As System.Windows.Forms.Label
    Friend WithEvents lblAttachmentPath As System.Windows.Forms.Label
    Friend WithEvents lblProcessDataField As System.Windows.Forms.Label
    Friend WithEvents cmdFileName As System.Windows.Forms.Button
    Friend WithEvents cmdTempDirectory As System.Windows.Forms.Button
    Friend WithEvents cmdAttachmentPathDF As System.Windows.Forms.Button
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents txtTempDirectory As System.Windows.Forms.TextBox
    Friend WithEvents txtProcessDataField As System.Windows.Forms.TextBox
    Friend WithEvents txtAttachmentPath As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmdProcDataField = New System.Windows.Forms.Button
        Me.chkAttachment = New System.Windows.Forms.CheckBox
        Me.cmdAttachmentPath = New System.Windows.Forms.Button
        Me.cmdBrowseTempDir = New System.Windows.Forms.Button
        Me.lblFileName = New System.Windows.Forms.Label
        Me.lblTempDir = New System.Windows.Forms.Label
        Me.lblAttachmentPath = New System.Windows.Forms.Label
        Me.lblProcessDataField = New System.Windows.Forms.Label
        Me.optProcessData = New System.Windows.Forms.RadioButton
        Me.optFile = New System.Windows.Forms.RadioButton
        Me.Label5 = New System.Windows.Forms.Label
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.cmdFileName = New System.Windows.Forms.Button
        Me.cmdTempDirectory = New System.Windows.Forms.Button
        Me.cmdAttachmentPathDF = New System.Windows.Forms.Button
        Me.txtFileName = New System.Windows.Forms.TextBox
        Me.txtTempDirectory = New System.Windows.Forms.TextBox
        Me.txtProcessDataField = New System.Windows.Forms.TextBox
        Me.txtAttachmentPath = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'cmdProcDataField
        '
        Me.cmdProcDataField.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdProcDataField.Location = New System.Drawing.Point(431, 165)
        Me.cmdProcDataField.Name = "cmdProcDataField"
        Me.cmdProcDataField.Size = New System.Drawing.Size(24, 21)
        Me.cmdProcDataField.TabIndex = 7
        Me.cmdProcDataField.Text = "..."
        '
        'chkAttachment
        '
        Me.chkAttachment.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.chkAttachment.Location = New System.Drawing.Point(24, 48)
        Me.chkAttachment.Name = "chkAttachment"
        Me.chkAttachment.TabIndex = 0
        Me.chkAttachment.Text = "Attachment"
        '
        'cmdAttachmentPath
        '
        Me.cmdAttachmentPath.Enabled = False
        Me.cmdAttachmentPath.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdAttachmentPath.Location = New System.Drawing.Point(460, 101)
        Me.cmdAttachmentPath.Name = "cmdAttachmentPath"
        Me.cmdAttachmentPath.Size = New System.Drawing.Size(56, 21)
        Me.cmdAttachmentPath.TabIndex = 4
        Me.cmdAttachmentPath.Text = "&Browse"
        '
        'cmdBrowseTempDir
        '
        Me.cmdBrowseTempDir.Enabled = False
        Me.cmdBrowseTempDir.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdBrowseTempDir.Location = New System.Drawing.Point(460, 189)
        Me.cmdBrowseTempDir.Name = "cmdBrowseTempDir"
        Me.cmdBrowseTempDir.Size = New System.Drawing.Size(56, 21)
        Me.cmdBrowseTempDir.TabIndex = 10
        Me.cmdBrowseTempDir.Text = "&Browse"
        '
        'lblFileName
        '
        Me.lblFileName.AutoSize = True
        Me.lblFileName.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lblFileName.Location = New System.Drawing.Point(24, 215)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(58, 17)
        Me.lblFileName.TabIndex = 30
        Me.lblFileName.Text = "File Name:"
        '
        'lblTempDir
        '
        Me.lblTempDir.AutoSize = True
        Me.lblTempDir.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lblTempDir.Location = New System.Drawing.Point(24, 192)
        Me.lblTempDir.Name = "lblTempDir"
        Me.lblTempDir.Size = New System.Drawing.Size(85, 17)
        Me.lblTempDir.TabIndex = 29
        Me.lblTempDir.Text = "Temp Directory:"
        '
        'lblAttachmentPath
        '
        Me.lblAttachmentPath.AutoSize = True
        Me.lblAttachmentPath.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lblAttachmentPath.Location = New System.Drawing.Point(24, 103)
        Me.lblAttachmentPath.Name = "lblAttachmentPath"
        Me.lblAttachmentPath.Size = New System.Drawing.Size(91, 17)
        Me.lblAttachmentPath.TabIndex = 27
        Me.lblAttachmentPath.Text = "Attachment Path:"
        '
        'lblProcessDataField
        '
        Me.lblProcessDataField.AutoSize = True
        Me.lblProcessDataField.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lblProcessDataField.Location = New System.Drawing.Point(24, 167)
        Me.lblProcessDataField.Name = "lblProcessDataField"
        Me.lblProcessDataField.TabIndex = 24
        Me.lblProcessDataField.Text = "Process Data Field:"
        '
        'optProcessData
        '
        Me.optProcessData.Enabled = False
        Me.optProcessData.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.optProcessData.Location = New System.Drawing.Point(24, 137)
        Me.optProcessData.Name = "optProcessData"
        Me.optProcessData.TabIndex = 5
        Me.optProcessData.Text = "Process Data"
        '
        'optFile
        '
        Me.optFile.Checked = True
        Me.optFile.Enabled = False
        Me.optFile.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.optFile.Location = New System.Drawing.Point(24, 78)
        Me.optFile.Name = "optFile"
        Me.optFile.Size = New System.Drawing.Size(48, 16)
        Me.optFile.TabIndex = 1
        Me.optFile.TabStop = True
        Me.optFile.Text = "File"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(24, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(144, 23)
        Me.Label5.TabIndex = 32
        Me.Label5.Text = "Mail Attachment Details"
        '
        'cmdFileName
        '
        Me.cmdFileName.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdFileName.Location = New System.Drawing.Point(431, 213)
        Me.cmdFileName.Name = "cmdFileName"
        Me.cmdFileName.Size = New System.Drawing.Size(24, 21)
        Me.cmdFileName.TabIndex = 12
        Me.cmdFileName.Text = "..."
        '
        'cmdTempDirectory
        '
        Me.cmdTempDirectory.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdTempDirectory.Location = New System.Drawing.Point(431, 189)
        Me.cmdTempDirectory.Name = "cmdTempDirectory"
        Me.cmdTempDirectory.Size = New System.Drawing.Size(24, 21)
        Me.cmdTempDirectory.TabIndex = 9
        Me.cmdTempDirectory.Text = "..."
        '
        'cmdAttachmentPathDF
        '
        Me.cmdAttachmentPathDF.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdAttachmentPathDF.Location = New System.Drawing.Point(431, 101)
        Me.cmdAttachmentPathDF.Name = "cmdAttachmentPathDF"
        Me.cmdAttachmentPathDF.Size = New System.Drawing.Size(24, 21)
        Me.cmdAttachmentPathDF.TabIndex = 3
        Me.cmdAttachmentPathDF.Text = "..."
        '
        'txtFileName
        '
        Me.txtFileName.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtFileName.Location = New System.Drawing.Point(136, 213)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(288, 21)
        Me.txtFileName.TabIndex = 11
        Me.txtFileName.Text = ""
        '
        'txtTempDirectory
        '
        Me.txtTempDirectory.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtTempDirectory.Location = New System.Drawing.Point(136, 189)
        Me.txtTempDirectory.Name = "txtTempDirectory"
        Me.txtTempDirectory.Size = New System.Drawing.Size(288, 21)
        Me.txtTempDirectory.TabIndex = 8
        Me.txtTempDirectory.Text = ""
        '
        'txtProcessDataField
        '
        Me.txtProcessDataField.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtProcessDataField.Location = New System.Drawing.Point(136, 165)
        Me.txtProcessDataField.Name = "txtProcessDataField"
        Me.txtProcessDataField.Size = New System.Drawing.Size(288, 21)
        Me.txtProcessDataField.TabIndex = 6
        Me.txtProcessDataField.Text = ""
        '
        'txtAttachmentPath
        '
        Me.txtAttachmentPath.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtAttachmentPath.Location = New System.Drawing.Point(136, 101)
        Me.txtAttachmentPath.Name = "txtAttachmentPath"
        Me.txtAttachmentPath.Size = New System.Drawing.Size(288, 21)
        Me.txtAttachmentPath.TabIndex = 2
        Me.txtAttachmentPath.Text = ""
        '
        'ServerMailWiz2
        '
        Me.Controls.Add(Me.txtFileName)
        Me.Controls.Add(Me.txtTempDirectory)
        Me.Controls.Add(Me.txtProcessDataField)
        Me.Controls.Add(Me.txtAttachmentPath)
        Me.Controls.Add(Me.cmdFileName)
        Me.Controls.Add(Me.cmdTempDirectory)
        Me.Controls.Add(Me.cmdAttachmentPathDF)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cmdProcDataField)
        Me.Controls.Add(Me.chkAttachment)
        Me.Controls.Add(Me.cmdAttachmentPath)
        Me.Controls.Add(Me.cmdBrowseTempDir)
        Me.Controls.Add(Me.lblFileName)
        Me.Controls.Add(Me.lblTempDir)
        Me.Controls.Add(Me.lblAttachmentPath)
        Me.Controls.Add(Me.lblProcessDataField)
        Me.Controls.Add(Me.optProcessData)
        Me.Controls.Add(Me.optFile)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Name = "ServerMailWiz2"
        Me.Size = New System.Drawing.Size(528, 272)
        Me.ResumeLayout(False)

    End Sub

End Class
