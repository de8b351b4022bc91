Public Class EmtyEscalationSummary
    Implements SourceCode.K2Utilities.TemplateController.ITemplateItem

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " Custom Methods "

    ''' <summary>
    ''' Always False; values set are ignored.
    ''' </summary>
    Public Property SkipMe() As Boolean Implements K2Utilities.TemplateController.ITemplateItem.SkipMe
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' The page takes no input, so it always passes.
    ''' </summary>
    Public Function IsValid(ByRef ErrorMessage As String) As Boolean Implements SourceCode.K2Utilities.TemplateController.ITemplateItem.IsValid
        Return True
    End Function

#End Region

End Class
