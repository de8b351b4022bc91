Partial Class DataFieldDetails
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtMetadata As System.Windows.Forms.TextBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents grpData As System.Windows.Forms.GroupBox
    Friend WithEvents txtInitialValue As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbData As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents grpString As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents grpBoolean As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkHiddenField As System.Windows.Forms.CheckBox
    Friend WithEvents DateTimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents chkEmptyDate As System.Windows.Forms.CheckBox
    Friend WithEvents TimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents cboBoolean As System.Windows.Forms.ComboBox
    Friend WithEvents grpNumeric As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtNumeric As System.Windows.Forms.TextBox
    Friend WithEvents grpDateTime As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkDataOnDemand As System.Windows.Forms.CheckBox
    Friend WithEvents chkAuditTrail As System.Windows.Forms.CheckBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.cmbData = New System.Windows.Forms.ComboBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.grpData = New System.Windows.Forms.GroupBox
        Me.txtMetadata = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.grpString = New System.Windows.Forms.GroupBox
        Me.txtInitialValue = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.grpBoolean = New System.Windows.Forms.GroupBox
        Me.cboBoolean = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.grpNumeric = New System.Windows.Forms.GroupBox
        Me.txtNumeric = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.grpDateTime = New System.Windows.Forms.GroupBox
        Me.TimePicker = New System.Windows.Forms.DateTimePicker
        Me.chkEmptyDate = New System.Windows.Forms.CheckBox
        Me.DateTimePicker = New System.Windows.Forms.DateTimePicker
        Me.Label7 = New System.Windows.Forms.Label
        Me.chkHiddenField = New System.Windows.Forms.CheckBox
        Me.chkAuditTrail = New System.Windows.Forms.CheckBox
        Me.chkDataOnDemand = New System.Windows.Forms.CheckBox
        Me.grpData.SuspendLayout()
        Me.grpString.SuspendLayout()
        Me.grpBoolean.SuspendLayout()
        Me.grpNumeric.SuspendLayout()
        Me.grpDateTime.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Name:"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(184, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Data Type:"
        '
        'txtName
        '
        Me.txtName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtName.Location = New System.Drawing.Point(8, 24)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(150, 21)
        Me.txtName.TabIndex = 0
        Me.txtName.Text = ""
        '
        'cmbData
        '
        Me.cmbData.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbData.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbData.Items.AddRange(New Object() {"Boolean", "Binary", "Date", "Decimal", "Double", "Integer", "Long", "String"})
        Me.cmbData.Location = New System.Drawing.Point(184, 24)
        Me.cmbData.Name = "cmbData"
        Me.cmbData.Size = New System.Drawing.Size(150, 21)
        Me.cmbData.TabIndex = 1
        '
        'cmdOK
        '
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.Location = New System.Drawing.Point(224, 296)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(80, 23)
        Me.cmdOK.TabIndex = 7
        Me.cmdOK.Text = "&OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(312, 296)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 23)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "&Cancel"
        '
        'grpData
        '
        Me.grpData.Controls.Add(Me.txtMetadata)
        Me.grpData.Controls.Add(Me.Label4)
        Me.grpData.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpData.Location = New System.Drawing.Point(8, 144)
        Me.grpData.Name = "grpData"
        Me.grpData.Size = New System.Drawing.Size(384, 104)
        Me.grpData.TabIndex = 3
        Me.grpData.TabStop = False
        Me.grpData.Text = "MetaData"
        '
        'txtMetadata
        '
        Me.txtMetadata.Location = New System.Drawing.Point(8, 16)
        Me.txtMetadata.Multiline = True
        Me.txtMetadata.Name = "txtMetadata"
        Me.txtMetadata.Size = New System.Drawing.Size(368, 80)
        Me.txtMetadata.TabIndex = 0
        Me.txtMetadata.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(-24, -26)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 26)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Metadata"
        '
        'grpString
        '
        Me.grpString.Controls.Add(Me.txtInitialValue)
        Me.grpString.Controls.Add(Me.Label2)
        Me.grpString.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpString.Location = New System.Drawing.Point(8, 56)
        Me.grpString.Name = "grpString"
        Me.grpString.Size = New System.Drawing.Size(384, 80)
        Me.grpString.TabIndex = 2
        Me.grpString.TabStop = False
        Me.grpString.Text = "Initial Value"
        '
        'txtInitialValue
        '
        Me.txtInitialValue.Location = New System.Drawing.Point(8, 16)
        Me.txtInitialValue.Multiline = True
        Me.txtInitialValue.Name = "txtInitialValue"
        Me.txtInitialValue.Size = New System.Drawing.Size(368, 56)
        Me.txtInitialValue.TabIndex = 0
        Me.txtInitialValue.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(-24, -26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 26)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Metadata"
        '
        'GroupBox9
        '
        Me.GroupBox9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox9.Location = New System.Drawing.Point(8, 280)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(384, 3)
        Me.GroupBox9.TabIndex = 21
        Me.GroupBox9.TabStop = False
        '
        'grpBoolean
        '
        Me.grpBoolean.Controls.Add(Me.cboBoolean)
        Me.grpBoolean.Controls.Add(Me.Label5)
        Me.grpBoolean.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpBoolean.Location = New System.Drawing.Point(8, 56)
        Me.grpBoolean.Name = "grpBoolean"
        Me.grpBoolean.Size = New System.Drawing.Size(384, 80)
        Me.grpBoolean.TabIndex = 2
        Me.grpBoolean.TabStop = False
        Me.grpBoolean.Text = "Initial Value"
        '
        'cboBoolean
        '
        Me.cboBoolean.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBoolean.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboBoolean.Items.AddRange(New Object() {"False", "True"})
        Me.cboBoolean.Location = New System.Drawing.Point(16, 32)
        Me.cboBoolean.Name = "cboBoolean"
        Me.cboBoolean.Size = New System.Drawing.Size(150, 21)
        Me.cboBoolean.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(-24, -26)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 26)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Metadata"
        '
        'grpNumeric
        '
        Me.grpNumeric.Controls.Add(Me.txtNumeric)
        Me.grpNumeric.Controls.Add(Me.Label6)
        Me.grpNumeric.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpNumeric.Location = New System.Drawing.Point(8, 56)
        Me.grpNumeric.Name = "grpNumeric"
        Me.grpNumeric.Size = New System.Drawing.Size(384, 80)
        Me.grpNumeric.TabIndex = 2
        Me.grpNumeric.TabStop = False
        Me.grpNumeric.Text = "Initial Value"
        '
        'txtNumeric
        '
        Me.txtNumeric.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumeric.Location = New System.Drawing.Point(16, 32)
        Me.txtNumeric.Name = "txtNumeric"
        Me.txtNumeric.Size = New System.Drawing.Size(150, 21)
        Me.txtNumeric.TabIndex = 0
        Me.txtNumeric.Text = ""
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(-24, -26)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(80, 26)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Metadata"
        '
        'grpDateTime
        '
        Me.grpDateTime.Controls.Add(Me.TimePicker)
        Me.grpDateTime.Controls.Add(Me.chkEmptyDate)
        Me.grpDateTime.Controls.Add(Me.DateTimePicker)
        Me.grpDateTime.Controls.Add(Me.Label7)
        Me.grpDateTime.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpDateTime.Location = New System.Drawing.Point(8, 56)
        Me.grpDateTime.Name = "grpDateTime"
        Me.grpDateTime.Size = New System.Drawing.Size(384, 80)
        Me.grpDateTime.TabIndex = 2
        Me.grpDateTime.TabStop = False
        Me.grpDateTime.Text = "Initial Value"
        '
        'TimePicker
        '
        Me.TimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.TimePicker.Location = New System.Drawing.Point(224, 47)
        Me.TimePicker.Name = "TimePicker"
        Me.TimePicker.ShowUpDown = True
        Me.TimePicker.Size = New System.Drawing.Size(96, 21)
        Me.TimePicker.TabIndex = 5
        Me.TimePicker.Value = New Date(2003, 5, 6, 12, 0, 0, 0)
        '
        'chkEmptyDate
        '
        Me.chkEmptyDate.Location = New System.Drawing.Point(16, 23)
        Me.chkEmptyDate.Name = "chkEmptyDate"
        Me.chkEmptyDate.Size = New System.Drawing.Size(88, 24)
        Me.chkEmptyDate.TabIndex = 0
        Me.chkEmptyDate.Text = "Empty Date"
        '
        'DateTimePicker
        '
        Me.DateTimePicker.Location = New System.Drawing.Point(16, 47)
        Me.DateTimePicker.Name = "DateTimePicker"
        Me.DateTimePicker.Size = New System.Drawing.Size(208, 21)
        Me.DateTimePicker.TabIndex = 1
        Me.DateTimePicker.Value = New Date(2003, 5, 6, 12, 0, 0, 0)
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(-24, -26)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(80, 26)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Metadata"
        '
        'chkHiddenField
        '
        Me.chkHiddenField.Location = New System.Drawing.Point(8, 253)
        Me.chkHiddenField.Name = "chkHiddenField"
        Me.chkHiddenField.TabIndex = 4
        Me.chkHiddenField.Text = "Hidden Field"
        '
        'chkAuditTrail
        '
        Me.chkAuditTrail.Location = New System.Drawing.Point(136, 253)
        Me.chkAuditTrail.Name = "chkAuditTrail"
        Me.chkAuditTrail.TabIndex = 5
        Me.chkAuditTrail.Text = "Keep Audit Trail"
        '
        'chkDataOnDemand
        '
        Me.chkDataOnDemand.Location = New System.Drawing.Point(280, 253)
        Me.chkDataOnDemand.Name = "chkDataOnDemand"
        Me.chkDataOnDemand.Size = New System.Drawing.Size(112, 24)
        Me.chkDataOnDemand.TabIndex = 6
        Me.chkDataOnDemand.Text = "Data on demand"
        '
        'DataFieldDetails
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(402, 327)
        Me.Controls.Add(Me.chkDataOnDemand)
        Me.Controls.Add(Me.chkAuditTrail)
        Me.Controls.Add(Me.chkHiddenField)
        Me.Controls.Add(Me.GroupBox9)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmbData)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.grpData)
        Me.Controls.Add(Me.grpString)
        Me.Controls.Add(Me.grpBoolean)
        Me.Controls.Add(Me.grpDateTime)
        Me.Controls.Add(Me.grpNumeric)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DataFieldDetails"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add Variable"
        Me.grpData.ResumeLayout(False)
        Me.grpString.ResumeLayout(False)
        Me.grpBoolean.ResumeLayout(False)
        Me.grpNumeric.ResumeLayout(False)
        Me.grpDateTime.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
