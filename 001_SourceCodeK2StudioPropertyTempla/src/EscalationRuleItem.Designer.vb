Partial Class EscalationRuleItem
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

    Friend WithEvents OpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents optTimeSpan As System.Windows.Forms.RadioButton
    Friend WithEvents optDate As System.Windows.Forms.RadioButton
    Friend WithEvents cmdEditCode As System.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents cboSeconds As System.Windows.Forms.ComboBox
    Friend WithEvents cboDays As System.Windows.Forms.ComboBox
    Friend WithEvents cboHours As System.Windows.Forms.ComboBox
    Friend WithEvents cboMinutes As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents chkTimeSpan As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents DatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents TimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents cboRepeat1 As System.Windows.Forms.ComboBox
    Friend WithEvents chkRepeat1 As System.Windows.Forms.CheckBox
    Friend WithEvents cboRepeat2 As System.Windows.Forms.ComboBox
    Friend WithEvents chkRepeat2 As System.Windows.Forms.CheckBox
    Friend WithEvents cboSeconds2 As System.Windows.Forms.ComboBox
    Friend WithEvents cboDays2 As System.Windows.Forms.ComboBox
    Friend WithEvents cboHours2 As System.Windows.Forms.ComboBox
    Friend WithEvents cboMinutes2 As System.Windows.Forms.ComboBox
    Friend WithEvents optGUI As System.Windows.Forms.RadioButton
    Friend WithEvents cmdGenCode As System.Windows.Forms.Button
    Friend WithEvents optCode As System.Windows.Forms.RadioButton
    Friend WithEvents grpTimeSpan As System.Windows.Forms.GroupBox
    Friend WithEvents grpDate As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.OpenFile = New System.Windows.Forms.OpenFileDialog
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.optTimeSpan = New System.Windows.Forms.RadioButton
        Me.optDate = New System.Windows.Forms.RadioButton
        Me.cmdEditCode = New System.Windows.Forms.Button
        Me.grpTimeSpan = New System.Windows.Forms.GroupBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.cboRepeat1 = New System.Windows.Forms.ComboBox
        Me.chkRepeat1 = New System.Windows.Forms.CheckBox
        Me.cboSeconds = New System.Windows.Forms.ComboBox
        Me.cboDays = New System.Windows.Forms.ComboBox
        Me.cboHours = New System.Windows.Forms.ComboBox
        Me.cboMinutes = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.grpDate = New System.Windows.Forms.GroupBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.cboRepeat2 = New System.Windows.Forms.ComboBox
        Me.chkRepeat2 = New System.Windows.Forms.CheckBox
        Me.chkTimeSpan = New System.Windows.Forms.CheckBox
        Me.cboSeconds2 = New System.Windows.Forms.ComboBox
        Me.cboDays2 = New System.Windows.Forms.ComboBox
        Me.cboHours2 = New System.Windows.Forms.ComboBox
        Me.cboMinutes2 = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.DatePicker = New System.Windows.Forms.DateTimePicker
        Me.TimePicker = New System.Windows.Forms.DateTimePicker
        Me.optGUI = New System.Windows.Forms.RadioButton
        Me.cmdGenCode = New System.Windows.Forms.Button
        Me.optCode = New System.Windows.Forms.RadioButton
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.grpTimeSpan.SuspendLayout()
        Me.grpDate.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 9)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(494, 4)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label1.Location = New System.Drawing.Point(2, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(83, 17)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Escalation Rule "
        '
        'optTimeSpan
        '
        Me.optTimeSpan.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.optTimeSpan.Location = New System.Drawing.Point(2, 30)
        Me.optTimeSpan.Name = "optTimeSpan"
        Me.optTimeSpan.Size = New System.Drawing.Size(104, 16)
        Me.optTimeSpan.TabIndex = 0
        Me.optTimeSpan.Text = "Escalate After:"
        '
        'optDate
        '
        Me.optDate.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.optDate.Location = New System.Drawing.Point(112, 30)
        Me.optDate.Name = "optDate"
        Me.optDate.Size = New System.Drawing.Size(104, 16)
        Me.optDate.TabIndex = 5
        Me.optDate.Text = "Escalate On:"
        '
        'cmdEditCode
        '
        Me.cmdEditCode.Location = New System.Drawing.Point(384, 16)
        Me.cmdEditCode.Name = "cmdEditCode"
        Me.cmdEditCode.Size = New System.Drawing.Size(92, 23)
        Me.cmdEditCode.TabIndex = 47
        Me.cmdEditCode.Text = "&Edit Code"
        '
        'grpTimeSpan
        '
        Me.grpTimeSpan.Controls.Add(Me.Label13)
        Me.grpTimeSpan.Controls.Add(Me.cboRepeat1)
        Me.grpTimeSpan.Controls.Add(Me.chkRepeat1)
        Me.grpTimeSpan.Controls.Add(Me.cboSeconds)
        Me.grpTimeSpan.Controls.Add(Me.cboDays)
        Me.grpTimeSpan.Controls.Add(Me.cboHours)
        Me.grpTimeSpan.Controls.Add(Me.cboMinutes)
        Me.grpTimeSpan.Controls.Add(Me.Label5)
        Me.grpTimeSpan.Controls.Add(Me.Label4)
        Me.grpTimeSpan.Controls.Add(Me.Label3)
        Me.grpTimeSpan.Controls.Add(Me.Label2)
        Me.grpTimeSpan.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.grpTimeSpan.Location = New System.Drawing.Point(2, 48)
        Me.grpTimeSpan.Name = "grpTimeSpan"
        Me.grpTimeSpan.Size = New System.Drawing.Size(494, 280)
        Me.grpTimeSpan.TabIndex = 63
        Me.grpTimeSpan.TabStop = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(218, 76)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(31, 17)
        Me.Label13.TabIndex = 73
        Me.Label13.Text = "times"
        '
        'cboRepeat1
        '
        Me.cboRepeat1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboRepeat1.Location = New System.Drawing.Point(154, 74)
        Me.cboRepeat1.MaxLength = 5
        Me.cboRepeat1.Name = "cboRepeat1"
        Me.cboRepeat1.Size = New System.Drawing.Size(56, 21)
        Me.cboRepeat1.TabIndex = 72
        '
        'chkRepeat1
        '
        Me.chkRepeat1.Location = New System.Drawing.Point(16, 72)
        Me.chkRepeat1.Name = "chkRepeat1"
        Me.chkRepeat1.Size = New System.Drawing.Size(120, 24)
        Me.chkRepeat1.TabIndex = 71
        Me.chkRepeat1.Text = "to be repeated for:"
        '
        'cboSeconds
        '
        Me.cboSeconds.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSeconds.Location = New System.Drawing.Point(381, 30)
        Me.cboSeconds.MaxLength = 5
        Me.cboSeconds.Name = "cboSeconds"
        Me.cboSeconds.Size = New System.Drawing.Size(56, 21)
        Me.cboSeconds.TabIndex = 66
        '
        'cboDays
        '
        Me.cboDays.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDays.Location = New System.Drawing.Point(50, 30)
        Me.cboDays.MaxLength = 5
        Me.cboDays.Name = "cboDays"
        Me.cboDays.Size = New System.Drawing.Size(56, 21)
        Me.cboDays.TabIndex = 63
        '
        'cboHours
        '
        Me.cboHours.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboHours.Location = New System.Drawing.Point(154, 30)
        Me.cboHours.MaxLength = 5
        Me.cboHours.Name = "cboHours"
        Me.cboHours.Size = New System.Drawing.Size(56, 21)
        Me.cboHours.TabIndex = 64
        '
        'cboMinutes
        '
        Me.cboMinutes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboMinutes.Location = New System.Drawing.Point(266, 30)
        Me.cboMinutes.MaxLength = 5
        Me.cboMinutes.Name = "cboMinutes"
        Me.cboMinutes.Size = New System.Drawing.Size(56, 21)
        Me.cboMinutes.TabIndex = 65
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(114, 32)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(37, 17)
        Me.Label5.TabIndex = 70
        Me.Label5.Text = "Hours:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(218, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(47, 17)
        Me.Label4.TabIndex = 69
        Me.Label4.Text = "Minutes:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(330, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(49, 17)
        Me.Label3.TabIndex = 68
        Me.Label3.Text = "Seconds:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(16, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(33, 17)
        Me.Label2.TabIndex = 67
        Me.Label2.Text = "Days:"
        '
        'grpDate
        '
        Me.grpDate.Controls.Add(Me.Label12)
        Me.grpDate.Controls.Add(Me.cboRepeat2)
        Me.grpDate.Controls.Add(Me.chkRepeat2)
        Me.grpDate.Controls.Add(Me.chkTimeSpan)
        Me.grpDate.Controls.Add(Me.cboSeconds2)
        Me.grpDate.Controls.Add(Me.cboDays2)
        Me.grpDate.Controls.Add(Me.cboHours2)
        Me.grpDate.Controls.Add(Me.cboMinutes2)
        Me.grpDate.Controls.Add(Me.Label8)
        Me.grpDate.Controls.Add(Me.Label9)
        Me.grpDate.Controls.Add(Me.Label10)
        Me.grpDate.Controls.Add(Me.Label11)
        Me.grpDate.Controls.Add(Me.Label7)
        Me.grpDate.Controls.Add(Me.Label6)
        Me.grpDate.Controls.Add(Me.DatePicker)
        Me.grpDate.Controls.Add(Me.TimePicker)
        Me.grpDate.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.grpDate.Location = New System.Drawing.Point(2, 48)
        Me.grpDate.Name = "grpDate"
        Me.grpDate.Size = New System.Drawing.Size(494, 280)
        Me.grpDate.TabIndex = 64
        Me.grpDate.TabStop = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(232, 153)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(31, 17)
        Me.Label12.TabIndex = 75
        Me.Label12.Text = "times"
        '
        'cboRepeat2
        '
        Me.cboRepeat2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboRepeat2.Location = New System.Drawing.Point(160, 151)
        Me.cboRepeat2.MaxLength = 5
        Me.cboRepeat2.Name = "cboRepeat2"
        Me.cboRepeat2.Size = New System.Drawing.Size(56, 21)
        Me.cboRepeat2.TabIndex = 74
        '
        'chkRepeat2
        '
        Me.chkRepeat2.Location = New System.Drawing.Point(16, 151)
        Me.chkRepeat2.Name = "chkRepeat2"
        Me.chkRepeat2.Size = New System.Drawing.Size(128, 24)
        Me.chkRepeat2.TabIndex = 73
        Me.chkRepeat2.Text = "to be repeated for:"
        '
        'chkTimeSpan
        '
        Me.chkTimeSpan.Location = New System.Drawing.Point(16, 72)
        Me.chkTimeSpan.Name = "chkTimeSpan"
        Me.chkTimeSpan.Size = New System.Drawing.Size(112, 24)
        Me.chkTimeSpan.TabIndex = 72
        Me.chkTimeSpan.Text = "and then after :"
        '
        'cboSeconds2
        '
        Me.cboSeconds2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSeconds2.Location = New System.Drawing.Point(395, 111)
        Me.cboSeconds2.MaxLength = 5
        Me.cboSeconds2.Name = "cboSeconds2"
        Me.cboSeconds2.Size = New System.Drawing.Size(56, 21)
        Me.cboSeconds2.TabIndex = 67
        '
        'cboDays2
        '
        Me.cboDays2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDays2.Location = New System.Drawing.Point(53, 111)
        Me.cboDays2.MaxLength = 5
        Me.cboDays2.Name = "cboDays2"
        Me.cboDays2.Size = New System.Drawing.Size(56, 21)
        Me.cboDays2.TabIndex = 64
        '
        'cboHours2
        '
        Me.cboHours2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboHours2.Location = New System.Drawing.Point(160, 111)
        Me.cboHours2.MaxLength = 5
        Me.cboHours2.Name = "cboHours2"
        Me.cboHours2.Size = New System.Drawing.Size(56, 21)
        Me.cboHours2.TabIndex = 65
        '
        'cboMinutes2
        '
        Me.cboMinutes2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboMinutes2.Location = New System.Drawing.Point(280, 111)
        Me.cboMinutes2.MaxLength = 5
        Me.cboMinutes2.Name = "cboMinutes2"
        Me.cboMinutes2.Size = New System.Drawing.Size(56, 21)
        Me.cboMinutes2.TabIndex = 66
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(120, 113)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(37, 17)
        Me.Label8.TabIndex = 71
        Me.Label8.Text = "Hours:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(232, 113)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(47, 17)
        Me.Label9.TabIndex = 70
        Me.Label9.Text = "Minutes:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(344, 113)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(49, 17)
        Me.Label10.TabIndex = 69
        Me.Label10.Text = "Seconds:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(16, 113)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(33, 17)
        Me.Label11.TabIndex = 68
        Me.Label11.Text = "Days:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(260, 32)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(33, 17)
        Me.Label7.TabIndex = 63
        Me.Label7.Text = "Time:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(16, 32)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(32, 17)
        Me.Label6.TabIndex = 62
        Me.Label6.Text = "Date:"
        '
        'DatePicker
        '
        Me.DatePicker.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DatePicker.Location = New System.Drawing.Point(53, 30)
        Me.DatePicker.Name = "DatePicker"
        Me.DatePicker.Size = New System.Drawing.Size(192, 21)
        Me.DatePicker.TabIndex = 60
        Me.DatePicker.Value = New Date(2003, 4, 15, 0, 0, 0, 0)
        '
        'TimePicker
        '
        Me.TimePicker.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.TimePicker.Location = New System.Drawing.Point(296, 30)
        Me.TimePicker.Name = "TimePicker"
        Me.TimePicker.ShowUpDown = True
        Me.TimePicker.Size = New System.Drawing.Size(88, 21)
        Me.TimePicker.TabIndex = 61
        Me.TimePicker.Value = New Date(2003, 4, 17, 0, 0, 0, 0)
        '
        'optGUI
        '
        Me.optGUI.Location = New System.Drawing.Point(24, 16)
        Me.optGUI.Name = "optGUI"
        Me.optGUI.Size = New System.Drawing.Size(72, 24)
        Me.optGUI.TabIndex = 66
        Me.optGUI.Text = "Use GUI"
        '
        'cmdGenCode
        '
        Me.cmdGenCode.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdGenCode.Location = New System.Drawing.Point(283, 16)
        Me.cmdGenCode.Name = "cmdGenCode"
        Me.cmdGenCode.Size = New System.Drawing.Size(92, 23)
        Me.cmdGenCode.TabIndex = 68
        Me.cmdGenCode.Text = "&Generate Code"
        '
        'optCode
        '
        Me.optCode.Location = New System.Drawing.Point(104, 16)
        Me.optCode.Name = "optCode"
        Me.optCode.Size = New System.Drawing.Size(72, 24)
        Me.optCode.TabIndex = 67
        Me.optCode.Text = "Use Code"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmdGenCode)
        Me.GroupBox3.Controls.Add(Me.optGUI)
        Me.GroupBox3.Controls.Add(Me.optCode)
        Me.GroupBox3.Controls.Add(Me.cmdEditCode)
        Me.GroupBox3.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.GroupBox3.Location = New System.Drawing.Point(2, 336)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(494, 48)
        Me.GroupBox3.TabIndex = 69
        Me.GroupBox3.TabStop = False
        '
        'EscalationRuleItem
        '
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.optTimeSpan)
        Me.Controls.Add(Me.optDate)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.grpDate)
        Me.Controls.Add(Me.grpTimeSpan)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Name = "EscalationRuleItem"
        Me.Size = New System.Drawing.Size(504, 384)
        Me.grpTimeSpan.ResumeLayout(False)
        Me.grpDate.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
