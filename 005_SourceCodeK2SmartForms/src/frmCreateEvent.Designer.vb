<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCreateEvent
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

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
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtURL As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtEventName As System.Windows.Forms.TextBox
    Friend WithEvents lblSolution As System.Windows.Forms.Label
    Friend WithEvents lblProject As System.Windows.Forms.Label
    Friend WithEvents lblProcess As System.Windows.Forms.Label
    Friend WithEvents lblActivity As System.Windows.Forms.Label
    Friend WithEvents cmdCreate As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtURL = New System.Windows.Forms.TextBox
        Me.cmdCreate = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtEventName = New System.Windows.Forms.TextBox
        Me.lblSolution = New System.Windows.Forms.Label
        Me.lblProject = New System.Windows.Forms.Label
        Me.lblProcess = New System.Windows.Forms.Label
        Me.lblActivity = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 18)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Solution:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Project:"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 12)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Process:"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 84)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 12)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Activity:"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(12, 108)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 12)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Event Name:"
        '
        'txtURL
        '
        Me.txtURL.Location = New System.Drawing.Point(84, 132)
        Me.txtURL.Name = "txtURL"
        Me.txtURL.Size = New System.Drawing.Size(324, 21)
        Me.txtURL.TabIndex = 1
        Me.txtURL.Text = ""
        '
        'cmdCreate
        '
        Me.cmdCreate.Location = New System.Drawing.Point(252, 162)
        Me.cmdCreate.Name = "cmdCreate"
        Me.cmdCreate.Size = New System.Drawing.Size(72, 24)
        Me.cmdCreate.TabIndex = 2
        Me.cmdCreate.Text = "&OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(336, 162)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(72, 24)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "&Cancel"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(12, 132)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 12)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Event URL:"
        '
        'txtEventName
        '
        Me.txtEventName.Location = New System.Drawing.Point(84, 108)
        Me.txtEventName.Name = "txtEventName"
        Me.txtEventName.Size = New System.Drawing.Size(324, 21)
        Me.txtEventName.TabIndex = 0
        Me.txtEventName.Text = ""
        '
        'lblSolution
        '
        Me.lblSolution.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSolution.Location = New System.Drawing.Point(84, 12)
        Me.lblSolution.Name = "lblSolution"
        Me.lblSolution.Size = New System.Drawing.Size(324, 18)
        Me.lblSolution.TabIndex = 10
        '
        'lblProject
        '
        Me.lblProject.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblProject.Location = New System.Drawing.Point(84, 36)
        Me.lblProject.Name = "lblProject"
        Me.lblProject.Size = New System.Drawing.Size(324, 18)
        Me.lblProject.TabIndex = 11
        '
        'lblProcess
        '
        Me.lblProcess.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblProcess.Location = New System.Drawing.Point(84, 60)
        Me.lblProcess.Name = "lblProcess"
        Me.lblProcess.Size = New System.Drawing.Size(324, 18)
        Me.lblProcess.TabIndex = 12
        '
        'lblActivity
        '
        Me.lblActivity.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblActivity.Location = New System.Drawing.Point(84, 84)
        Me.lblActivity.Name = "lblActivity"
        Me.lblActivity.Size = New System.Drawing.Size(324, 18)
        Me.lblActivity.TabIndex = 13
        '
        'frmCreateEvent
        '
        Me.AcceptButton = Me.cmdCreate
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(420, 197)
        Me.Controls.Add(Me.lblActivity)
        Me.Controls.Add(Me.lblProcess)
        Me.Controls.Add(Me.lblProject)
        Me.Controls.Add(Me.lblSolution)
        Me.Controls.Add(Me.txtEventName)
        Me.Controls.Add(Me.txtURL)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdCreate)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCreateEvent"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Create New Client Event"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
