' A wizard page for editing a goto escalation. It offers two options: jump to a named activity in
' the same process, or expire the current activity. InitializeForm fills the activity combo from
' the current activity's process and then copies the escalation object's flags into the option
' buttons. SaveForm writes the chosen option back to that object. The template host validates the
' page through IsValid, which relies on ValidateForm. The public fields must be set before
' InitializeForm runs.
Imports SourceCode.K2Utilities
Imports SourceCode.K2Utilities.TemplateController
Imports SourceCode.K2PTI

Public Class GotoEscalationItemWizard
    Implements ITemplateItem

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' oParent is closed by the edit-code handler, and oActivity supplies both the combo's entries
    ''' and the name saved for the expire option.
    ''' </summary>
    Public oParent As IPTParent
    Public oK2CodeItem As K2Studio.CodeItem
    Public oGotoEscalation As GotoEscalationObject
    Public oActivity As K2Studio.Activity

    ''' <summary>
    ''' Opens the code window, then saves and closes oParent before closing the hosting form and
    ''' sending an Escape keystroke.
    ''' </summary>
    Private Sub cmdEditCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        oK2CodeItem.OpenCodeWindow()
        oParent.Save()
        oParent.Close()
        Me.ParentForm.Close()
        SendKeys.Send("{ESC}")
    End Sub

    Public Sub InitializeForm()
        ' The combo must be filled first, because PopulateForm selects an entry by searching the
        ' combo's existing items.
        PopulateActivities()
        PopulateForm()
    End Sub
    Public Sub PopulateActivities()
        Dim i As Integer
        ' Without an activity the combo stays empty, and no process activities are listed.
        If Not IsNothing(oActivity) Then
            Dim K2Activities As K2Studio.Activities = oActivity.Process.Activities
            For i = 0 To K2Activities.Count - 1
                cboActivity.Items.Add(K2Activities.Item(i).Name)
            Next
        End If
    End Sub
    Public Sub PopulateForm()
        If Not IsNothing(oGotoEscalation) Then
            ' A new object with both flags false defaults to the goto option.
            If oGotoEscalation.GotoActivity = False And oGotoEscalation.ExpireActivity = False Then
                optGotoActivity.Checked = True
            Else
                optGotoActivity.Checked = oGotoEscalation.GotoActivity
                optExpireActivity.Checked = oGotoEscalation.ExpireActivity
                If optGotoActivity.Checked = True Then
                    ' FindStringExact returns -1 when the stored name is not in the list, so the
                    ' combo then has no selection.
                    cboActivity.SelectedIndex = cboActivity.FindStringExact(oGotoEscalation.ActivityName)
                Else
                    cboActivity.Enabled = False
                End If
            End If
        Else
            optGotoActivity.Checked = True
        End If
    End Sub

    Public Sub SaveForm()
        If Not IsNothing(oGotoEscalation) Then

            ' If neither option is checked, the object is left unchanged. Choosing expire stores
            ' the current activity's own name as ActivityName.
            If optGotoActivity.Checked = True Then
                oGotoEscalation.GotoActivity = True
                oGotoEscalation.ActivityName = cboActivity.Text()
                oGotoEscalation.ExpireActivity = False
            ElseIf optExpireActivity.Checked = True Then
                oGotoEscalation.ExpireActivity = True
                oGotoEscalation.ActivityName = oActivity.Name()
                oGotoEscalation.GotoActivity = False
            End If
        End If
    End Sub
    Public Sub ToggleEnableDisable()
        ' Switching to expire also clears the selection, so the previous goto target is not shown.
        If optGotoActivity.Checked = True Then cboActivity.Enabled = True
        If optExpireActivity.Checked = True Then
            cboActivity.Enabled = False
            cboActivity.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Returns an empty string when valid, otherwise the message to show. Only the goto option
    ''' needs a non-empty activity.
    ''' </summary>
    Public Function ValidateForm() As String

        If optGotoActivity.Checked = True Then
            If cboActivity.Text.Length = 0 Then Return "Please select an Activity to Goto"
        End If

        'all valid
        Return ""

    End Function

    Private Sub optGotoActivity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optGotoActivity.Click
        ToggleEnableDisable()
    End Sub

    Private Sub optExpireActivity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optExpireActivity.Click
        ToggleEnableDisable()
    End Sub

    ''' <summary>
    ''' Always reports False and ignores assignments.
    ''' </summary>
    Public Property SkipMe() As Boolean Implements TemplateController.ITemplateItem.SkipMe
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
            'do nothing
        End Set
    End Property

    Public Function IsValid(ByRef ErrorMessage As String) As Boolean Implements TemplateController.ITemplateItem.IsValid
        Dim strValidateError As String
        strValidateError = Me.ValidateForm
        ' For example, "" trims to length 0 and returns True, while "Please select an Activity to
        ' Goto" is copied into ErrorMessage.
        If strValidateError.Trim.Length = 0 Then
            'nothing to say
            Return True
        Else
            ErrorMessage = strValidateError
            Return False
        End If
    End Function
End Class
