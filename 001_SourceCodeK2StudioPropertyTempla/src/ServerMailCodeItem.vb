' Edits the settings of a server-mail action on a property-template page. PopulateFields copies a
' ServerMailObject into the form's controls, the event handlers keep the recipient, mail-server
' and attachment controls enabled consistently, and SaveForm writes the controls back to the same
' object. The host must set oServerMailObj, oK2CodeItem and oParent before PopulateFields, the
' Load event or the buttons run, because they are dereferenced without checks. bFormLoaded stays
' False while values load, so the radio CheckedChanged handlers don't rerun the attachment logic
' halfway through. Code mode disables both tabs' inputs. Generate-code validates and saves the
' form, then replaces the code item's code with what the mail object produces.
Imports System.IO 
imports SourceCode.K2Utilities.TemplateController
imports System.Windows.Forms
Public Class ServerMailCodeItem
    Inherits System.Windows.Forms.UserControl
    Implements ITemplateItem

	Const TABCONST As Integer = -1
	''' <summary>
	''' The settings being edited. PopulateFields reads it, SaveForm writes it, cmdGenCode_Click
	''' asks it for code, and SetDataFieldInControl uses its oActivity to open the data browser.
	''' </summary>
	Public oServerMailObj As ServerMailObject
	''' <summary>
	''' The code item that receives generated code. Its Parent supplies the activity and project,
	''' and its PropertyTemplate type name switches the page into escalation mode.
	''' </summary>
	Public oK2CodeItem As K2Studio.CodeItem
	''' <summary>
	''' The page's host. cmdEditClientScript_Click saves and closes it after opening the code
	''' window.
	''' </summary>
	Public oParent As SourceCode.K2PTI.IPTParent
	''' <summary>
	''' Captured from the code item's parent activity when fields are populated.
	''' </summary>
	Private oActivity As K2Studio.Activity
	''' <summary>
	''' Gates optFile_CheckedChanged and optProcessData_CheckedChanged. It only becomes True at the
	''' end of PopulateFields.
	''' </summary>
	Private bFormLoaded As Boolean = False


#Region "Template Controller Code"


    Public Function PopulateFields() As Object
        ' The precedence is destination user, then originator, then a custom address. Only the
        ' custom-address case fills txtEmailAddress, so the other two always show an empty box.
        oActivity = oK2CodeItem.Parent.Activity
        Me.txtFrom.Text = Me.oServerMailObj.FromAddress
        If Me.oServerMailObj.UseDestination = True Then
            Me.optDestUser.Checked = True
            Me.txtEmailAddress.Text = ""
        ElseIf Me.oServerMailObj.UseOriginator = True Then
            Me.optOriginator.Checked = True
            Me.txtEmailAddress.Text = ""
        Else
            Me.optEmailAddress.Checked = True
            Me.txtEmailAddress.Text = Me.oServerMailObj.EmailAddress
        End If
        ' MailServer must not be Nothing here, since Trim is called on it. Blank or whitespace,
        ' such as " ", selects the default-server check and leaves txtMailServer as it is.
        If Me.oServerMailObj.MailServer.Trim().Length = 0 Then
            Me.chkUseDefaultMailServer.Checked = True
        Else
            Me.chkUseDefaultMailServer.Checked = False
            Me.txtMailServer.Text = Me.oServerMailObj.MailServer
        End If
        Me.txtSubject.Text = Me.oServerMailObj.Subject
        Me.txtBody.Text = Me.oServerMailObj.Body
        ' Setting Checked can raise chkAttachment_CheckedChanged, which is not gated by
        ' bFormLoaded. The optFile and optProcessData assignments below are ignored by their gated
        ' handlers during load.
        Me.chkAttachment.Checked = Me.oServerMailObj.Attachment
        Me.txtAttachmentPath.Text = Me.oServerMailObj.AttachmentPath
        Me.txtTempDirectory.Text = Me.oServerMailObj.TempDirectory
        Me.optFile.Checked = Me.oServerMailObj.UseFile
        Me.optProcessData.Checked = Me.oServerMailObj.UseProcessData
        Me.txtProcessDataField.Text = Me.oServerMailObj.ProcessDataField
        Me.txtFileName.Text = Me.oServerMailObj.FileName
        ' The chkAttachment pattern forces File as the source. The stored UseFile and
        ' UseProcessData flags are therefore reapplied afterwards to restore the saved source's
        ' enablement.
        Call EnableDisableAttachment(Me.chkAttachment.Checked, "chkAttachment")
        If Me.chkAttachment.Checked = True Then
            Call EnableDisableAttachment(Me.oServerMailObj.UseFile, "optFile")
            Call EnableDisableAttachment(Me.oServerMailObj.UseProcessData, "optProcessData")
        End If
        ' The click handlers are called directly so cmdEditClientScript and ToggleControls are
        ' applied as if the user had picked the mode.
        If Me.oServerMailObj.UseCode Then
            Me.optCode.Checked = True
            Call optCode_Click(Me, EventArgs.Empty)
        Else
            Me.optGUI.Checked = True
            Call optGUI_Click(Me, EventArgs.Empty)
        End If
        ' From here on, the source radios react to changes. ToggleControls then reapplies all
        ' enablement for the final mode.
        Me.bFormLoaded = True
        Call ToggleControls()
    End Function

    ''' <summary>
    ''' Reports valid without any checks and leaves ErrorMessage unchanged. The form's real checks
    ''' are in ValidateForm.
    ''' </summary>
    Public Function IsValid(ByRef ErrorMessage As String) As Boolean Implements SourceCode.K2Utilities.TemplateController.ITemplateItem.IsValid
        Return True
    End Function

    ''' <summary>
    ''' In code mode, every non-label control on both tabs is disabled. In GUI mode, they are all
    ''' re-enabled first, then the recipient, attachment and mail-server rules narrow them back
    ''' down.
    ''' </summary>
    Public Sub ToggleControls()
        If Me.optCode.Checked = True Then
            Dim oControl As Control
            Me.cmdEditClientScript.Enabled = True

            For Each oControl In Me.TabPage1.Controls
                If Not TypeOf (oControl) Is Label Then
                    oControl.Enabled = False
                End If
            Next
            For Each oControl In Me.TabPage2.Controls
                If Not TypeOf (oControl) Is Label Then
                    oControl.Enabled = False
                End If
            Next
        Else
            Dim oControl As Control
            For Each oControl In Me.TabPage1.Controls
                If Not TypeOf (oControl) Is Label Then
                    oControl.Enabled = True
                End If
            Next
            For Each oControl In Me.TabPage2.Controls
                If Not TypeOf (oControl) Is Label Then
                    oControl.Enabled = True
                End If
            Next
            ' The custom address box and its data-field button are editable only while that
            ' recipient option is selected.
            If Me.optEmailAddress.Checked = True Then
                Me.txtEmailAddress.Enabled = True
                Me.cmdEmailAddress.Enabled = True
            Else
                Me.txtEmailAddress.Enabled = False
                Me.cmdEmailAddress.Enabled = False
            End If
            ' The file or process-data choice is taken from the radios' current state, read
            ' before the chkAttachment call resets the source to File. Switching to GUI therefore
            ' keeps the current source.
            Dim bUseFile As Boolean = Me.optFile.Checked
            Dim bUseProcessData As Boolean = Me.optProcessData.Checked
            ' Because chkAttachment resets the source to File, the saved bUseFile and
            ' bUseProcessData are replayed afterwards. For example, with Process Data chosen, the
            ' second call turns the field, temp directory and file name controls back on.
            Call EnableDisableAttachment(Me.chkAttachment.Checked, "chkAttachment")
            If Me.chkAttachment.Checked = True Then
                Call EnableDisableAttachment(bUseFile, "optFile")
                Call EnableDisableAttachment(bUseProcessData, "optProcessData")
            End If

            ' Same rule as chkUseDefaultMailServer_CheckedChanged. Clearing the text means
            ' SaveForm stores a blank MailServer, which PopulateFields reads back as the default.
            If Me.chkUseDefaultMailServer.Checked Then
                Me.txtMailServer.Text = ""
                Me.txtMailServer.Enabled = False
                Me.cmdSMTPServer.Enabled = False
            Else
                Me.txtMailServer.Enabled = True
                Me.cmdSMTPServer.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Always reads False. The setter discards any value it is given.
    ''' </summary>
    Public Property SkipMe() As Boolean Implements SourceCode.K2Utilities.TemplateController.ITemplateItem.SkipMe
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

#End Region

    ''' <summary>
    ''' Applies one of three enablement patterns named by strControlName, which is trimmed first. An
    ''' unknown name changes nothing. Turning the attachment on enables both radios and the
    ''' file-path controls, disables the process-data controls and resets the choice to File.
    ''' Turning it off disables everything. For a source radio, True enables that source's controls
    ''' and disables the other's, and False does the opposite. For example, ("optProcessData", True)
    ''' checks that radio, disables txtAttachmentPath and both path buttons, and enables the field,
    ''' temp directory and file name controls.
    ''' </summary>
    Private Sub EnableDisableAttachment(ByVal bAction As Boolean, ByVal strControlName As String)
        Select Case strControlName.Trim
            Case "chkAttachment"
                If bAction = True Then
                    Me.optProcessData.Enabled = bAction
                    Me.optFile.Enabled = bAction
                    Me.txtAttachmentPath.Enabled = bAction
                    Me.cmdAttachmentPath.Enabled = bAction
                    Me.cmdAttachmentPathDF.Enabled = bAction
                    Me.txtFileName.Enabled = Not bAction
                    Me.txtProcessDataField.Enabled = Not bAction
                    Me.txtTempDirectory.Enabled = Not bAction
                    Me.cmdBrowseTempDir.Enabled = Not bAction
                    Me.cmdTempDirectory.Enabled = Not bAction
                    Me.cmdProcDataField.Enabled = Not bAction
                    Me.cmdFileName.Enabled = Not bAction
                    ' Once bFormLoaded is True, these assignments can raise the radios'
                    ' CheckedChanged handlers. Both resolve to the same File pattern set just
                    ' above, so the result is unchanged.
                    Me.optFile.Checked = bAction
                    Me.optProcessData.Checked = False
                Else
                    Me.optFile.Enabled = bAction
                    Me.optProcessData.Enabled = bAction
                    Me.txtAttachmentPath.Enabled = bAction
                    Me.cmdAttachmentPath.Enabled = bAction
                    Me.cmdAttachmentPathDF.Enabled = bAction
                    Me.txtFileName.Enabled = bAction
                    Me.cmdFileName.Enabled = bAction


                    Me.txtProcessDataField.Enabled = bAction
                    Me.txtTempDirectory.Enabled = bAction
                    ' Unlike the neighbouring controls, this button is set to a fixed False rather
                    ' than bAction.
                    Me.cmdTempDirectory.Enabled = False
                    Me.cmdBrowseTempDir.Enabled = bAction
                    Me.cmdProcDataField.Enabled = bAction
                End If
            Case "optFile"
                ' Setting Checked may raise this radio's CheckedChanged handler again with the
                ' same value, which only reapplies identical states.
                Me.optFile.Checked = bAction
                Me.txtAttachmentPath.Enabled = bAction
                Me.cmdAttachmentPath.Enabled = bAction
                Me.cmdAttachmentPathDF.Enabled = bAction
                Me.txtFileName.Enabled = Not bAction
                Me.cmdFileName.Enabled = Not bAction

                Me.txtProcessDataField.Enabled = Not bAction
                Me.txtTempDirectory.Enabled = Not bAction
                Me.cmdTempDirectory.Enabled = Not bAction
                Me.cmdBrowseTempDir.Enabled = Not bAction
                Me.cmdProcDataField.Enabled = Not bAction
            Case "optProcessData"
                Me.optProcessData.Checked = bAction
                Me.txtAttachmentPath.Enabled = Not bAction
                Me.cmdAttachmentPath.Enabled = Not bAction
                Me.cmdAttachmentPathDF.Enabled = Not bAction
                Me.txtFileName.Enabled = bAction
                Me.cmdFileName.Enabled = bAction
                Me.txtProcessDataField.Enabled = bAction
                Me.txtTempDirectory.Enabled = bAction
                Me.cmdTempDirectory.Enabled = bAction
                Me.cmdBrowseTempDir.Enabled = bAction
                Me.cmdProcDataField.Enabled = bAction
        End Select
    End Sub

    ''' <summary>
    ''' Runs whenever the box changes, including the assignment in PopulateFields. It resets the
    ''' source to File.
    ''' </summary>
    Private Sub chkAttachment_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAttachment.CheckedChanged
        Call EnableDisableAttachment(Me.chkAttachment.Checked, "chkAttachment")
    End Sub

    ''' <summary>
    ''' The path is replaced only when the dialog returns OK. The filter allows any file type.
    ''' </summary>
    Public Sub cmdAttachmentPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAttachmentPath.Click
        Me.OpenFileDialog.Filter = "All Files (*.*)|*.*"
        If Me.OpenFileDialog.ShowDialog() = DialogResult.OK Then
            If IsNothing(Me.OpenFileDialog.FileName) = False Then
                Me.txtAttachmentPath.Text = Me.OpenFileDialog.FileName
            End If
        End If
    End Sub

    Public Sub cmdProcDataField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProcDataField.Click
        Me.SetDataFieldInControl(Me.txtProcessDataField)
    End Sub

    Public Sub cmdBrowseTempDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseTempDir.Click
        Dim oBrowseFolder As New SourceCode.K2Utilities.API.BrowseForFolder
        Dim strFileName As String
        Dim strPath As String = Nothing

        ' The browse starts from the current temp directory text. A result that is Nothing or
        ' empty leaves strPath as Nothing, and Len of Nothing is 0, so the box keeps its old text.
        strFileName = oBrowseFolder.BrowseForFolder(Me.Handle.ToInt32, Me.txtTempDirectory.Text)
        If strFileName IsNot Nothing Then
            If strFileName.Length > 0 Then
                strPath = strFileName
            End If
        End If
        oBrowseFolder = Nothing
        If Microsoft.VisualBasic.Len(strPath) > 0 Then
            txtTempDirectory.Text = strPath
        End If
    End Sub

    Private Sub optFile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optFile.CheckedChanged
        ' Ignored until PopulateFields finishes, so loading stored values can't trigger partial
        ' re-enablement.
        If Me.bFormLoaded = True Then Call EnableDisableAttachment(Me.optFile.Checked, "optFile")
    End Sub

    Private Sub optProcessData_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optProcessData.CheckedChanged
        If Me.bFormLoaded = True Then Call EnableDisableAttachment(Me.optProcessData.Checked, "optProcessData")
    End Sub

    ''' <summary>
    ''' Choosing the destination user or the originator clears and locks the custom address, so
    ''' SaveForm stores an empty EmailAddress for those choices.
    ''' </summary>
    Private Sub optDestUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDestUser.Click
        If Me.optDestUser.Checked Then
            Me.txtEmailAddress.Enabled = False
            Me.txtEmailAddress.Text = ""
            Me.cmdEmailAddress.Enabled = False
        End If
    End Sub

    Private Sub optEmailAddress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optEmailAddress.Click
        If Me.optEmailAddress.Checked Then
            Me.cmdEmailAddress.Enabled = True
            Me.txtEmailAddress.Enabled = True
        End If
    End Sub

    Private Sub optOriginator_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optOriginator.Click
        If Me.optOriginator.Checked Then
            Me.txtEmailAddress.Enabled = False
            Me.txtEmailAddress.Text = ""
            Me.cmdEmailAddress.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the mail-server branch of ToggleControls. Checking the box clears the server text so
    ''' it is saved blank.
    ''' </summary>
    Private Sub chkUseDefaultMailServer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseDefaultMailServer.CheckedChanged
        If Me.chkUseDefaultMailServer.Checked Then
            Me.txtMailServer.Text = ""
            Me.txtMailServer.Enabled = False
            Me.cmdSMTPServer.Enabled = False
        Else
            Me.txtMailServer.Enabled = True
            Me.cmdSMTPServer.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' This handler and optGUI_Click behave the same. Both set the script button from optCode's
    ''' state and then rerun ToggleControls.
    ''' </summary>
    Private Sub optCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCode.Click
        If Me.optCode.Checked = True Then
            Me.cmdEditClientScript.Enabled = True
        Else
            Me.cmdEditClientScript.Enabled = False
        End If
        Call ToggleControls()
    End Sub
    Private Sub optGUI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optGUI.Click
        If Me.optCode.Checked = True Then
            Me.cmdEditClientScript.Enabled = True
        Else
            Me.cmdEditClientScript.Enabled = False
        End If
        Call ToggleControls()
    End Sub
    ''' <summary>
    ''' Checks run in a fixed order, and the first failure shows its message and returns False.
    ''' Subject and body are optional.
    ''' </summary>
    Public Function ValidateForm() As Boolean
        Dim strMessage As String = ""
        ' Only the From check and the file name check move focus to the failing box. The
        ' attachment path, process field and temp directory failures just show the message.
        If Me.txtFrom.Text.Trim().Length = 0 Then
            strMessage = "Please enter the From Address"
            MsgBox(strMessage, MsgBoxStyle.Information, "K2.net Studio")
            txtFrom.Focus()
            Return False
        End If
        If SourceCode.K2Utilities.GeneralMod.K2FieldDoesContainSpaces(Me.txtFrom.Text.Trim()) Then
            strMessage = "The ""From"" field may not contain any spaces"
            MsgBox(strMessage, MsgBoxStyle.Information, "K2.net Studio")
            txtFrom.Focus()
            Return False
        End If

        ' A blank address blocks saving only when the custom-address option is chosen.
        ' Destination-user and originator modes skip this check.
        If Me.txtEmailAddress.Text.Trim().Length = 0 And Me.optEmailAddress.Checked = True Then
            strMessage = "Please enter the Email Address"
            MsgBox(strMessage, MsgBoxStyle.Information, "K2.net Studio")
            txtEmailAddress.Focus()
            Return False
        End If

        If Me.chkUseDefaultMailServer.Checked = False Then
            If Me.txtMailServer.Text.Trim().Length = 0 Then
                strMessage = "Please enter the SMTP Server"
                MsgBox(strMessage, MsgBoxStyle.Information, "K2.net Studio")
                txtMailServer.Focus()
                Return False
            End If
        End If

        If Me.chkAttachment.Checked Then
            ' A source is checked only while its radio is both checked and enabled. Its required
            ' boxes are then tested in order: attachment path for File, and process field, temp
            ' directory and file name for Process Data.
            If Me.optFile.Checked And Me.optFile.Enabled Then
                If Me.txtAttachmentPath.Text.Length = 0 Then
                    strMessage = "Please select the Attachment File"
                    MsgBox(strMessage, MsgBoxStyle.Information, "K2.net Studio")
                    Return False
                End If
            End If
            If Me.optProcessData.Checked And Me.optProcessData.Enabled Then
                If Me.txtProcessDataField.Text.Length = 0 Then
                    strMessage = "Please select the Process Field"
                    MsgBox(strMessage, MsgBoxStyle.Information, "K2.net Studio")
                    Return False
                End If
                If Me.txtTempDirectory.Text.Length = 0 Then
                    strMessage = "Please select the Temp Directory"
                    MsgBox(strMessage, MsgBoxStyle.Information, "K2.net Studio")
                    Return False
                End If
                If Me.txtFileName.Text.Length = 0 Then
                    strMessage = "Please Enter the File Name"
                    MsgBox(strMessage, MsgBoxStyle.Information, "K2.net Studio")
                    txtFileName.Focus()
                    Return False
                End If
            End If
        End If
        Return True
    End Function

    Private Sub cmdGenCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenCode.Click
        ' The user confirms first, then the form is validated. Only when both pass is the form
        ' saved and oK2CodeItem.Code overwritten with code generated for the parent project.
        ' Cancelling or a validation failure leaves the existing code untouched.
        If MsgBox("All the previously generated code will be erased, do you want to continue ?", MsgBoxStyle.OkCancel, "K2.net Studio") = MsgBoxResult.Ok Then
            If ValidateForm() Then
                Call SaveForm()
                oK2CodeItem.Code = oServerMailObj.GenerateCode(oK2CodeItem.Parent.Project)
            End If
        End If
    End Sub

    Public Sub SaveForm()
        ' Copies the control values without validating them. Text values are trimmed.
        Me.oServerMailObj.FromAddress = Me.txtFrom.Text.Trim
        Me.oServerMailObj.EmailAddress = Me.txtEmailAddress.Text.Trim
        Me.oServerMailObj.Subject = Me.txtSubject.Text.Trim
        Me.oServerMailObj.Body = Me.txtBody.Text.Trim
        ' With the attachment off, the path, folder, field and file name are stored blank. The
        ' source radio flags are still saved as they stand.
        If Me.chkAttachment.Checked Then
            Me.oServerMailObj.Attachment = Me.chkAttachment.Checked
            Me.oServerMailObj.AttachmentPath = Me.txtAttachmentPath.Text.Trim
            Me.oServerMailObj.TempDirectory = Me.txtTempDirectory.Text.Trim
            Me.oServerMailObj.UseFile = Me.optFile.Checked
            Me.oServerMailObj.UseProcessData = Me.optProcessData.Checked
            Me.oServerMailObj.ProcessDataField = Me.txtProcessDataField.Text.Trim
            Me.oServerMailObj.FileName = Me.txtFileName.Text.Trim
        Else
            Me.oServerMailObj.Attachment = Me.chkAttachment.Checked
            Me.oServerMailObj.AttachmentPath = ""
            Me.oServerMailObj.TempDirectory = ""
            Me.oServerMailObj.UseFile = Me.optFile.Checked
            Me.oServerMailObj.UseProcessData = Me.optProcessData.Checked
            Me.oServerMailObj.ProcessDataField = ""
            Me.oServerMailObj.FileName = ""
        End If
        Me.oServerMailObj.UseDestination = Me.optDestUser.Checked
        Me.oServerMailObj.UseOriginator = Me.optOriginator.Checked
        Me.oServerMailObj.UseDefaultMailServer = Me.chkUseDefaultMailServer.Checked
        ' Saved as displayed text. Because the default-server handlers clear this box, a checked
        ' default round-trips through PopulateFields as a blank MailServer.
        Me.oServerMailObj.MailServer = Me.txtMailServer.Text.Trim
        Me.oServerMailObj.UseCode = Me.optCode.Checked
    End Sub

    Private Sub cmdEditClientScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditClientScript.Click
        Try
            ' Opens the code window before saving and closing the host page. For escalation mail,
            ' an Esc keystroke is then sent to the active window. Any exception is shown in a
            ' message box and skips the remaining steps.
            oK2CodeItem.OpenCodeWindow()
            oParent.Save()
            oParent.Close()
            If Me.oServerMailObj.EscalationMail Then
                SendKeys.Send("{ESC}")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")

        End Try
    End Sub


    Private Sub ServerMailCodeItem_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The escalation template is recognised by comparing its full type name as a string, so
        ' only that exact type retitles the page.
        If oK2CodeItem.PropertyTemplate.Type.ToString = "SourceCode.K2StudioPropertyTemplates.EscalationMail" Then
            lblTitle.Text = "Server Mail Escalation Action"
        End If
    End Sub

    Private Sub cmdFrom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFrom.Click
        ' Each data-field button routes its own text box to SetDataFieldInControl.
        SetDataFieldInControl(txtFrom)
    End Sub

    Private Sub cmdEmailAddress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEmailAddress.Click
        SetDataFieldInControl(txtEmailAddress)
    End Sub

    Private Sub cmdSubject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSubject.Click
        SetDataFieldInControl(txtSubject)
    End Sub

    Private Sub cmdBody_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBody.Click
        SetDataFieldInControl(txtBody)
    End Sub

    Private Sub cmdSMTPServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSMTPServer.Click
        SetDataFieldInControl(txtMailServer)
    End Sub

    Private Sub cmdAttachmentPathDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAttachmentPathDF.Click
        SetDataFieldInControl(txtAttachmentPath)
    End Sub

    Private Sub cmdTempDirectory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTempDirectory.Click
        SetDataFieldInControl(txtTempDirectory)
    End Sub

    Private Sub cmdFileName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFileName.Click
        SetDataFieldInControl(txtFileName)
    End Sub

    
    Public Sub SetDataFieldInControl(ByVal oControl As TextBox)
        ' For the escalation template, the browser is opened on the process of the mail object's
        ' activity. Otherwise, it is opened on that activity itself.
        If oK2CodeItem.PropertyTemplate.Type.ToString = "SourceCode.K2StudioPropertyTemplates.EscalationMail" Then
            Dim oPD As New SourceCode.K2Utilities.DataBrowser(oServerMailObj.oActivity.Process)
            oPD.ShowOriginator = True
            If oPD.ShowDialog() = DialogResult.OK Then
                ' The chosen field goes into the text box only when the dialog returns OK. The
                ' browser is disposed either way.
                SourceCode.K2Utilities.GeneralMod.SetDataInControl(oPD.oReturnDataField, oControl)
            End If
            oPD.Dispose()
            Exit Sub
        End If

        Dim oPD2 As New SourceCode.K2Utilities.DataBrowser(oServerMailObj.oActivity)
        oPD2.ShowOriginator = True
        If oPD2.ShowDialog() = DialogResult.OK Then
            ' Same as the escalation branch, but browsing the activity's data. ShowOriginator is
            ' set on both paths.
            SourceCode.K2Utilities.GeneralMod.SetDataInControl(oPD2.oReturnDataField, oControl)
        End If
        oPD2.Dispose()

    End Sub
End Class
