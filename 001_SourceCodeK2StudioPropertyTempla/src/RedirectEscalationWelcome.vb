''' <summary>
''' Wizard page that collects an escalation name and description and checks the name before the
''' template controller moves on. IsValid rejects a blank name, a name failing the K2
''' invalid-character check, or one already used by an escalation of oActivity, so oActivity must be
''' set first. The description box's Enter and Leave handlers clear and restore the parent form's
''' Next button as its accept button.
''' </summary>
Public Class RedirectEscalationWelcome
    Inherits System.Windows.Forms.UserControl
    Implements SourceCode.K2Utilities.TemplateController.ITemplateItem
    Public oActivity As K2Studio.Activity
    Public CurrentName As String = ""

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    Public Function IsValid(ByRef ErrorMessage As String) As Boolean Implements SourceCode.K2Utilities.TemplateController.ITemplateItem.IsValid
        Dim iLoopVar As Integer
        Dim ErMsg As String = ""
        If Me.txtEscalationName.Text.Trim.Length = 0 Then
            ErrorMessage = "Please enter the Escalation Name"
            Me.txtEscalationName.Focus()
            Return False
        End If
        If SourceCode.K2Utilities.GeneralMod.CheckForK2InvalidChar(Me.txtEscalationName.Text, ErMsg) Then
            ErrorMessage = ErMsg
            Me.txtEscalationName.Focus()
            Return False
        End If
        ' Names match ignoring case and outer spaces, and CurrentName exempts the escalation being
        ' edited: with an existing "Esc1", typing " esc1 " fails when CurrentName is empty but
        ' passes when CurrentName is "ESC1".
        For iLoopVar = 0 To oActivity.Escalations.Count - 1
            If oActivity.Escalations.Item(iLoopVar).Name.Trim.ToUpper = Me.txtEscalationName.Text.Trim.ToUpper And _
                Not Me.txtEscalationName.Text.Trim.ToUpper = CurrentName.Trim.ToUpper Then
                ErrorMessage = "An Escalation with this name already exists in the Activity, please enter a different name"
                Me.txtEscalationName.Focus()
                Return False
            End If
        Next
        Return True

    End Function

    Public Property SkipMe() As Boolean Implements SourceCode.K2Utilities.TemplateController.ITemplateItem.SkipMe
        Get
            ' Always reports True; assigned values are discarded.
            Return True
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Private Sub txtEscalationDescription_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEscalationDescription.Leave
        ' The parent form is taken to be a RedirectEscalationParent; any other form makes this
        ' conversion fail.
        Dim oParent As RedirectEscalationParent = Me.ParentForm
        Me.ParentForm.AcceptButton = oParent.cmdNext
    End Sub

    Private Sub txtEscalationDescription_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEscalationDescription.Enter
        ' While the description box has focus, pressing Enter does not press the parent's default
        ' button.
        Me.ParentForm.AcceptButton = Nothing
    End Sub

    Private Sub EmptyEscalationWelcome_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Puts the cursor in the name box when the page loads.
        Me.txtEscalationName.Focus()
    End Sub

End Class
