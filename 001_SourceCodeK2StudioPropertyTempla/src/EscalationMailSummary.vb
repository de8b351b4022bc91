' A template page with no checks of its own: IsValid always succeeds without setting ErrorMessage,
' and SkipMe always reads False whatever value is assigned.
Imports SourceCode.K2Utilities.TemplateController

Partial Public Class EscalationMailSummary
    Inherits System.Windows.Forms.UserControl
    Implements ITemplateItem

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    Property SkipMe() As Boolean Implements SourceCode.K2Utilities.TemplateController.ITemplateItem.SkipMe
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Public Function IsValid(ByRef ErrorMessage As String) As Boolean Implements SourceCode.K2Utilities.TemplateController.ITemplateItem.IsValid
        Return True
    End Function
End Class
