Partial Class ucIPC3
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
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdRemove As System.Windows.Forms.Button
    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Public WithEvents lvDataLink As System.Windows.Forms.ListView
    Friend WithEvents cmdAutoLink As System.Windows.Forms.Button
    Public WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents colProcessData As System.Windows.Forms.ColumnHeader
    Friend WithEvents colIPCData As System.Windows.Forms.ColumnHeader
    Public WithEvents colDirection As System.Windows.Forms.ColumnHeader
    Friend WithEvents txtFolio As System.Windows.Forms.ComboBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lvDataLink = New System.Windows.Forms.ListView
        Me.colProcessData = New System.Windows.Forms.ColumnHeader
        Me.colIPCData = New System.Windows.Forms.ColumnHeader
        Me.colDirection = New System.Windows.Forms.ColumnHeader
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmdRemove = New System.Windows.Forms.Button
        Me.cmdEdit = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdAutoLink = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtFolio = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'lvDataLink
        '
        Me.lvDataLink.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colProcessData, Me.colIPCData, Me.colDirection})
        Me.lvDataLink.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvDataLink.FullRowSelect = True
        Me.lvDataLink.HideSelection = False
        Me.lvDataLink.Location = New System.Drawing.Point(24, 80)
        Me.lvDataLink.Name = "lvDataLink"
        Me.lvDataLink.Size = New System.Drawing.Size(440, 128)
        Me.lvDataLink.TabIndex = 6
        Me.lvDataLink.View = System.Windows.Forms.View.Details
        '
        'colProcessData
        '
        Me.colProcessData.Text = "Process Data"
        Me.colProcessData.Width = 169
        '
        'colIPCData
        '
        Me.colIPCData.Text = "IPC Data"
        Me.colIPCData.Width = 165
        '
        'colDirection
        '
        Me.colDirection.Text = "Direction"
        Me.colDirection.Width = 80
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(24, 63)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 16)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Process Data:"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(24, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(183, 15)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Configure Data"
        '
        'cmdRemove
        '
        Me.cmdRemove.Enabled = False
        Me.cmdRemove.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRemove.Location = New System.Drawing.Point(389, 216)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.TabIndex = 10
        Me.cmdRemove.Text = "&Remove"
        '
        'cmdEdit
        '
        Me.cmdEdit.Enabled = False
        Me.cmdEdit.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEdit.Location = New System.Drawing.Point(307, 216)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.TabIndex = 9
        Me.cmdEdit.Text = "&Edit"
        '
        'cmdAdd
        '
        Me.cmdAdd.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdd.Location = New System.Drawing.Point(224, 216)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.TabIndex = 8
        Me.cmdAdd.Text = "&Add"
        '
        'cmdAutoLink
        '
        Me.cmdAutoLink.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAutoLink.Location = New System.Drawing.Point(24, 216)
        Me.cmdAutoLink.Name = "cmdAutoLink"
        Me.cmdAutoLink.TabIndex = 7
        Me.cmdAutoLink.Text = "Auto &Link"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(24, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(32, 17)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Folio:"
        '
        'txtFolio
        '
        Me.txtFolio.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtFolio.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFolio.ItemHeight = 13
        Me.txtFolio.Location = New System.Drawing.Point(80, 37)
        Me.txtFolio.Name = "txtFolio"
        Me.txtFolio.Size = New System.Drawing.Size(267, 21)
        Me.txtFolio.TabIndex = 2
        '
        'ucIPC3
        '
        Me.Controls.Add(Me.cmdAutoLink)
        Me.Controls.Add(Me.cmdRemove)
        Me.Controls.Add(Me.cmdEdit)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lvDataLink)
        Me.Controls.Add(Me.txtFolio)
        Me.Controls.Add(Me.Label4)
        Me.Name = "ucIPC3"
        Me.Size = New System.Drawing.Size(496, 264)
        Me.ResumeLayout(False)

    End Sub

End Class
