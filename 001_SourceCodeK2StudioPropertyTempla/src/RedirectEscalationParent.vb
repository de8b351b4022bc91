' Runs a four-page escalation wizard. On load it fills the welcome and rule pages from oEscalation
' and points the redirect page at oActivity and a shared property object. It then hands all four
' pages to a template controller, which drives the Next, Back and Cancel buttons. oEscalation,
' oActivity and oDefaultRuleObject must be set before the form loads. Finish saves the rule page,
' writes name, description, property XML and generated code back to the escalation, and closes
' with OK; Cancel closes with Cancel.
Partial Public Class RedirectEscalationParent

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Dim WithEvents oController As New SourceCode.K2Utilities.TemplateController.Controller
    Dim oSummary As New RedirectEscalationSummary
    Dim oWelcome As New RedirectEscalationWelcome
    Public oEscalation As K2Studio.Escalation
    ''' <summary>
    ''' Typed as Object, so members such as tvDest_Setup and InitializeForm are resolved late-bound
    ''' at run time, and a wrong member name only fails when it is reached.
    ''' </summary>
    Dim oRedirectWizardItem As Object = New RedirectEscalationItem
    Dim oEscalationRuleItem As New WizardEscalationRuleItem
    Public oDefaultRuleObject As New DefaultEscalationRuleObject
    Public oActivity As K2Studio.Activity
    ''' <summary>
    ''' The same instance is edited by the redirect page and read on finish for both the saved XML
    ''' and the generated code.
    ''' </summary>
    Dim oProperties As New RedirectRule.CMyProperties

    Private Sub InfoPathParent_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call InitializeParentForm()

    End Sub

    Public Function InitializeParentForm()

        Try
            ' The default rule is assigned before PopulateForm so the page has data to fill its
            ' controls from.
            oEscalationRuleItem.oDefaultRule = oDefaultRuleObject
            oEscalationRuleItem.PopulateForm()

            oWelcome.txtEscalationName.Text = oEscalation.Name.Trim
            oWelcome.txtEscalationDescription.Text = oEscalation.Description
            oWelcome.oActivity = oEscalation.Activity
            oWelcome.CurrentName = oEscalation.Name

            oRedirectWizardItem.oAct = oActivity
            oRedirectWizardItem.oK2Proc = Me.oActivity.Process
            oRedirectWizardItem.oProperties = Me.oProperties
            Call oRedirectWizardItem.tvDest_Setup()
            ' Saved destinations are loaded after the tree is attached, so they show in it.
            If oEscalation.Action.PropertyTemplate.Data.Trim.Length > 0 Then
                oProperties.XML = oEscalation.Action.PropertyTemplate.Data
            End If
            Call oRedirectWizardItem.InitializeForm()
            Call oRedirectWizardItem.InitializeLifetimeService()

            oController.ContainerForm = Me
            oController.CancelButton = cmdCancel
            oController.NextButton = cmdNext
            oController.BackButton = cmdBack
            ' Pages sit one pixel below the banner picture; a 60-pixel banner gives a top of 61.
            oController.TemplateItemTop = PictureBox2.Height + 1
            oController.TemplateItemLeft = 0
            oController.Title = "K2.net Escalation Wizard"
            ' The order of these adds is the page order, so index 0 below is the welcome page.
            oController.TemplateItems.Add(oWelcome)
            oController.TemplateItems.Add(oEscalationRuleItem)
            oController.TemplateItems.Add(oRedirectWizardItem)
            oController.TemplateItems.Add(oSummary)
            oController.Start()
            Me.Visible = True

            Call oController.TemplateItems(0).Focus()
            Call Me.Refresh()

        Catch ex As Exception
            ' Any setup failure only shows a message, and the form may stay open with pages partly
            ' set up.
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Function

    Private Sub oController_ClickCancel(ByRef cancel As Boolean) Handles oController.ClickCancel
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub oController_ClickFinish() Handles oController.ClickFinish
        Try
            ' The rule is saved first; if that throws, name and description are not written and
            ' the wizard stays open with the error shown.
            Me.oEscalationRuleItem.SaveForm()

            oEscalation.Name = oWelcome.txtEscalationName.Text.Trim
            oEscalation.Description = oWelcome.txtEscalationDescription.Text.Trim
            oEscalation.Action.PropertyTemplate.Data = oProperties.XML
            ' Code is generated in the project's language from the same properties whose XML was
            ' just stored.
            oEscalation.Action.Code = oProperties.GenCode(oEscalation.Project.Language)

        Catch ex As Exception
            ' Rethrowing skips the OK result and the Close call below.
            Throw
        End Try
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub oController_ValidationFailed(ByVal Index As Integer, ByVal ErrorMessage As String) Handles oController.ValidationFailed
        MsgBox(ErrorMessage, MsgBoxStyle.Information, "K2.net Studio")

    End Sub
End Class
