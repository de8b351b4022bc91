''' <summary>
''' User control acting as a template item that never reports itself as skipped and always passes
''' validation.
''' </summary>
Public Class DataFieldImportSummary
    Inherits System.Windows.Forms.UserControl
    Implements TemplateController.ITemplateItem

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Always reads False and discards any assigned value, so this control can never be marked as
    ''' skipped.
    ''' </summary>
    Public Property SkipMe() As Boolean Implements TemplateController.ITemplateItem.SkipMe
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' Leaves ErrorMessage unchanged and reports valid with no checks.
    ''' </summary>
    Public Function IsValid(ByRef ErrorMessage As String) As Boolean Implements TemplateController.ITemplateItem.IsValid
        Return True
    End Function
End Class
