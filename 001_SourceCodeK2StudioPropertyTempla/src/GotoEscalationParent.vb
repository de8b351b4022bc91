''' <summary>
''' Runs a four-page wizard (welcome, escalation rule, goto settings, summary) for the escalation
''' and activity that the caller sets in oEscalation and oActivity before the form loads. On Load it
''' fills each page from the escalation and its saved settings, registers the pages with a
''' TemplateController and starts it. The controller's Cancel, Finish and ValidationFailed events
''' then close the form or report errors. On Finish, the pages save their values and the
''' escalation's name and description are written back.
''' </summary>
Public Class GotoEscalationParent

    Public oEscalation As K2Studio.Escalation
    Private WithEvents oController As SourceCode.K2Utilities.TemplateController.Controller = New SourceCode.K2Utilities.TemplateController.Controller
    Private oSummary As SourceCode.K2StudioPropertyTemplates.GotoEscalationSummary = New GotoEscalationSummary
    Private oWelcome As SourceCode.K2StudioPropertyTemplates.GotoEscalationWelcome = New GotoEscalationWelcome
    Private oGotoWizardItem As SourceCode.K2StudioPropertyTemplates.GotoEscalationItemWizard = New GotoEscalationItemWizard
    Private oEscalationRuleItem As WizardEscalationRuleItem = New WizardEscalationRuleItem
    Public oDefaultRuleObject As SourceCode.K2StudioPropertyTemplates.DefaultEscalationRuleObject = New DefaultEscalationRuleObject
    Public oGotoEscalationObject As GotoEscalationObject = New GotoEscalationObject
    Public oActivity As K2Studio.Activity

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub InfoPathParent_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitializeParentForm()
    End Sub

    Public Function InitializeParentForm()

        Try
            ' The default name comes from oActivity; if it is not set, the Catch shows the error
            ' and the controller is never started.
            oGotoEscalationObject.ActivityName = oActivity.Name
            ' Saved settings, when there are any, replace that default.
            oGotoEscalationObject.XML = oEscalation.Action.PropertyTemplate.Data
            ' The rule page gets its rule object before PopulateForm runs.
            oEscalationRuleItem.oDefaultRule = oDefaultRuleObject
            oEscalationRuleItem.PopulateForm()

            oWelcome.txtEscalationName.Text = oEscalation.Name.Trim
            oWelcome.txtEscalationDescription.Text = oEscalation.Description

            oWelcome.oActivity = oEscalation.Activity
            oWelcome.CurrentName = oEscalation.Name
            oGotoWizardItem.oActivity = oActivity
            oGotoWizardItem.oGotoEscalation = oGotoEscalationObject
            ' The goto page holds the same oGotoEscalationObject, so the settings loaded above are
            ' in place when InitializeForm runs.
            oGotoWizardItem.InitializeForm()

            oController.ContainerForm = Me
            oController.CancelButton = cmdCancel
            oController.NextButton = cmdNext
            oController.BackButton = cmdBack
            ' Pages sit one pixel below PictureBox2, flush left.
            oController.TemplateItemTop = PictureBox2.Height + 1
            oController.TemplateItemLeft = 0
            oController.Title = "K2.net Escalation Wizard"
            ' The Add order sets the page order; TemplateItems(0), the welcome page, gets focus
            ' after Start.
            oController.TemplateItems.Add(oWelcome)
            oController.TemplateItems.Add(oEscalationRuleItem)
            oController.TemplateItems.Add(oGotoWizardItem)
            oController.TemplateItems.Add(oSummary)
            oController.Start()
            Me.Visible = True
            oController.TemplateItems(0).Focus()
            Me.Refresh()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "K2.net Studio")
        End Try

    End Function

    Private Sub oController_ClickCancel(ByRef cancel As Boolean) Handles oController.ClickCancel
        ' The caller sees DialogResult.Cancel and the escalation fields are left as they were.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Errors during saving go back to the wizard, which shows them and stays open.
    ''' </summary>
    Private Sub oController_ClickFinish() Handles oController.ClickFinish
        Try
            oGotoWizardItem.SaveForm()
            ' Reassigned from the goto page after it saves, so callers reading
            ' oGotoEscalationObject get the page's object.
            oGotoEscalationObject = oGotoWizardItem.oGotoEscalation
            oEscalationRuleItem.SaveForm()

            oEscalation.Name = oWelcome.txtEscalationName.Text.Trim
            oEscalation.Description = oWelcome.txtEscalationDescription.Text.Trim
        Catch ex As Exception
            Throw
        End Try

        ' OK is set only after every save step has succeeded.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub oController_ValidationFailed(ByVal Index As Integer, ByVal ErrorMessage As String) Handles oController.ValidationFailed
        ' Only the message is shown; the Index of the failing page is not used.
        MsgBox(ErrorMessage, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "K2.net Studio")
    End Sub
End Class
