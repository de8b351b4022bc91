''' <summary>
''' A property-template page that decides how an escalation ends: jump to a chosen activity of the
''' same process, expire the current activity, or run custom code. InitializeForm fills the activity
''' list, copies the escalation object's flags onto the radio buttons, and shows the edit-code
''' button only when a parent exists. The option click handlers keep enabled states consistent
''' through ToggleEnableDisable. IsValid and the generate-code button both use ValidateForm, and
''' SaveForm writes the choices back to the escalation object.
''' </summary>
Public Class GotoEscalationItem
    Inherits System.Windows.Forms.UserControl
    Implements SourceCode.K2Utilities.TemplateController.ITemplateItem

#Region "Object Declarations"
    Public oParent As SourceCode.K2PTI.IPTParent
    Public oK2CodeItem As K2Studio.CodeItem

    ''' <summary>
    ''' May be Nothing; PopulateForm then falls back to the goto-activity and GUI options, and
    ''' SaveForm writes nothing.
    ''' </summary>
    Public oGotoEscalation As GotoEscalationObject
    ''' <summary>
    ''' Its process supplies the candidate target activities, and its own name is stored when the
    ''' expire option is saved.
    ''' </summary>
    Public oActivity As K2Studio.Activity
#End Region

#Region "User Controls"
    Private Sub cmdEditCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditCode.Click
        'start the IDE, and open the code window for this code item
        oK2CodeItem.OpenCodeWindow()

        'save, close the PTI
        oParent.Save()
        oParent.Close()

        'close the parent form
        Me.ParentForm.Close()

        ' Sends an Escape keystroke to whichever window has focus once the forms are closed.
        System.Windows.Forms.SendKeys.Send("{ESC}")
    End Sub

#End Region

