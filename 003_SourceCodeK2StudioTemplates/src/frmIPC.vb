''' <summary>
''' Container form of the IPC event wizard. It has no logic of its own: IPCEvent hands its buttons
''' to the template controller, which shows the 528x320 pages below the header.
''' </summary>
Public Class frmIPC
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.picIcon.Image = New System.Drawing.Icon(GetType(frmIPC), "ipc.ico").ToBitmap
    End Sub

End Class
