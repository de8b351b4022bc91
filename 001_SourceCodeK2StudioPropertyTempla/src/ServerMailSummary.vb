''' <summary>
''' Last wizard page, which shows only completion text.
''' </summary>
Public Class ServerMailSummary
    Inherits System.Windows.Forms.UserControl
    Implements SourceCode.K2Utilities.TemplateController.ITemplateItem

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Always False, and the setter ignores values, so this page is never skipped.
    ''' </summary>
    Public Property SkipMe() As Boolean Implements SourceCode.K2Utilities.TemplateController.ITemplateItem.SkipMe
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
            'do nothing
        End Set
    End Property

    ''' <summary>
    ''' Never fails validation.
    ''' </summary>
    Public Function IsValid(ByRef ErrorMessage As String) As Boolean Implements SourceCode.K2Utilities.TemplateController.ITemplateItem.IsValid
        Return True
    End Function

End Class