#Region "ITemplateItem interface implementation"

    Sub InitializeForm()
        ' This method is called when the property template has to be displayed
        Me.PopulateActivities()
        Me.PopulateForm()

        If oParent Is Nothing = True Then
            cmdEditCode.Visible = False
        Else
            cmdEditCode.Visible = True
        End If
    End Sub

    Sub PopulateActivities()
        'Populate the activity list collection
        If IsNothing(oActivity) = False Then
            Dim oActivities As K2Studio.Activities
            oActivities = oActivity.Process.Activities
            Dim i As Integer
            ' Adds every activity of the process in order, the current one included; with no
            ' activity set, the list stays empty.
            For i = 0 To oActivities.Count - 1
                cboActivity.Items.Add(oActivities.Item(i).Name)
            Next
        End If
    End Sub

    Sub PopulateForm()

        If IsNothing(oGotoEscalation) = False Then
            ' Both flags false, as on a new escalation, means the goto-activity option is the
            ' default.
            If oGotoEscalation.GotoActivity = False And oGotoEscalation.ExpireActivity = False Then
                ' Nothing is checked...go with default value
                optGotoActivity.Checked = True
            Else
                optGotoActivity.Checked = oGotoEscalation.GotoActivity
                optExpireActivity.Checked = oGotoEscalation.ExpireActivity

                If optGotoActivity.Checked = True Then
                    ' FindStringExact returns -1 when the stored name is not in the list, which
                    ' leaves nothing selected, so ValidateForm then rejects the page.
                    cboActivity.SelectedIndex = cboActivity.FindStringExact(oGotoEscalation.ActivityName)
                Else
                    cboActivity.Enabled = False
                End If

            End If
        Else
            optGotoActivity.Checked = True
        End If

        ' AndAlso keeps UseCode from being read when there is no escalation object.
        If IsNothing(oGotoEscalation) = False AndAlso oGotoEscalation.UseCode = True Then
            optCode.Checked = True
            cmdEditCode.Enabled = True
        Else
            optGUI.Checked = True
            cmdEditCode.Enabled = False
        End If


        ToggleEnableDisable()

    End Sub

    Sub SaveForm()
        ' Save the information in the form to the escalation object

        If IsNothing(oGotoEscalation) = False Then
            ' ActivityName holds the target activity when going to one, and the current activity's
            ' name when expiring.
            If optGotoActivity.Checked = True Then
                oGotoEscalation.GotoActivity = True
                oGotoEscalation.ActivityName = cboActivity.Text
                oGotoEscalation.ExpireActivity = False
            ElseIf optExpireActivity.Checked = True Then
                oGotoEscalation.ExpireActivity = True
                oGotoEscalation.ActivityName = oActivity.Name
                oGotoEscalation.GotoActivity = False
            End If

            ' UseCode is written even if neither activity option is checked.
            oGotoEscalation.UseCode = optCode.Checked
        End If

    End Sub

    Sub ToggleEnableDisable()

        ' Code mode only disables the activity options; their checked values are kept, so
        ' switching back to GUI restores them.
        If optCode.Checked = True Then
            ' Both the radio buttons are disabled
            optGotoActivity.Enabled = False
            cboActivity.Enabled = False
            optExpireActivity.Enabled = False
        Else
            ' Both the radio buttons are enabled again
            optExpireActivity.Enabled = True
            optGotoActivity.Enabled = True

            If optGotoActivity.Checked = True Then
                cboActivity.Enabled = True
            End If

            If optExpireActivity.Checked = True Then
                cboActivity.Enabled = False
                ' Clearing the selection keeps an earlier goto target from showing while expire is
                ' chosen.
                cboActivity.SelectedIndex = -1
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns an empty string when the page is valid; only the goto option requires a non-empty
    ''' activity text.
    ''' </summary>
    Function ValidateForm() As String
        Dim strError As String
        strError = ""

        If optGotoActivity.Checked = True Then
            If cboActivity.Text.Length = 0 Then
                strError = "Please select an Activity to Goto"
            End If
        End If

        Return strError
    End Function

    Private Sub optGotoActivity_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optGotoActivity.Click
        ToggleEnableDisable()
    End Sub

    Private Sub optExpireActivity_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optExpireActivity.Click
        ToggleEnableDisable()
    End Sub
    Property SkipMe() As Boolean Implements SourceCode.K2Utilities.TemplateController.ITemplateItem.SkipMe
        Get
            ' The page is never skipped, and the setter ignores any value it is given.
            SkipMe = False
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Function IsValid(ByRef ErrorMessage As String) As Boolean Implements SourceCode.K2Utilities.TemplateController.ITemplateItem.IsValid
        Dim strError As String
        strError = ValidateForm()

        If strError.Trim.Length = 0 Then
            Return True
        Else
            ' ErrorMessage is left untouched when the page is valid.
            ErrorMessage = strError
            Return False
        End If

    End Function
#End Region

#Region "Generate Code"
    Private Sub cmdGenCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenCode.Click
        ' Cancel leaves the existing code alone; on OK the page is validated, saved, and the code
        ' item's text is replaced with freshly generated code.
        If MsgBox("All the previously generated code will be erased, do you want to continue ?", MsgBoxStyle.OkCancel, "K2.net Studio") = MsgBoxResult.Ok Then
            Dim strError As String
            strError = ValidateForm()
            If strError.Length > 0 Then
                MsgBox(strError, MsgBoxStyle.Information, "K2.net Studio")
                Exit Sub
            End If
            SaveForm()
            oK2CodeItem.Code = oGotoEscalation.GenerateCode(oK2CodeItem.Parent.Project)
        End If
    End Sub
#End Region

    Private Sub optCode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optCode.Click
        ' The edit-code button is usable only in code mode; optGUI_Click applies the same rule.
        If optCode.Checked = True Then
            cmdEditCode.Enabled = True
        Else
            cmdEditCode.Enabled = False
        End If
        ToggleEnableDisable()
    End Sub

    Private Sub optGUI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optGUI.Click
        If optCode.Checked = True Then
            cmdEditCode.Enabled = True
        Else
            cmdEditCode.Enabled = False
        End If
        ToggleEnableDisable()
    End Sub
End Class
