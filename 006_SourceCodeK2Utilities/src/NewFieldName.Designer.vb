<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewFieldName
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblCurrentName As System.Windows.Forms.Label
    Friend WithEvents txtNewFieldName As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdSkipField As System.Windows.Forms.Button
    Friend WithEvents cmdCancelImport As System.Windows.Forms.Button
    Friend WithEvents lblMessageText As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblMessageText = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblCurrentName = New System.Windows.Forms.Label
        Me.txtNewFieldName = New System.Windows.Forms.TextBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdSkipField = New System.Windows.Forms.Button
        Me.cmdCancelImport = New System.Windows.Forms.Button
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.SuspendLayout()
        '
        'lblMessageText
        '
        Me.lblMessageText.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMessageText.Location = New System.Drawing.Point(15, 15)
        Me.lblMessageText.Name = "lblMessageText"
        Me.lblMessageText.Size = New System.Drawing.Size(300, 40)
        Me.lblMessageText.TabIndex = 4
        Me.lblMessageText.Text = "A Field you are importing already exists in the Current Activity with the same na" & _
            "me. Please specify a new Name for the field to be imported."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label2.Location = New System.Drawing.Point(15, 70)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 17)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Current Field name:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label3.Location = New System.Drawing.Point(15, 125)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(184, 17)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "New Name for Field to be imported:"
        '
        'lblCurrentName
        '
        Me.lblCurrentName.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lblCurrentName.Location = New System.Drawing.Point(15, 95)
        Me.lblCurrentName.Name = "lblCurrentName"
        Me.lblCurrentName.Size = New System.Drawing.Size(165, 23)
        Me.lblCurrentName.TabIndex = 6
        '
        'txtNewFieldName
        '
        Me.txtNewFieldName.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtNewFieldName.Location = New System.Drawing.Point(15, 150)
        Me.txtNewFieldName.Name = "txtNewFieldName"
        Me.txtNewFieldName.Size = New System.Drawing.Size(185, 21)
        Me.txtNewFieldName.TabIndex = 0
        Me.txtNewFieldName.Text = ""
        '
        'cmdOK
        '
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdOK.Location = New System.Drawing.Point(15, 195)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        '
        'cmdSkipField
        '
        Me.cmdSkipField.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdSkipField.Location = New System.Drawing.Point(145, 195)
        Me.cmdSkipField.Name = "cmdSkipField"
        Me.cmdSkipField.Size = New System.Drawing.Size(72, 23)
        Me.cmdSkipField.TabIndex = 2
        Me.cmdSkipField.Text = "Skip Field"
        '
        'cmdCancelImport
        '
        Me.cmdCancelImport.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancelImport.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdCancelImport.Location = New System.Drawing.Point(230, 195)
        Me.cmdCancelImport.Name = "cmdCancelImport"
        Me.cmdCancelImport.Size = New System.Drawing.Size(85, 23)
        Me.cmdCancelImport.TabIndex = 3
        Me.cmdCancelImport.Text = "Cancel Import"
        '
        'GroupBox9
        '
        Me.GroupBox9.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.GroupBox9.Location = New System.Drawing.Point(15, 180)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(300, 5)
        Me.GroupBox9.TabIndex = 18
        Me.GroupBox9.TabStop = False
        '
        'NewFieldName
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdCancelImport
        Me.ClientSize = New System.Drawing.Size(322, 223)
        Me.Controls.Add(Me.GroupBox9)
        Me.Controls.Add(Me.cmdCancelImport)
        Me.Controls.Add(Me.cmdSkipField)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtNewFieldName)
        Me.Controls.Add(Me.lblCurrentName)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblMessageText)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NewFieldName"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Import Field Name Change"
        Me.ResumeLayout(False)

    End Sub

End Class
