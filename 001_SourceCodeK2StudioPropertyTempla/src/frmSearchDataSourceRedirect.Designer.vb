Partial Public Class frmSearchDataSourceRedirect

  Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code"

  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub

  Private components As System.ComponentModel.IContainer

  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents cboFind As System.Windows.Forms.ComboBox
  Friend WithEvents cmdFind As System.Windows.Forms.Button
  Friend WithEvents cmdOk As System.Windows.Forms.Button
  Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
  Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
  Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
  Friend WithEvents txtFindDesc As System.Windows.Forms.TextBox
  Friend WithEvents txtFindName As System.Windows.Forms.TextBox
  Friend WithEvents cboFindDesc As System.Windows.Forms.ComboBox
  Friend WithEvents cboFindName As System.Windows.Forms.ComboBox
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents lvResults As System.Windows.Forms.ListView
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents cboFindEmail As System.Windows.Forms.ComboBox
  Friend WithEvents txtFindEmail As System.Windows.Forms.TextBox
  Friend WithEvents cmdCancel As System.Windows.Forms.Button
  Friend WithEvents cmdSelectAll As System.Windows.Forms.Button
  Friend WithEvents cmdDeselectAll As System.Windows.Forms.Button
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.cboFind = New System.Windows.Forms.ComboBox()
    Me.cmdFind = New System.Windows.Forms.Button()
    Me.cmdOk = New System.Windows.Forms.Button()
    Me.lvResults = New System.Windows.Forms.ListView()
    Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
    Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
    Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
    Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader()
    Me.TabControl1 = New System.Windows.Forms.TabControl()
    Me.TabPage1 = New System.Windows.Forms.TabPage()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.cboFindEmail = New System.Windows.Forms.ComboBox()
    Me.txtFindEmail = New System.Windows.Forms.TextBox()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.cboFindDesc = New System.Windows.Forms.ComboBox()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.cboFindName = New System.Windows.Forms.ComboBox()
    Me.txtFindDesc = New System.Windows.Forms.TextBox()
    Me.txtFindName = New System.Windows.Forms.TextBox()
    Me.cmdSelectAll = New System.Windows.Forms.Button()
    Me.cmdDeselectAll = New System.Windows.Forms.Button()
    Me.cmdCancel = New System.Windows.Forms.Button()
    Me.TabControl1.SuspendLayout()
    Me.TabPage1.SuspendLayout()
    Me.SuspendLayout()
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label1.Location = New System.Drawing.Point(8, 11)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(29, 17)
    Me.Label1.TabIndex = 0
    Me.Label1.Text = "Find:"
    '
    'cboFind
    '
    Me.cboFind.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboFind.Location = New System.Drawing.Point(40, 8)
    Me.cboFind.Name = "cboFind"
    Me.cboFind.Size = New System.Drawing.Size(144, 21)
    Me.cboFind.TabIndex = 1
    '
    'cmdFind
    '
    Me.cmdFind.Location = New System.Drawing.Point(417, 64)
    Me.cmdFind.Name = "cmdFind"
    Me.cmdFind.TabIndex = 12
    Me.cmdFind.Text = "&Find Now"
    '
    'cmdOk
    '
    Me.cmdOk.Location = New System.Drawing.Point(417, 104)
    Me.cmdOk.Name = "cmdOk"
    Me.cmdOk.TabIndex = 14
    Me.cmdOk.Text = "&OK"
    '
    'lvResults
    '
    Me.lvResults.CheckBoxes = True
    Me.lvResults.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
    Me.lvResults.FullRowSelect = True
    Me.lvResults.Location = New System.Drawing.Point(8, 208)
    Me.lvResults.Name = "lvResults"
    Me.lvResults.Size = New System.Drawing.Size(487, 216)
    Me.lvResults.Sorting = System.Windows.Forms.SortOrder.Ascending
    Me.lvResults.TabIndex = 18
    Me.lvResults.View = System.Windows.Forms.View.Details
    '
    'ColumnHeader1
    '
    Me.ColumnHeader1.Text = "Name"
    Me.ColumnHeader1.Width = 121
    '
    'ColumnHeader2
    '
    Me.ColumnHeader2.Text = "Type"
    Me.ColumnHeader2.Width = 80
    '
    'ColumnHeader3
    '
    Me.ColumnHeader3.Text = "Description"
    Me.ColumnHeader3.Width = 139
    '
    'ColumnHeader4
    '
    Me.ColumnHeader4.Text = "Email"
    Me.ColumnHeader4.Width = 143
    '
    'TabControl1
    '
    Me.TabControl1.Controls.Add(Me.TabPage1)
    Me.TabControl1.Location = New System.Drawing.Point(8, 40)
    Me.TabControl1.Name = "TabControl1"
    Me.TabControl1.SelectedIndex = 0
    Me.TabControl1.Size = New System.Drawing.Size(400, 128)
    Me.TabControl1.TabIndex = 2
    '
    'TabPage1
    '
    Me.TabPage1.Controls.Add(Me.Label4)
    Me.TabPage1.Controls.Add(Me.cboFindEmail)
    Me.TabPage1.Controls.Add(Me.txtFindEmail)
    Me.TabPage1.Controls.Add(Me.Label2)
    Me.TabPage1.Controls.Add(Me.cboFindDesc)
    Me.TabPage1.Controls.Add(Me.Label3)
    Me.TabPage1.Controls.Add(Me.cboFindName)
    Me.TabPage1.Controls.Add(Me.txtFindDesc)
    Me.TabPage1.Controls.Add(Me.txtFindName)
    Me.TabPage1.Location = New System.Drawing.Point(4, 22)
    Me.TabPage1.Name = "TabPage1"
    Me.TabPage1.Size = New System.Drawing.Size(392, 102)
    Me.TabPage1.TabIndex = 0
    Me.TabPage1.Text = "Users"
    '
    'Label4
    '
    Me.Label4.AutoSize = True
    Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label4.Location = New System.Drawing.Point(8, 73)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(35, 17)
    Me.Label4.TabIndex = 9
    Me.Label4.Text = "Email:"
    '
    'cboFindEmail
    '
    Me.cboFindEmail.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboFindEmail.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cboFindEmail.ItemHeight = 13
    Me.cboFindEmail.Location = New System.Drawing.Point(72, 73)
    Me.cboFindEmail.Name = "cboFindEmail"
    Me.cboFindEmail.TabIndex = 10
    '
    'txtFindEmail
    '
    Me.txtFindEmail.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtFindEmail.Location = New System.Drawing.Point(200, 73)
    Me.txtFindEmail.Name = "txtFindEmail"
    Me.txtFindEmail.Size = New System.Drawing.Size(176, 21)
    Me.txtFindEmail.TabIndex = 11
    Me.txtFindEmail.Text = ""
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label2.Location = New System.Drawing.Point(8, 13)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(37, 17)
    Me.Label2.TabIndex = 3
    Me.Label2.Text = "Name:"
    '
    'cboFindDesc
    '
    Me.cboFindDesc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboFindDesc.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cboFindDesc.ItemHeight = 13
    Me.cboFindDesc.Location = New System.Drawing.Point(72, 43)
    Me.cboFindDesc.Name = "cboFindDesc"
    Me.cboFindDesc.TabIndex = 7
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label3.Location = New System.Drawing.Point(8, 43)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(64, 17)
    Me.Label3.TabIndex = 6
    Me.Label3.Text = "Description:"
    '
    'cboFindName
    '
    Me.cboFindName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboFindName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cboFindName.ItemHeight = 13
    Me.cboFindName.Location = New System.Drawing.Point(72, 13)
    Me.cboFindName.Name = "cboFindName"
    Me.cboFindName.TabIndex = 4
    '
    'txtFindDesc
    '
    Me.txtFindDesc.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtFindDesc.Location = New System.Drawing.Point(200, 43)
    Me.txtFindDesc.Name = "txtFindDesc"
    Me.txtFindDesc.Size = New System.Drawing.Size(176, 21)
    Me.txtFindDesc.TabIndex = 8
    Me.txtFindDesc.Text = ""
    '
    'txtFindName
    '
    Me.txtFindName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtFindName.Location = New System.Drawing.Point(200, 13)
    Me.txtFindName.Name = "txtFindName"
    Me.txtFindName.Size = New System.Drawing.Size(176, 21)
    Me.txtFindName.TabIndex = 5
    Me.txtFindName.Text = ""
    '
    'cmdSelectAll
    '
    Me.cmdSelectAll.Location = New System.Drawing.Point(249, 176)
    Me.cmdSelectAll.Name = "cmdSelectAll"
    Me.cmdSelectAll.TabIndex = 16
    Me.cmdSelectAll.Text = "Select &All"
    '
    'cmdDeselectAll
    '
    Me.cmdDeselectAll.Location = New System.Drawing.Point(333, 176)
    Me.cmdDeselectAll.Name = "cmdDeselectAll"
    Me.cmdDeselectAll.TabIndex = 17
    Me.cmdDeselectAll.Text = "&Deselect All"
    '
    'cmdCancel
    '
    Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.cmdCancel.Location = New System.Drawing.Point(417, 144)
    Me.cmdCancel.Name = "cmdCancel"
    Me.cmdCancel.TabIndex = 15
    Me.cmdCancel.Text = "&Cancel"
    '
    'frmSearchDataSourceRedirect
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
    Me.CancelButton = Me.cmdCancel
    Me.ClientSize = New System.Drawing.Size(503, 431)
    Me.Controls.Add(Me.cmdCancel)
    Me.Controls.Add(Me.cmdDeselectAll)
    Me.Controls.Add(Me.cmdSelectAll)
    Me.Controls.Add(Me.TabControl1)
    Me.Controls.Add(Me.lvResults)
    Me.Controls.Add(Me.cmdOk)
    Me.Controls.Add(Me.cmdFind)
    Me.Controls.Add(Me.cboFind)
    Me.Controls.Add(Me.Label1)
    Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmSearchDataSource"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Find Users, Groups and Organizational Units"
    Me.TabControl1.ResumeLayout(False)
    Me.TabPage1.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

#End Region

End Class
