Partial Public Class ucIPC2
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

    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents optSynchronous As System.Windows.Forms.RadioButton
    Friend WithEvents optASynchronous As System.Windows.Forms.RadioButton
    Public WithEvents cmdBrowseProcesses As System.Windows.Forms.Button
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents txtServer As System.Windows.Forms.TextBox
    Public WithEvents txtProcess As System.Windows.Forms.TextBox
    Friend WithEvents cmdProcess As SourceCode.K2Utilities.DataViewButton
    Friend WithEvents cmdServer As SourceCode.K2Utilities.DataViewButton
    Friend WithEvents cmdPort As SourceCode.K2Utilities.DataViewButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.optSynchronous = New System.Windows.Forms.RadioButton
        Me.optASynchronous = New System.Windows.Forms.RadioButton
        Me.cmdBrowseProcesses = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtProcess = New System.Windows.Forms.TextBox
        Me.txtPort = New System.Windows.Forms.TextBox
        Me.txtServer = New System.Windows.Forms.TextBox
        Me.cmdProcess = New SourceCode.K2Utilities.DataViewButton(Me.components)
        Me.cmdServer = New SourceCode.K2Utilities.DataViewButton(Me.components)
        Me.cmdPort = New SourceCode.K2Utilities.DataViewButton(Me.components)
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(24, 93)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(85, 15)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Process:"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(24, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(183, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Enter Process Information"
        '
        'optSynchronous
        '
        Me.optSynchronous.Checked = True
        Me.optSynchronous.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSynchronous.Location = New System.Drawing.Point(120, 122)
        Me.optSynchronous.Name = "optSynchronous"
        Me.optSynchronous.Size = New System.Drawing.Size(104, 16)
        Me.optSynchronous.TabIndex = 11
        Me.optSynchronous.TabStop = True
        Me.optSynchronous.Text = "Synchronous"
        '
        'optASynchronous
        '
        Me.optASynchronous.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optASynchronous.Location = New System.Drawing.Point(248, 122)
        Me.optASynchronous.Name = "optASynchronous"
        Me.optASynchronous.Size = New System.Drawing.Size(104, 16)
        Me.optASynchronous.TabIndex = 12
        Me.optASynchronous.Text = "Asynchronous"
        '
        'cmdBrowseProcesses
        '
        Me.cmdBrowseProcesses.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowseProcesses.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBrowseProcesses.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseProcesses.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowseProcesses.Location = New System.Drawing.Point(398, 90)
        Me.cmdBrowseProcesses.Name = "cmdBrowseProcesses"
        Me.cmdBrowseProcesses.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBrowseProcesses.Size = New System.Drawing.Size(56, 21)
        Me.cmdBrowseProcesses.TabIndex = 10
        Me.cmdBrowseProcesses.TabStop = False
        Me.cmdBrowseProcesses.Text = "Browse"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(24, 69)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(85, 15)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Port:"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(24, 45)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(88, 15)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Server name:"
        '
        'txtProcess
        '
        Me.txtProcess.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtProcess.Location = New System.Drawing.Point(120, 90)
        Me.txtProcess.Name = "txtProcess"
        Me.txtProcess.Size = New System.Drawing.Size(240, 21)
        Me.txtProcess.TabIndex = 8
        Me.txtProcess.Text = ""
        '
        'txtPort
        '
        Me.txtPort.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPort.Location = New System.Drawing.Point(120, 66)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(240, 21)
        Me.txtPort.TabIndex = 5
        Me.txtPort.Text = "5252"
        '
        'txtServer
        '
        Me.txtServer.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtServer.Location = New System.Drawing.Point(120, 42)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(240, 21)
        Me.txtServer.TabIndex = 2
        Me.txtServer.Text = "local"
        '
        'cmdProcess
        '
        Me.cmdProcess.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdProcess.Location = New System.Drawing.Point(367, 90)
        Me.cmdProcess.MultipleField = False
        Me.cmdProcess.Name = "cmdProcess"
        Me.cmdProcess.ShowFolio = False
        Me.cmdProcess.ShowOriginator = False
        Me.cmdProcess.ShowXMLFieldsAttributes = True
        Me.cmdProcess.Size = New System.Drawing.Size(24, 21)
        Me.cmdProcess.TabIndex = 9
        Me.cmdProcess.Text = "..."
        '
        'cmdServer
        '
        Me.cmdServer.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdServer.Location = New System.Drawing.Point(367, 42)
        Me.cmdServer.MultipleField = False
        Me.cmdServer.Name = "cmdServer"
        Me.cmdServer.ShowFolio = False
        Me.cmdServer.ShowOriginator = False
        Me.cmdServer.ShowXMLFieldsAttributes = True
        Me.cmdServer.Size = New System.Drawing.Size(24, 21)
        Me.cmdServer.TabIndex = 3
        Me.cmdServer.Text = "..."
        '
        'cmdPort
        '
        Me.cmdPort.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPort.Location = New System.Drawing.Point(367, 66)
        Me.cmdPort.MultipleField = False
        Me.cmdPort.Name = "cmdPort"
        Me.cmdPort.ShowFolio = False
        Me.cmdPort.ShowOriginator = False
        Me.cmdPort.ShowXMLFieldsAttributes = True
        Me.cmdPort.Size = New System.Drawing.Size(24, 21)
        Me.cmdPort.TabIndex = 6
        Me.cmdPort.Text = "..."
        '
        'ucIPC2
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.cmdPort)
        Me.Controls.Add(Me.cmdServer)
        Me.Controls.Add(Me.cmdProcess)
        Me.Controls.Add(Me.txtServer)
        Me.Controls.Add(Me.txtPort)
        Me.Controls.Add(Me.txtProcess)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmdBrowseProcesses)
        Me.Controls.Add(Me.optASynchronous)
        Me.Controls.Add(Me.optSynchronous)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label4)
        Me.Name = "ucIPC2"
        Me.Size = New System.Drawing.Size(504, 304)
        Me.ResumeLayout(False)

    End Sub

End Class
