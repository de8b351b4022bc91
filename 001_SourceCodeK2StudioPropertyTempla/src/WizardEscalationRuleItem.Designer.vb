<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WizardEscalationRuleItem
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents OpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents optTimeSpan As System.Windows.Forms.RadioButton
    Friend WithEvents optDate As System.Windows.Forms.RadioButton
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents cboSeconds As System.Windows.Forms.ComboBox
    Friend WithEvents cboDays As System.Windows.Forms.ComboBox
    Friend WithEvents cboHours As System.Windows.Forms.ComboBox
    Friend WithEvents cboMinutes As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboRepeat1 As System.Windows.Forms.ComboBox
    Friend WithEvents chkRepeat1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cboRepeat2 As System.Windows.Forms.ComboBox
    Friend WithEvents chkRepeat2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTimeSpan As System.Windows.Forms.CheckBox
    Friend WithEvents cboSeconds2 As System.Windows.Forms.ComboBox
    Friend WithEvents cboDays2 As System.Windows.Forms.ComboBox
    Friend WithEvents cboHours2 As System.Windows.Forms.ComboBox
    Friend WithEvents cboMinutes2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents DatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents TimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents grpTimeSpan As System.Windows.Forms.GroupBox
    Friend WithEvents grpDate As System.Windows.Forms.GroupBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.OpenFile = New System.Windows.Forms.OpenFileDialog
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.optTimeSpan = New System.Windows.Forms.RadioButton
        Me.optDate = New System.Windows.Forms.RadioButton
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
        Me.grpTimeSpan.SuspendLayout()
        Me.grpDate.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.GroupBox1.Location = New System.Drawing.Point(104, 30)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(408, 4)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label1.Location = New System.Drawing.Point(24, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 17)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Escalation Rule"
        '
        'optTimeSpan
        '
        Me.optTimeSpan.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.optTimeSpan.Location = New System.Drawing.Point(32, 56)
        Me.optTimeSpan.Name = "optTimeSpan"
        Me.optTimeSpan.TabIndex = 0
        Me.optTimeSpan.Text = "Escalate After:"
        '
        'optDate
        '
        Me.optDate.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.optDate.Location = New System.Drawing.Point(176, 56)
        Me.optDate.Name = "optDate"
        Me.optDate.TabIndex = 5
        Me.optDate.Text = "Escalate On:"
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
        Me.grpTimeSpan.Location = New System.Drawing.Point(24, 80)
        Me.grpTimeSpan.Name = "grpTimeSpan"
        Me.grpTimeSpan.Size = New System.Drawing.Size(488, 104)
        Me.grpTimeSpan.TabIndex = 63
        Me.grpTimeSpan.TabStop = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(224, 66)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(31, 17)
        Me.Label13.TabIndex = 73
        Me.Label13.Text = "times"
        '
        'cboRepeat1
        '
        Me.cboRepeat1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboRepeat1.Location = New System.Drawing.Point(160, 63)
        Me.cboRepeat1.MaxLength = 5
        Me.cboRepeat1.Name = "cboRepeat1"
        Me.cboRepeat1.Size = New System.Drawing.Size(56, 21)
        Me.cboRepeat1.TabIndex = 72
        '
        'chkRepeat1
        '
        Me.chkRepeat1.Location = New System.Drawing.Point(24, 59)
        Me.chkRepeat1.Name = "chkRepeat1"
        Me.chkRepeat1.Size = New System.Drawing.Size(128, 24)
        Me.chkRepeat1.TabIndex = 71
        Me.chkRepeat1.Text = "to be repeated for:"
        '
        'cboSeconds
        '
        Me.cboSeconds.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSeconds.Location = New System.Drawing.Point(384, 23)
        Me.cboSeconds.MaxLength = 5
        Me.cboSeconds.Name = "cboSeconds"
        Me.cboSeconds.Size = New System.Drawing.Size(56, 21)
        Me.cboSeconds.TabIndex = 66
        '
        'cboDays
        '
        Me.cboDays.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDays.Location = New System.Drawing.Point(56, 23)
        Me.cboDays.MaxLength = 5
        Me.cboDays.Name = "cboDays"
        Me.cboDays.Size = New System.Drawing.Size(56, 21)
        Me.cboDays.TabIndex = 63
        '
        'cboHours
        '
        Me.cboHours.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboHours.Location = New System.Drawing.Point(160, 23)
        Me.cboHours.MaxLength = 5
        Me.cboHours.Name = "cboHours"
        Me.cboHours.Size = New System.Drawing.Size(56, 21)
        Me.cboHours.TabIndex = 64
        '
        'cboMinutes
        '
        Me.cboMinutes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboMinutes.Location = New System.Drawing.Point(272, 23)
        Me.cboMinutes.MaxLength = 5
        Me.cboMinutes.Name = "cboMinutes"
        Me.cboMinutes.Size = New System.Drawing.Size(56, 21)
        Me.cboMinutes.TabIndex = 65
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(120, 23)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(37, 17)
        Me.Label5.TabIndex = 70
        Me.Label5.Text = "Hours:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(224, 23)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(47, 17)
        Me.Label4.TabIndex = 69
        Me.Label4.Text = "Minutes:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(336, 23)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(49, 17)
        Me.Label3.TabIndex = 68
        Me.Label3.Text = "Seconds:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(22, 23)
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
        Me.grpDate.Location = New System.Drawing.Point(24, 80)
        Me.grpDate.Name = "grpDate"
        Me.grpDate.Size = New System.Drawing.Size(488, 184)
        Me.grpDate.TabIndex = 65
        Me.grpDate.TabStop = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(224, 143)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(31, 17)
        Me.Label12.TabIndex = 75
        Me.Label12.Text = "times"
        '
        'cboRepeat2
        '
        Me.cboRepeat2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboRepeat2.Location = New System.Drawing.Point(160, 139)
        Me.cboRepeat2.MaxLength = 5
        Me.cboRepeat2.Name = "cboRepeat2"
        Me.cboRepeat2.Size = New System.Drawing.Size(56, 21)
        Me.cboRepeat2.TabIndex = 74
        '
        'chkRepeat2
        '
        Me.chkRepeat2.Location = New System.Drawing.Point(24, 137)
        Me.chkRepeat2.Name = "chkRepeat2"
        Me.chkRepeat2.Size = New System.Drawing.Size(136, 24)
        Me.chkRepeat2.TabIndex = 73
        Me.chkRepeat2.Text = "to be repeated for:"
        '
        'chkTimeSpan
        '
        Me.chkTimeSpan.Location = New System.Drawing.Point(24, 61)
        Me.chkTimeSpan.Name = "chkTimeSpan"
        Me.chkTimeSpan.Size = New System.Drawing.Size(136, 24)
        Me.chkTimeSpan.TabIndex = 72
        Me.chkTimeSpan.Text = "and then after :"
        '
        'cboSeconds2
        '
        Me.cboSeconds2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSeconds2.Location = New System.Drawing.Point(384, 99)
        Me.cboSeconds2.MaxLength = 5
        Me.cboSeconds2.Name = "cboSeconds2"
        Me.cboSeconds2.Size = New System.Drawing.Size(56, 21)
        Me.cboSeconds2.TabIndex = 67
        '
        'cboDays2
        '
        Me.cboDays2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDays2.Location = New System.Drawing.Point(56, 99)
        Me.cboDays2.MaxLength = 5
        Me.cboDays2.Name = "cboDays2"
        Me.cboDays2.Size = New System.Drawing.Size(56, 21)
        Me.cboDays2.TabIndex = 64
        '
        'cboHours2
        '
        Me.cboHours2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboHours2.Location = New System.Drawing.Point(160, 99)
        Me.cboHours2.MaxLength = 5
        Me.cboHours2.Name = "cboHours2"
        Me.cboHours2.Size = New System.Drawing.Size(56, 21)
        Me.cboHours2.TabIndex = 65
        '
        'cboMinutes2
        '
        Me.cboMinutes2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboMinutes2.Location = New System.Drawing.Point(272, 99)
        Me.cboMinutes2.MaxLength = 5
        Me.cboMinutes2.Name = "cboMinutes2"
        Me.cboMinutes2.Size = New System.Drawing.Size(56, 21)
        Me.cboMinutes2.TabIndex = 66
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(120, 101)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(37, 17)
        Me.Label8.TabIndex = 71
        Me.Label8.Text = "Hours:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(224, 101)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(47, 17)
        Me.Label9.TabIndex = 70
        Me.Label9.Text = "Minutes:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(335, 101)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(49, 17)
        Me.Label10.TabIndex = 69
        Me.Label10.Text = "Seconds:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(22, 101)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(33, 17)
        Me.Label11.TabIndex = 68
        Me.Label11.Text = "Days:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(264, 29)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(33, 17)
        Me.Label7.TabIndex = 63
        Me.Label7.Text = "Time:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(22, 29)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(32, 17)
        Me.Label6.TabIndex = 62
        Me.Label6.Text = "Date:"
        '
        'DatePicker
        '
        Me.DatePicker.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DatePicker.Location = New System.Drawing.Point(56, 27)
        Me.DatePicker.Name = "DatePicker"
        Me.DatePicker.Size = New System.Drawing.Size(192, 21)
        Me.DatePicker.TabIndex = 60
        Me.DatePicker.Value = New Date(2003, 4, 15, 0, 0, 0, 0)
        '
        'TimePicker
        '
        Me.TimePicker.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.TimePicker.Location = New System.Drawing.Point(299, 27)
        Me.TimePicker.Name = "TimePicker"
        Me.TimePicker.ShowUpDown = True
        Me.TimePicker.Size = New System.Drawing.Size(88, 21)
        Me.TimePicker.TabIndex = 61
        Me.TimePicker.Value = New Date(2003, 4, 17, 0, 0, 0, 0)
        '
        'WizardEscalationRuleItem
        '
        Me.Controls.Add(Me.optDate)
        Me.Controls.Add(Me.optTimeSpan)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.grpTimeSpan)
        Me.Controls.Add(Me.grpDate)
        Me.Name = "WizardEscalationRuleItem"
        Me.Size = New System.Drawing.Size(536, 304)
        Me.grpTimeSpan.ResumeLayout(False)
        Me.grpDate.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
