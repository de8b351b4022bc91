Partial Class ADBrowser

    'Control overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents imglIcons As System.Windows.Forms.ImageList
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.imglIcons = New System.Windows.Forms.ImageList(Me.components)
        '
        'imglIcons
        '
        Me.imglIcons.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.imglIcons.ImageSize = New System.Drawing.Size(16, 16)
        Me.imglIcons.TransparentColor = System.Drawing.Color.Transparent
        '
        'ADBrowser
        '
        Me.ImageIndex = 0
        Me.ImageList = Me.imglIcons
        Me.SelectedImageIndex = 0
    End Sub

End Class
