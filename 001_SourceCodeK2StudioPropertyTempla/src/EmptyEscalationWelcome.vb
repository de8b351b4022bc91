' Provides a wizard page that collects an escalation name and description and checks the name
' before the wizard moves on. IsValid rejects a blank name, a name that the invalid-character
' check flags, or a name already used by another escalation on oActivity. oActivity must be set
' before IsValid runs. The description box's Enter and Leave handlers switch the parent form's
' default button off and back on.
Imports SourceCode.K2STudio
Public Class EmptyEscalationWelcome
    Implements SourceCode.K2Utilities.TemplateController.ITemplateItem

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " Custom Methods "

    Public oActivity As K2Studio.Activity
    ''' <summary>
    ''' Holds the escalation's existing name, so it is not counted as a duplicate of itself.
    ''' </summary>
    Public CurrentName As String = ""

    Public Function IsValid(ByRef ErrorMessage As String) As Boolean Implements SourceCode.K2Utilities.TemplateController.ITemplateItem.IsValid
        If txtEscalationName.Text.Trim().Length = 0 Then
            ErrorMessage = "Please enter the Escalation Name"
            txtEscalationName.Focus()
            Return False
        End If

        Dim sInvalidChar As String = ""
        If K2Utilities.GeneralMod.CheckForK2InvalidChar(txtEscalationName.Text, sInvalidChar) Then
            ErrorMessage = sInvalidChar
            txtEscalationName.Focus()
            Return False
        End If

        Dim iIndex As Integer
        For iIndex = 0 To oActivity.Escalations.Count - 1
            ' Names are compared trimmed and uppercased; with CurrentName "Late", entering "late"
            ' passes, but "remind" fails if " Remind" already exists.
            If oActivity.Escalations.Item(iIndex).Name.Trim().ToUpper() = txtEscalationName.Text.Trim().ToUpper() And txtEscalationName.Text.Trim().ToUpper() <> CurrentName.Trim().ToUpper() Then
                ErrorMessage = "An Escalation with this name already exists in the Activity, please enter a different name"
                txtEscalationName.Focus()
                Return False
            End If
        Next

        Return True
    End Function


    Public Property SkipMe() As Boolean Implements K2Utilities.TemplateController.ITemplateItem.SkipMe
        Get
            ' Always reports True; assigned values are discarded.
            Return True
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

#End Region

    Private Sub txtEscalationDescription_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEscalationDescription.Leave
        Dim oParent As EmptyEscalationParent
        oParent = Me.ParentForm
        ' Casts the parent form to EmptyEscalationParent and restores cmdNext as the default
        ' button.
        Me.ParentForm.AcceptButton = oParent.cmdNext
    End Sub

    Private Sub txtEscalationDescription_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEscalationDescription.Enter
        ' Clearing the default button keeps the Enter key in the description box from pressing
        ' Next.
        Me.ParentForm.AcceptButton = Nothing
    End Sub


    Private Sub EmptyEscalationWelcome_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.txtEscalationName.Focus()
    End Sub
End Class
