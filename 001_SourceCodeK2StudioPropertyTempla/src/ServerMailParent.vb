''' <summary>
''' Hosts a four-page mail wizard for a K2 event: a welcome page, two settings pages and a summary.
''' A TemplateController drives the pages and owns the Back, Next and Cancel buttons. On load the
''' form wires the controller and shares one ServerMailObject with both settings pages. On Finish,
''' the settings pages' fields are copied into that object and SMTP mail references are added to the
''' project. The form then closes with OK, and the result stays in the public oServerMail field.
''' </summary>
Public Class ServerMailParent
    Inherits System.Windows.Forms.Form

    Public oK2Event As K2Studio.Event
    ''' <summary>
    ''' WithEvents lets the controller's ClickCancel, ClickFinish and ValidationFailed events reach
    ''' the handlers below.
    ''' </summary>
    Private WithEvents oController As New SourceCode.K2Utilities.TemplateController.Controller
    Private oWizardItem1 As New ServerMailWiz1
    Private oWizardItem2 As New ServerMailWiz2
    Private oSummary As New ServerMailSummary
    Private oServerMailWelcome As New ServerMailWelcome
    Public oServerMail As ServerMailObject

#Region " Windows Form Designer generated code "

    Public Sub New(oK2Event As K2Studio.Event)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.oK2Event = oK2Event
        ' The mail object is created here so that it exists before Load runs. Its activity is
        ' assigned later, in InitializeParentForm.
        Me.oServerMail = New ServerMailObject(CType(oK2Event.Activity, K2Studio.IActivity).Process)

    End Sub

#End Region

    ''' <summary>
    ''' Setup runs on Load rather than in the constructor, so the controller starts only when the
    ''' form is shown.
    ''' </summary>
    Private Sub InfoPathParent_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.InitializeParentForm()
    End Sub

    Public Function InitializeParentForm()

        ' If setup fails, the error is shown in a message box and the form stays open without a
        ' started wizard.
        Try

            Me.oServerMail.oActivity = oK2Event.Activity

            Me.oWizardItem1.oServerMailObject = Me.oServerMail
            Me.oWizardItem2.oServerMailObject = Me.oServerMail

            Me.oController.ContainerForm = Me

            Me.oController.CancelButton = Me.cmdCancel
            Me.oController.NextButton = Me.cmdNext
            Me.oController.BackButton = Me.cmdBack

            ' Pages are placed one pixel below the header picture, flush with the left edge.
            Me.oController.TemplateItemTop = Me.PictureBox2.Height + 1
            Me.oController.TemplateItemLeft = 0

            Me.oController.Title = "K2.net Mail Wizard"
            ' The order of the Add calls sets the page order: welcome, first settings page, second
            ' settings page, summary.
            Me.oController.TemplateItems.Add(Me.oServerMailWelcome)
            Me.oController.TemplateItems.Add(Me.oWizardItem1)
            Me.oController.TemplateItems.Add(Me.oWizardItem2)
            Me.oController.TemplateItems.Add(Me.oSummary)

            ' Start is called only after the buttons, page position and all four pages are set.
            Me.oController.Start()
            Me.Refresh()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try

    End Function

    Private Sub oController_ClickCancel(ByRef cancel As Boolean) Handles oController.ClickCancel
        ' Answering Yes leaves the ByRef cancel flag False, and answering No sets it True.
        If MsgBox("Are you sure you want to cancel this Wizard ?", _
          MsgBoxStyle.YesNo, "K2.net Studio") = MsgBoxResult.Yes Then
            cancel = False
        Else
            cancel = True
        End If
    End Sub

    Private Sub oController_ClickFinish() Handles oController.ClickFinish

        Try

            Me.oServerMail.FromAddress = Me.oWizardItem1.txtFrom.Text.Trim
            Me.oServerMail.EmailAddress = Me.oWizardItem1.txtEmailAddress.Text.Trim
            Me.oServerMail.Subject = Me.oWizardItem1.txtSubject.Text.Trim
            Me.oServerMail.Body = Me.oWizardItem1.txtBody.Text.Trim
            Me.oServerMail.UseDestination = Me.oWizardItem1.optDestUser.Checked
            Me.oServerMail.UseOriginator = Me.oWizardItem1.optOriginator.Checked
            Me.oServerMail.UseDefaultMailServer = Me.oWizardItem1.chkUseDefaultMailServer.Checked
            Me.oServerMail.MailServer = Me.oWizardItem1.txtMailServer.Text.Trim
            Me.oServerMail.Attachment = Me.oWizardItem2.chkAttachment.Checked
            ' Without an attachment, the path, temp directory, data field and file name are
            ' cleared, but both source options are still copied.
            If Me.oWizardItem2.chkAttachment.Checked Then
                Me.oServerMail.AttachmentPath = Me.oWizardItem2.txtAttachmentPath.Text.Trim
                Me.oServerMail.TempDirectory = Me.oWizardItem2.txtTempDirectory.Text.Trim
                Me.oServerMail.UseFile = Me.oWizardItem2.optFile.Checked
                Me.oServerMail.UseProcessData = Me.oWizardItem2.optProcessData.Checked
                Me.oServerMail.ProcessDataField = Me.oWizardItem2.txtProcessDataField.Text.Trim
                Me.oServerMail.FileName = Me.oWizardItem2.txtFileName.Text.Trim
            Else
                Me.oServerMail.AttachmentPath = ""
                Me.oServerMail.TempDirectory = ""
                Me.oServerMail.UseFile = Me.oWizardItem2.optFile.Checked
                Me.oServerMail.UseProcessData = Me.oWizardItem2.optProcessData.Checked
                Me.oServerMail.ProcessDataField = ""
                Me.oServerMail.FileName = ""
            End If
            ' Wizard output always describes generated mail code, so UseCode is reset to False.
            Me.oServerMail.UseCode = False

            ' This runs after the object is filled. If it throws, the exception goes back to the
            ' controller and the form does not close with OK.
            SourceCode.K2Utilities.GeneralMod.AddSMTPMailReferences(Me.oK2Event.Project)

        Catch ex As Exception
            Throw
        End Try

        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    Private Sub oController_ValidationFailed(ByVal Index As Integer, ByVal ErrorMessage As String) Handles oController.ValidationFailed
        ' Blank or whitespace messages are not shown, so a page can fail validation without a
        ' popup.
        If ErrorMessage.Trim.Length > 0 Then
            MsgBox(ErrorMessage, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End If
    End Sub

End Class
