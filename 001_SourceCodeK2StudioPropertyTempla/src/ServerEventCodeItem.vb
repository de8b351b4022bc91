Public Class ServerEventCodeItem

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public oParent As K2PTI.IPTParent
    Public oK2CodeItem As K2Studio.CodeItem


    Private Sub ServerEventCodeItem_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' oK2CodeItem and oParent must be set by the host; the code window opens before the parent is
    ''' saved and closed.
    ''' </summary>
    Private Sub cmdEditClientScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditClientScript.Click
        oK2CodeItem.OpenCodeWindow()

        oParent.Save()
        oParent.Close()
        Me.ParentForm.Close()
    End Sub
End Class
