''' <summary>
''' The control of the Exceptions page: the exception code is edited in the code window.
''' </summary>
Public Class ExceptionCodeItem

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public oParent As K2PTI.IPTParent
    Public oK2CodeItem As K2Studio.CodeItem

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
