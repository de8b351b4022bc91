<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataFieldControl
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
    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    Friend WithEvents cmdRemove As System.Windows.Forms.Button
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents lstData As System.Windows.Forms.ListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lstData = New System.Windows.Forms.ListView
        Me.cmdEdit = New System.Windows.Forms.Button
        Me.cmdRemove = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdImport = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lstData
        '
        Me.lstData.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lstData.FullRowSelect = True
        Me.lstData.HideSelection = False
        Me.lstData.Location = New System.Drawing.Point(2, 30)
        Me.lstData.Name = "lstData"
        Me.lstData.Size = New System.Drawing.Size(493, 192)
        Me.lstData.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lstData.TabIndex = 0
        Me.lstData.View = System.Windows.Forms.View.Details
        '
        'cmdEdit
        '
        Me.cmdEdit.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdEdit.Location = New System.Drawing.Point(336, 230)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.TabIndex = 2
        Me.cmdEdit.Text = "&Edit"
        '
        'cmdRemove
        '
        Me.cmdRemove.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdRemove.Location = New System.Drawing.Point(420, 230)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.TabIndex = 3
        Me.cmdRemove.Text = "&Remove"
        '
        'cmdAdd
        '
        Me.cmdAdd.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdAdd.Location = New System.Drawing.Point(252, 230)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.TabIndex = 4
        Me.cmdAdd.Text = "&Add"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label1.Location = New System.Drawing.Point(2, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 17)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Data Fields "
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'GroupBox1
        '
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 9)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(494, 4)
        Me.GroupBox1.TabIndex = 22
        Me.GroupBox1.TabStop = False
        '
        'cmdImport
        '
        Me.cmdImport.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdImport.Location = New System.Drawing.Point(2, 230)
        Me.cmdImport.Name = "cmdImport"
        Me.cmdImport.TabIndex = 23
        Me.cmdImport.Text = "&Import"
        '
        'DataFieldControl
        '
        Me.Controls.Add(Me.cmdImport)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.cmdRemove)
        Me.Controls.Add(Me.cmdEdit)
        Me.Controls.Add(Me.lstData)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Name = "DataFieldControl"
        Me.Size = New System.Drawing.Size(504, 384)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdImport As System.Windows.Forms.Button

End Class
