''' <summary>
''' The control of the Exceptions page: the exception code is edited in the code window, as on the
''' server event page.
''' </summary>
Public Class ExceptionCodeItem
    Inherits ServerEventCodeItem

    Public Sub New()
        MyBase.New()
        Label5.Text = "Exception Item "
    End Sub
End Class
