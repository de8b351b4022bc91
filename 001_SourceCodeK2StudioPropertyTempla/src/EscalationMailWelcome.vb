' A template page that takes an escalation's name and description. IsValid rejects a name that is
' blank, that CheckForK2InvalidChar flags, or that already belongs to another escalation on
' oActivity. oActivity and CurrentName must be set before IsValid runs. While the description box
' has focus, the parent form has no AcceptButton, so Enter stays in that box.
Imports SourceCode.K2Utilities.TemplateController

Partial Public Class EscalationMailWelcome
    Inherits System.Windows.Forms.UserControl
    Implements ITemplateItem
    Public oActivity As K2Studio.Activity
    ''' <summary>
    ''' This is the name the escalation had when the page opened. A name equal to it is not treated
    ''' as a duplicate, so an existing escalation can keep its own name.
    ''' </summary>
    Public CurrentName As String = ""

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    Public Function IsValid(ByRef ErrorMessage As String) As Boolean Implements SourceCode.K2Utilities.TemplateController.ITemplateItem.IsValid
        If (Me.txtEscalationName.Text.Trim.Length = 0) Then
            ErrorMessage = "Please enter the Escalation Name"
            Me.txtEscalationName.Focus()
            Return False
        Else
            Dim strinvalid As String = ""
            If SourceCode.K2Utilities.GeneralMod.CheckForK2InvalidChar(Me.txtEscalationName.Text, strinvalid) Then
                ErrorMessage = strinvalid
                Me.txtEscalationName.Focus()
                Return False
            End If
        End If

        Dim i As Integer
        For i = 0 To (oActivity.Escalations.Count - 1)
            ' Names are compared trimmed and upper-cased, so " Order " matches "ORDER".
            If ((oActivity.Escalations.Item(i).Name.Trim.ToUpper = Me.txtEscalationName.Text.Trim.ToUpper)) And _
            (Not (Me.txtEscalationName.Text.Trim.ToUpper = CurrentName.Trim.ToUpper)) Then
                ErrorMessage = "An Escalation with this name already exists in the Activity, please enter a different name"
                Me.txtEscalationName.Focus()
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' SkipMe always reads True, and the setter discards its value.
    ''' </summary>
    Property SkipMe() As Boolean Implements SourceCode.K2Utilities.TemplateController.ITemplateItem.SkipMe
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    Private Sub txtEscalationDescription_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEscalationDescription.Enter
        Me.ParentForm.AcceptButton = Nothing
    End Sub

    Private Sub txtEscalationDescription_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEscalationDescription.Leave
        'CALL YOUR ParentForm !
        Dim parent As EscalationMailParent = CType(Me.ParentForm, EscalationMailParent)
        ' This restores the parent's Next button as the default button. The cast throws if the
        ' page sits on any other form type.
        Me.ParentForm.AcceptButton = parent.cmdNext
    End Sub
End Class
