Partial Class DataFieldImportSelectDataFields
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

    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents trDataFields As System.Windows.Forms.TreeView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents chkCopyInitialValues As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DataFieldImportSelectDataFields))
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.trDataFields = New System.Windows.Forms.TreeView
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.chkCopyInitialValues = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'trDataFields
        '
        Me.trDataFields.CheckBoxes = True
        Me.trDataFields.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.trDataFields.ImageList = Me.ImageList1
        Me.trDataFields.Location = New System.Drawing.Point(7, 8)
        Me.trDataFields.Name = "trDataFields"
        Me.trDataFields.Size = New System.Drawing.Size(512, 232)
        Me.trDataFields.Sorted = True
        Me.trDataFields.TabIndex = 0
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'chkCopyInitialValues
        '
        Me.chkCopyInitialValues.Checked = True
        Me.chkCopyInitialValues.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCopyInitialValues.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCopyInitialValues.Location = New System.Drawing.Point(8, 244)
        Me.chkCopyInitialValues.Name = "chkCopyInitialValues"
        Me.chkCopyInitialValues.Size = New System.Drawing.Size(200, 24)
        Me.chkCopyInitialValues.TabIndex = 1
        Me.chkCopyInitialValues.Text = "Import Initial DataField Values"
        '
        'DataFieldImportSelectDataFields
        '
        Me.Controls.Add(Me.chkCopyInitialValues)
        Me.Controls.Add(Me.trDataFields)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "DataFieldImportSelectDataFields"
        Me.Size = New System.Drawing.Size(528, 272)
        Me.ResumeLayout(False)

    End Sub

End Class
