''' <summary>
''' Placeholder panel that shows "Template Not Found" when a template is missing.
''' </summary>
Public Class NothingControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub _Nothing_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

End Class
