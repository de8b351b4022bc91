' Runs a wizard form for editing an email escalation and exposes the same mail settings as an
' escalation-action plug-in. On load the form builds one ServerMailObject from the escalation's
' process and shares it with both mail pages. It then registers the welcome, default-rule, two
' mail and summary pages with the template controller and starts it. On finish it copies the page
' values into that object, adds SMTP references to the project, saves the rule page and writes the
' name and description back. EscalationMail instead loads the stored XML into a
' ServerMailCodeItem, and Initialize must run before GetControl or Save.
Option Strict Off
Option Explicit On 

Imports SourceCode.K2Utilities.GeneralMod
Imports System.Resources
Imports System.Windows.Forms

Public Class EscalationMailParent

	'------------- Declarations -----------'

	Private WithEvents oController As SourceCode.K2Utilities.TemplateController.Controller = New SourceCode.K2Utilities.TemplateController.Controller

       ''' <summary>
       ''' The caller must assign this before the form loads, because InitializeParentForm reads its
       ''' Activity, Name and Description; if it is Nothing, the error ends in the message box.
       ''' </summary>
       Public oEscalation As K2Studio.Escalation

	''' <summary>
	''' Page instances are created with the form and kept, so ClickFinish reads the controls of the
	''' same pages the user edited.
	''' </summary>
	Private oWizardItem1 As ServerMailWiz1 = New ServerMailWiz1
	Private oWizardItem2 As ServerMailWiz2 = New ServerMailWiz2
	Private oSummary As EscalationMailSummary = New EscalationMailSummary
	Private oWelcome As EscalationMailWelcome = New EscalationMailWelcome
	Private oEscalationRuleItem As WizardEscalationRuleItem = New WizardEscalationRuleItem

       ''' <summary>
       ''' Created in InitializeParentForm and handed to both mail pages, so the two pages work on
       ''' one shared object.
       ''' </summary>
       Public oServerMail As ServerMailObject
       Public oDefaultRuleObject As New DefaultEscalationRuleObject

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

	Private Sub InfoPathParent_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


		InitializeParentForm()

	End Sub

       'get properties from code environment
	Public Function InitializeParentForm()


		'9008 - Prevents Crash if there is an error during form load
		Try

			' Built first because the pages and the flags set below all refer to this instance.
			oServerMail = New ServerMailObject(oEscalation.Activity.Process())

			'27/05/05 - populate the default rule form
			oEscalationRuleItem.oDefaultRule = Me.oDefaultRuleObject
			' oDefaultRule is assigned before PopulateForm so the rule page fills from this form's
			' default rule object.
			oEscalationRuleItem.PopulateForm()

			oWelcome.txtEscalationName.Text = oEscalation.Name.Trim
               oWelcome.txtEscalationDescription.Text = oEscalation.Description
               oWelcome.oActivity = oEscalation.Activity
               oWelcome.CurrentName = oEscalation.Name

			oServerMail.EscalationMail = True
			oServerMail.oActivity = oEscalation.Activity

			oWizardItem1.oServerMailObject = oServerMail
			oWizardItem2.oServerMailObject = oServerMail

			'2/9/04 - assign the oController properties
			oController.ContainerForm = Me
			oController.CancelButton = cmdCancel
			oController.NextButton = cmdNext
			oController.BackButton = cmdBack
			' Pages are placed one pixel below PictureBox2, so the banner image stays visible
			' above each page.
			oController.TemplateItemTop = PictureBox2.Height + 1
			oController.TemplateItemLeft = 0
			oController.Title = "K2.net EMail Escalation Wizard"

			'EE009007a
			oController.TemplateItems.Add(oWelcome)
			'27/05/05 - added the default rule form to the form collection
			oController.TemplateItems.Add(oEscalationRuleItem)
			'EE009007a

			oController.TemplateItems.Add(oWizardItem1)
			oController.TemplateItems.Add(oWizardItem2)
			oController.TemplateItems.Add(oSummary)
			' Start is called only after the buttons, layout and every page have been given to the
			' controller.
			oController.Start()
			Me.Visible = True
			oController.TemplateItems.Item(0).Focus()
			Me.Refresh()


		Catch ex As Exception
			' A failure anywhere above is shown to the user rather than thrown, so the Load
			' handler itself completes.
			MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "K2.net Studio")
			'9008
		End Try
	End Function

	Private Sub oController_ClickCancel(ByRef cancel As Boolean) Handles oController.ClickCancel
		' Setting Cancel lets the code that opened the form tell a cancelled wizard from a
		' finished one.
		DialogResult = DialogResult.Cancel
		Me.Close()
	End Sub

	Private Sub oController_ClickFinish() Handles oController.ClickFinish
           Try
               ' All text values are trimmed; only Checked states are copied unchanged.
               oServerMail.FromAddress = oWizardItem1.txtFrom.Text.Trim
               oServerMail.EmailAddress = oWizardItem1.txtEmailAddress.Text.Trim
               oServerMail.Subject = oWizardItem1.txtSubject.Text.Trim
               oServerMail.Body = oWizardItem1.txtBody.Text.Trim
               oServerMail.UseDestination = oWizardItem1.optDestUser.Checked
               oServerMail.UseOriginator = oWizardItem1.optOriginator.Checked
               oServerMail.UseDefaultMailServer = oWizardItem1.chkUseDefaultMailServer.Checked
               oServerMail.MailServer = oWizardItem1.txtMailServer.Text.Trim
               oServerMail.Attachment = oWizardItem2.chkAttachment.Checked
               oServerMail.AttachmentPath = oWizardItem2.txtAttachmentPath.Text.Trim
               oServerMail.TempDirectory = oWizardItem2.txtTempDirectory.Text.Trim
               oServerMail.UseFile = oWizardItem2.optFile.Checked
               oServerMail.UseProcessData = oWizardItem2.optProcessData.Checked
               oServerMail.ProcessDataField = oWizardItem2.txtProcessDataField.Text.Trim
               oServerMail.FileName = oWizardItem2.txtFileName.Text.Trim

               ' Runs after every mail property is set, and before the rule page and escalation
               ' name are saved.
               AddSMTPMailReferences(oEscalation.Project())

               '28/05/05 - add the default rule properties
               oEscalationRuleItem.SaveForm()

               oEscalation.Name = oWelcome.txtEscalationName.Text.Trim
               oEscalation.Description = oWelcome.txtEscalationDescription.Text.Trim

           Catch ex As Exception
               '9008
               Throw
           End Try

           ' Reached only when nothing above threw; the catch rethrows, so a failure never
           ' produces an OK result.
           DialogResult = DialogResult.OK

           Me.Close()

	End Sub

	Private Sub oController_ValidationFailed(ByVal Index As Integer, ByVal ErrorMessage As String) Handles oController.ValidationFailed
		' Blank or whitespace-only messages are ignored, so a failed validation can pass silently.
		If ErrorMessage.Trim.Length > 0 Then
			MsgBox(ErrorMessage, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "K2.net Studio")
		End If
	End Sub

   End Class

   ''' <summary>
   ''' Plug-in entry point that edits a mail escalation through a ServerMailCodeItem control instead
   ''' of the wizard form.
   ''' </summary>
   Public Class EscalationMail
       Implements SourceCode.K2PTI.IPTEscalationAction

       Public m_control As ServerMailCodeItem
       Dim oServerMail As ServerMailObject
       Private oEscalations As K2Studio.CodeItem
       Dim x As K2Studio.Escalation


       Public Sub New()
           MyBase.New()

       End Sub


       ''' <summary>
       ''' Errors are reported in a message box, and the method then returns False.
       ''' </summary>
       Public Function Initialize(ByVal K2Escalations As K2Studio.CodeItem, ByVal K2Parent As K2PTI.IPTParent) As Boolean Implements K2PTI.IPTEscalationAction.Initialize
           '9008
           'Prevents Crash in case of an error on form load
           Try

               m_control = New ServerMailCodeItem

               oEscalations = K2Escalations
               ' Built from the parent activity's process; the XML assignment on the next line
               ' then loads the saved settings into it.
               oServerMail = New ServerMailObject(oEscalations.Parent.Activity.Process())

               oServerMail.XML = K2Escalations.PropertyTemplate.Data

               '27/05/05 - determine if this is an escalation or a server action mail
               If K2Escalations.PropertyTemplate.Type.ToString.Trim = "SourceCode.K2StudioPropertyTemplates.EscalationMail" Then
                   oServerMail.EscalationMail = True
               Else
                   oServerMail.EscalationMail = False
               End If


               oServerMail.oActivity = K2Escalations.Parent.Activity

               m_control.oK2CodeItem = oEscalations
               m_control.oParent = K2Parent
               m_control.oServerMailObj = oServerMail
               m_control.PopulateFields()


               '9008 
           Catch ex As Exception
               MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "K2.net Studio")
               '9008
               Return False
           End Try
           ' True is returned only when every step above finished without an exception.
           Return True
       End Function
       Public Function GetControl() As UserControl Implements K2PTI.IPTEscalationAction.GetControl

           ' m_control is created in Initialize, so calling this first fails on a Nothing control.
           m_control.oK2CodeItem = oEscalations
           Return m_control

       End Function
       Public Function Validate() As Boolean Implements K2PTI.IPTEscalationAction.Validate
           ' With no control yet created there is nothing to check, so validation passes.
           If m_control Is Nothing Then

               Return True

           Else

               Return m_control.ValidateForm

           End If
       End Function
       Public Sub Save() Implements K2PTI.IPTEscalationAction.Save
           Try
               m_control.SaveForm()
               oServerMail = m_control.oServerMailObj

               ' The XML is saved on every call, whether or not new code is generated.
               oEscalations.PropertyTemplate.Data = m_control.oServerMailObj.XML()
               ' When optCode is checked, the existing Code is kept; otherwise it is regenerated
               ' from the mail settings for the project.
               If Not m_control.optCode.Checked Then

                   'Set the code
                   oEscalations.Code = m_control.oServerMailObj.GenerateCode(oEscalations.Parent.Project())

               End If
               oEscalations.SaveCodeWindow()
           Catch ex As Exception
               ' Save errors are shown and swallowed, so the caller is not told that saving
               ' failed.
               MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "K2.net Studio")
           End Try
       End Sub
       Public Sub Refresh(ByVal K2EscAction As K2Studio.CodeItem) Implements K2PTI.IPTEscalationAction.Refresh

       End Sub
   End Class
