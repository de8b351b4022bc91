' The first wizard page, which collects the escalation name. IsValid rejects a blank name and any
' name that CheckForK2InvalidChar flags. It also rejects a name matching, case-insensitively and
' ignoring surrounding spaces, another escalation on oActivity, unless it equals CurrentName.
' While the description box has focus, the parent form's accept button is removed so Enter does
' not trigger Next.
Imports SourceCode.K2Utilities
Imports SourceCode.K2Utilities.TemplateController

Public Class GotoEscalationWelcome
    Implements ITemplateItem

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' oActivity must be set before IsValid runs, since its escalations are read there.
    ''' </summary>
    Public oActivity As K2Studio.Activity
    Public CurrentName As String = ""

    Public Function IsValid(ByRef ErrorMessage As String) As Boolean Implements TemplateController.ITemplateItem.IsValid
        Dim intCount As Integer
        Dim strInvalidChar As String = ""

        If txtEscalationName.Text.Trim.Length = 0 Then
            ErrorMessage = "Please enter the Escalation Name"
            txtEscalationName.Focus()
            Return False
        End If

        ' On a match, the helper fills strInvalidChar with text that becomes the error message.
        If CheckForK2InvalidChar(txtEscalationName.Text, strInvalidChar) = True Then
            ErrorMessage = strInvalidChar
            txtEscalationName.Focus()
            Return False
        End If

        For intCount = 0 To oActivity.Escalations.Count - 1
            ' For example, an existing "Reminder" and typed text " reminder " both become
            ' "REMINDER" and are rejected, unless CurrentName is also "Reminder".
            If oActivity.Escalations.Item(intCount).Name.Trim.ToUpper = txtEscalationName.Text.Trim.ToUpper And txtEscalationName.Text.Trim.ToUpper <> CurrentName.Trim.ToUpper Then
                ErrorMessage = "An Escalation with this name already exists in the Activity, please enter a different name"
                txtEscalationName.Focus()
                Return False
            End If
        Next intCount

        'all ok!
        IsValid = True

    End Function

    ''' <summary>
    ''' Always reports True and ignores assignments.
    ''' </summary>
    Public Property SkipMe() As Boolean Implements ITemplateItem.SkipMe
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
            'Do nothing, thanks
        End Set
    End Property

    Private Sub txtEscalationDescription_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEscalationDescription.Leave
        'Change the Accept Button of the parent form
        Dim oParent As GotoEscalationParent = CType(ParentForm, GotoEscalationParent)
        ' The cast requires the host form to be a GotoEscalationParent, otherwise CType throws.
        ' Leaving the box restores Next as the Enter action.
        ParentForm.AcceptButton = oParent.cmdNext

    End Sub

    Private Sub txtEscalationDescription_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEscalationDescription.Enter
        'Change the Accept Button of the parent form
        ParentForm.AcceptButton = Nothing
    End Sub

    Private Sub EmptyEscalationWelcome_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtEscalationName.Focus()
    End Sub
End Class
