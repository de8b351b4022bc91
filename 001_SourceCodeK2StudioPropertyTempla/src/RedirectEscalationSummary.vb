Partial Public Class RedirectEscalationSummary
    Implements SourceCode.K2Utilities.TemplateController.ITemplateItem

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region "TemplateController Implementation"

    ''' <summary>
    ''' The summary page is never skipped; a value set here is ignored.
    ''' </summary>
    Public Property SkipMe() As Boolean Implements SourceCode.K2Utilities.TemplateController.ITemplateItem.SkipMe
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' Always passes and leaves ErrorMessage untouched.
    ''' </summary>
    Public Function IsValid(ByRef ErrorMessage As String) As Boolean Implements SourceCode.K2Utilities.TemplateController.ITemplateItem.IsValid
        Return True

    End Function

#End Region

End Class
