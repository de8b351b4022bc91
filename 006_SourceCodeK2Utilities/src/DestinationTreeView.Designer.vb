Partial Class DestinationTreeView
    Inherits System.Windows.Forms.TreeView

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents ttHint As System.Windows.Forms.ToolTip
    Friend WithEvents Menu_Root As System.Windows.Forms.ContextMenu
    Friend WithEvents Menu_ResolveDepth As System.Windows.Forms.ContextMenu
    Friend WithEvents ImgList As System.Windows.Forms.ImageList

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ttHint = New System.Windows.Forms.ToolTip(Me.components)
        Me.Menu_Root = New System.Windows.Forms.ContextMenu
        Me.Menu_ResolveDepth = New System.Windows.Forms.ContextMenu
        Me.ImgList = New System.Windows.Forms.ImageList(Me.components)
        '
        'ImgList
        '
        Me.ImgList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImgList.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImgList.TransparentColor = System.Drawing.Color.Transparent
        '
        'DestinationTreeView
        '
        Me.AllowDrop = True
        Me.ImageIndex = 0
        Me.ImageList = Me.ImgList
        Me.SelectedImageIndex = 0

    End Sub

End Class
