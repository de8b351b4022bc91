''' <summary>
''' Unlike DataFieldImportSummary, this page does not implement TemplateController.ITemplateItem.
''' </summary>
Public Class DataFieldImportWelcome
    Inherits System.Windows.Forms.UserControl
#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

End Class
