''' <summary>
''' Last wizard page. It is never skipped and always valid, so it is always shown.
''' </summary>
Public Class GotoEscalationSummary
    Implements SourceCode.K2Utilities.TemplateController.ITemplateItem

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " ITemplateItem implementation "

    ''' <summary>
    ''' The setter ignores assignments, so this page stays visible.
    ''' </summary>
    Public Property SkipMe() As Boolean Implements SourceCode.K2Utilities.TemplateController.ITemplateItem.SkipMe
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
            ' Do not set a value for this property
            Return
        End Set
    End Property

    Public Function IsValid(ByRef ErrorMessage As String) As Boolean Implements SourceCode.K2Utilities.TemplateController.ITemplateItem.IsValid
        Return True
    End Function

#End Region
End Class
