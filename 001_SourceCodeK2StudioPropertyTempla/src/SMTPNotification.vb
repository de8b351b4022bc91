' Edits the SMTP notification settings held in oClientEventObject.SMTPNotificationObject through a
' dialog. The caller sets the public fields and calls InitializeForm, which copies each stored
' value into its control. The OK button then runs ValidateData and SaveNotification before closing
' with DialogResult.OK. Text values are stored XML-name-encoded: loading decodes them with
' XmlConvert.DecodeName and saving encodes them with XmlConvert.EncodeLocalName.
' EnableDisableAttachment decides which attachment controls are usable, and the browse buttons
' open a DataBrowser on the event's activity to write a chosen field into the matching box.
Imports System.Xml
Imports SourceCode.K2Utilities

Public Class SMTPNotification

    'K2.net 2003
    Public oK2Event As K2Studio.Event
    Public oK2CodeItem As K2Studio.CodeItem
    'K2.net 2003

    Private oXMLDoc As New XmlDocument
    Private oNode As XmlNode
    Private oActivity As K2Studio.Activity
    ''' <summary>
    ''' Records the text box that most recently received focus; each Enter handler below overwrites
    ''' it.
    ''' </summary>
    Private cControl As TextBox

    ''' <summary>
    ''' The settings object that InitializeForm reads and SaveNotification writes; it must be
    ''' assigned before either runs.
    ''' </summary>
    Public oClientEventObject As ClientEventObject
    ''' <summary>
    ''' Set by the caller; when True, cmdBody_Click offers a "Web Page URL" entry in the data
    ''' browser, and MobileURLSelected likewise adds "Mobile URL".
    ''' </summary>
    Public WebURLSelected As Boolean = False
    Public MobileURLSelected As Boolean = False


    ''' <summary>
    ''' Copies each stored setting into its control, decoding text so a stored "Order_x0020_shipped"
    ''' shows as "Order shipped". An exception inside the Try block is shown in a message box, and
    ''' the fields after the failing one stay unloaded.
    ''' </summary>
    Public Function InitializeForm()
        ' Copies of the loaded source choice, needed because EnableDisableAttachment forces
        ' optFile on and optProcessData off when attachments are on, so the saved choice must be
        ' put back afterwards.
        Dim blnUseFile As Boolean = False
        Dim blnUseProcessData As Boolean = False

        oActivity = oK2Event.Activity

        Try

            txtFrom.Text = System.Xml.XmlConvert.DecodeName(oClientEventObject.SMTPNotificationObject.FromAddress)

            ' The two recipient options react only to Click, which setting Checked in code does
            ' not raise, so enablement of the email box is set here by hand; when neither stored
            ' flag is True the destination user becomes the default.
            optDestUser.Checked = oClientEventObject.SMTPNotificationObject.UseDestination

            optEmailAddress.Checked = oClientEventObject.SMTPNotificationObject.UseEmail
            If optDestUser.Checked = False And optEmailAddress.Checked = False Then
                optDestUser.Checked = True
                txtEmailAddress.Enabled = False
                cmdEmailAddress.Enabled = False
            ElseIf optDestUser.Checked = True Then
                txtEmailAddress.Enabled = False
                cmdEmailAddress.Enabled = False
            ElseIf optEmailAddress.Checked = True Then
                txtEmailAddress.Enabled = True
                cmdEmailAddress.Enabled = True
            End If

            txtEmailAddress.Text = System.Xml.XmlConvert.DecodeName(oClientEventObject.SMTPNotificationObject.EmailAddress)

            txtSubject.Text = System.Xml.XmlConvert.DecodeName(oClientEventObject.SMTPNotificationObject.Subject)

            txtBody.Text = System.Xml.XmlConvert.DecodeName(oClientEventObject.SMTPNotificationObject.Body)

            chkAttachment.Checked = oClientEventObject.SMTPNotificationObject.Attachment

            optFile.Checked = oClientEventObject.SMTPNotificationObject.UseFile
            blnUseFile = oClientEventObject.SMTPNotificationObject.UseFile

            txtAttachmentPath.Text = System.Xml.XmlConvert.DecodeName(oClientEventObject.SMTPNotificationObject.AttachmentPath)

            optProcessData.Checked = oClientEventObject.SMTPNotificationObject.UseProcessData
            blnUseProcessData = oClientEventObject.SMTPNotificationObject.UseProcessData

            txtProcessDataField.Text = System.Xml.XmlConvert.DecodeName(oClientEventObject.SMTPNotificationObject.ProcessDataField)

            txtTempDirectory.Text = System.Xml.XmlConvert.DecodeName(oClientEventObject.SMTPNotificationObject.TempDirectory)

            txtFileName.Text = System.Xml.XmlConvert.DecodeName(oClientEventObject.SMTPNotificationObject.FileName)

            ' Changing this box raises chkUseDefaultMailServer_CheckedChanged, which clears and
            ' disables the server box; the server text is loaded only in the next step, so a
            ' stored name still appears even when the default server is chosen.
            chkUseDefaultMailServer.Checked = oClientEventObject.SMTPNotificationObject.UseDefaultMailServer

            txtMailServer.Text = System.Xml.XmlConvert.DecodeName(oClientEventObject.SMTPNotificationObject.MailServer)

            ' Setting chkAttachment.Checked above does not raise its Click handler, so the
            ' attachment rules are applied explicitly here.
            EnableDisableAttachment(chkAttachment.Checked, "chkAttachment")

            ' Restores the stored file or process-data choice that the call above overwrote; with
            ' attachments off the options keep their loaded state but stay disabled.
            If chkAttachment.Checked = True Then
                optFile.Checked = blnUseFile
                optProcessData.Checked = blnUseProcessData
            End If

        Catch oErr As Exception
            MsgBox(oErr.Message, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "K2.net Studio")
            Exit Function

        End Try

    End Function

    ''' <summary>
    ''' Writes every control back into SMTPNotificationObject, encoding text so characters not
    ''' allowed in an XML name become escapes; for example a space becomes "_x0020_". From, email
    ''' address, subject, body and mail server are trimmed first, while the attachment path, process
    ''' field, temp directory and file name are stored as typed. Returns False if an assignment
    ''' throws, with earlier fields already written.
    ''' </summary>
    Private Function SaveNotification() As Boolean

        Try

            oClientEventObject.SMTPNotificationObject.FromAddress = System.Xml.XmlConvert.EncodeLocalName(txtFrom.Text.Trim)

            oClientEventObject.SMTPNotificationObject.UseDestination = optDestUser.Checked
            oClientEventObject.SMTPNotificationObject.UseEmail = optEmailAddress.Checked

            oClientEventObject.SMTPNotificationObject.EmailAddress = System.Xml.XmlConvert.EncodeLocalName(txtEmailAddress.Text.Trim)

            oClientEventObject.SMTPNotificationObject.Subject = System.Xml.XmlConvert.EncodeLocalName(txtSubject.Text.Trim)

            oClientEventObject.SMTPNotificationObject.Body = System.Xml.XmlConvert.EncodeLocalName(txtBody.Text.Trim)

            oClientEventObject.SMTPNotificationObject.Attachment = chkAttachment.Checked

            oClientEventObject.SMTPNotificationObject.UseFile = optFile.Checked

            oClientEventObject.SMTPNotificationObject.AttachmentPath = System.Xml.XmlConvert.EncodeLocalName(txtAttachmentPath.Text)

            oClientEventObject.SMTPNotificationObject.UseProcessData = optProcessData.Checked

            oClientEventObject.SMTPNotificationObject.ProcessDataField = System.Xml.XmlConvert.EncodeLocalName(txtProcessDataField.Text)

            oClientEventObject.SMTPNotificationObject.TempDirectory = System.Xml.XmlConvert.EncodeLocalName(txtTempDirectory.Text)

            oClientEventObject.SMTPNotificationObject.FileName = System.Xml.XmlConvert.EncodeLocalName(txtFileName.Text)

            ' Converts the Boolean to "True" or "False" and back, which yields the same value as
            ' Checked.
            oClientEventObject.SMTPNotificationObject.UseDefaultMailServer = CBool(chkUseDefaultMailServer.Checked.ToString)

            oClientEventObject.SMTPNotificationObject.MailServer = System.Xml.XmlConvert.EncodeLocalName(txtMailServer.Text.Trim)


            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Closes without calling SaveNotification, so the settings object keeps its previous values.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks the fields in a fixed order and stops at the first problem, showing a message and,
    ''' for most checks, focusing the offending box. Branches that use Exit Function return the
    ''' default Boolean False, the same as Return False, because no value is ever assigned to the
    ''' function name. The file and process-data checks apply only while the matching option is
    ''' enabled, that is while attachments are on.
    ''' </summary>
    Private Function ValidateData() As Boolean
        Dim Valid As Boolean = False

        If txtFrom.Text.Trim.Length = 0 Then
            MsgBox("Please enter the From Address", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "K2.net Studio")
            txtFrom.Focus()
            Exit Function
        ElseIf K2FieldDoesContainSpaces(txtFrom.Text.Trim) = True Then
            MsgBox("The ""From"" field may not contain any spaces", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "K2.net Studio")
            txtFrom.Focus()
            Return False
        ElseIf optEmailAddress.Checked = True AndAlso _
            txtEmailAddress.Text.Trim.Length = 0 Then
            ' Reached only when the email option is selected and its box is empty after trimming.
            MsgBox("Please enter the Email Address", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "K2.net Studio")
            txtEmailAddress.Focus()
            Exit Function
        ElseIf chkUseDefaultMailServer.Checked = False AndAlso _
            txtMailServer.Text.Trim.Length = 0 Then
            ' Reached only when the default server is not used and no server name was entered.
            MsgBox("Please enter the SMTP Server", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "K2.net Studio")
            txtMailServer.Focus()
            Return False
        ElseIf optFile.Checked = True And _
            optFile.Enabled = True AndAlso _
            txtAttachmentPath.Text.Length = 0 Then
            ' And and AndAlso share one precedence level and group left to right, so the test
            ' reads as (checked And enabled) AndAlso empty; the length is untrimmed, so a path of
            ' only spaces passes.
            MsgBox("Please select the Attachment File", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "K2.net Studio")
            Exit Function
        ElseIf optProcessData.Checked = True And _
            optProcessData.Enabled = True AndAlso _
            txtProcessDataField.Text.Length = 0 Then
            ' The process-data option needs three values, checked in turn: field, temp directory,
            ' then file name; an empty field with a filled directory reports the field first.
            MsgBox("Please select the Process Field", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "K2.net Studio")
            Exit Function
        ElseIf optProcessData.Checked = True And _
           optProcessData.Enabled = True AndAlso _
           txtTempDirectory.Text.Length = 0 Then
            MsgBox("Please select the Temp Directory", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "K2.net Studio")
            Exit Function
        ElseIf optProcessData.Checked = True And _
            optProcessData.Enabled = True AndAlso _
            txtFileName.Text.Length = 0 Then
            MsgBox("Please Enter the File Name", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "K2.net Studio")
            txtFileName.Focus()
            Exit Function


        Else
            Valid = True
        End If

        Return Valid

    End Function

    ''' <summary>
    ''' Saves only after validation passes, and closes with OK only if the save succeeded; a failed
    ''' save shows no message and leaves the dialog open.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        If Me.ValidateData = True Then
            If Me.SaveNotification = True Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Each Enter handler stores its own box in cControl.
    ''' </summary>
    Private Sub txtFrom_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFrom.Enter
        cControl = txtFrom
    End Sub

    Private Sub txtEmailAddress_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEmailAddress.Enter
        cControl = txtEmailAddress
    End Sub

    Private Sub txtSubject_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSubject.Enter
        cControl = txtSubject
    End Sub

    Private Sub txtBody_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBody.Enter
        ' Clearing AcceptButton keeps the Enter key in the body from pressing OK; txtBody_Leave
        ' restores cmdOK.
        Me.AcceptButton = Nothing
        cControl = txtBody
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only if attached with AddHandler; the same holds for the
    ''' temp directory and attachment path Enter handlers.
    ''' </summary>
    Private Sub txtFileName_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        cControl = txtFileName
    End Sub

    ''' <summary>
    ''' Lets the user pick any file; a cancelled dialog leaves the current path unchanged.
    ''' </summary>
    Private Sub cmdAttachmentPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAttachmentPath.Click

        Me.OpenFileDialog.Filter = "All Files (*.*)|*.*"

        If Me.OpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            If IsNothing(Me.OpenFileDialog.FileName) = False Then
                txtAttachmentPath.Text = Me.OpenFileDialog.FileName
            End If
        End If

    End Sub

    Private Sub cmdBrowseTempDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseTempDir.Click

        ' API.BrowseForFolder receives the form's window handle as an Int32 along with the current
        ' temp directory text.
        Dim oBrowse As New API.BrowseForFolder
        Dim sPath As String
        Dim sReturn As String

        sReturn = oBrowse.BrowseForFolder(Me.Handle.ToInt32, txtTempDirectory.Text)

        ' sPath stays Nothing when the browse returns Nothing or an empty string, and Len(Nothing)
        ' is 0, so the text box then keeps its value.
        If sReturn IsNot Nothing AndAlso sReturn.Length > 0 Then
            sPath = sReturn
        End If
        oBrowse = Nothing

        If Len(sPath) > 0 Then
            'Set the TextBox to contain the Path Information
            txtTempDirectory.Text = sPath
        End If

    End Sub

    ''' <summary>
    ''' Applies the enable rules for the attachment controls, picked by the name of the control
    ''' whose change caused the call; an unmatched name does nothing. The file set is the attachment
    ''' path box with its two buttons, and the process-data set is the field, temp directory and
    ''' file name boxes with their buttons.
    ''' </summary>
    Private Sub EnableDisableAttachment(ByVal bAction As Boolean, ByVal strControlName As String)

        Select Case strControlName.Trim
            Case "chkAttachment"

                ' Turning attachments on enables both options and the file set, disables the
                ' process-data set and selects the file option, so each check starts on the file
                ' option; turning them off disables everything.
                If bAction = True Then
                    optProcessData.Enabled = bAction
                    optFile.Enabled = bAction
                    txtAttachmentPath.Enabled = bAction
                    cmdAttachmentPath.Enabled = bAction
                    cmdAttachmentPathDF.Enabled = bAction
                    txtFileName.Enabled = Not (bAction)
                    txtProcessDataField.Enabled = Not (bAction)
                    txtTempDirectory.Enabled = Not (bAction)
                    cmdBrowseTempDir.Enabled = Not (bAction)
                    cmdTempDirectory.Enabled = Not (bAction)
                    cmdProcDataField.Enabled = Not (bAction)
                    cmdFileName.Enabled = Not (bAction)

                    ' Changing these options raises their CheckedChanged handlers, which call back
                    ' into this method with the optFile or optProcessData case.
                    optFile.Checked = bAction
                    optProcessData.Checked = False

                Else
                    optFile.Enabled = bAction
                    optProcessData.Enabled = bAction
                    txtAttachmentPath.Enabled = bAction
                    cmdAttachmentPath.Enabled = bAction
                    cmdAttachmentPathDF.Enabled = bAction
                    txtFileName.Enabled = bAction
                    cmdFileName.Enabled = bAction
                    txtProcessDataField.Enabled = bAction
                    txtTempDirectory.Enabled = bAction
                    cmdTempDirectory.Enabled = False
                    cmdBrowseTempDir.Enabled = bAction
                    cmdProcDataField.Enabled = bAction

                End If

            ' The option handlers pass chkAttachment.Checked rather than the option's own state.
            ' While attachments are on, this case enables the file set and disables the
            ' process-data set whenever optFile changes in either direction; while they are off it
            ' does the reverse.
            Case "optFile"

                txtAttachmentPath.Enabled = bAction
                cmdAttachmentPath.Enabled = bAction
                cmdAttachmentPathDF.Enabled = bAction

                txtFileName.Enabled = Not (bAction)
                cmdFileName.Enabled = Not (bAction)
                txtProcessDataField.Enabled = Not (bAction)
                txtTempDirectory.Enabled = Not (bAction)
                cmdTempDirectory.Enabled = Not (bAction)
                cmdBrowseTempDir.Enabled = Not (bAction)
                cmdProcDataField.Enabled = Not (bAction)

                If bAction = True Then
                End If

            ' Mirrors the optFile case for the process-data set, so the enabled set follows
            ' whichever of the two CheckedChanged handlers ran last.
            Case "optProcessData"

                txtAttachmentPath.Enabled = Not (bAction)
                cmdAttachmentPath.Enabled = Not (bAction)
                cmdAttachmentPathDF.Enabled = Not (bAction)

                txtFileName.Enabled = bAction
                cmdFileName.Enabled = bAction
                txtProcessDataField.Enabled = bAction
                txtTempDirectory.Enabled = bAction
                cmdTempDirectory.Enabled = bAction
                cmdBrowseTempDir.Enabled = bAction
                cmdProcDataField.Enabled = bAction

        End Select

    End Sub

    ''' <summary>
    ''' Click fires only for user clicks, which is why InitializeForm calls EnableDisableAttachment
    ''' directly.
    ''' </summary>
    Private Sub chkAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAttachment.Click
        EnableDisableAttachment(chkAttachment.Checked, "chkAttachment")
    End Sub

    Private Sub cmdProcDataField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProcDataField.Click
        ' Lets the user pick a process field from the activity's data and writes it into the box
        ' on OK; the browser is disposed once closed.
        Dim frmDataBrowser As New K2Utilities.DataBrowser(oActivity)
        frmDataBrowser.ShowOriginator = True
        If frmDataBrowser.ShowDialog = Windows.Forms.DialogResult.OK Then
            GeneralMod.SetDataInControl(frmDataBrowser.oReturnDataField, txtProcessDataField)
        End If
        frmDataBrowser.Dispose()

    End Sub

    Private Sub txtBody_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBody.Leave
        Me.AcceptButton = Me.cmdOK
    End Sub

    Private Sub optFile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optFile.CheckedChanged
        EnableDisableAttachment(chkAttachment.Checked, "optFile")
    End Sub

    Private Sub optProcessData_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optProcessData.CheckedChanged
        EnableDisableAttachment(chkAttachment.Checked, "optProcessData")
    End Sub

    ''' <summary>
    ''' These Click handlers react only to user clicks; InitializeForm applies the same enablement
    ''' itself when loading.
    ''' </summary>
    Private Sub optDestUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDestUser.Click

        If optDestUser.Checked = True Then

            txtEmailAddress.Enabled = False
            cmdEmailAddress.Enabled = False

        End If

    End Sub

    Private Sub optEmailAddress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optEmailAddress.Click

        If optEmailAddress.Checked = True Then
            txtEmailAddress.Enabled = True
            cmdEmailAddress.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Checking the box clears the server name, so SaveNotification then stores an empty
    ''' MailServer; unchecking re-enables the box without restoring the old text.
    ''' </summary>
    Private Sub chkUseDefaultMailServer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseDefaultMailServer.CheckedChanged

        If chkUseDefaultMailServer.Checked = True Then
            txtMailServer.Text = ""
            txtMailServer.Enabled = False
            cmdSMTPServer.Enabled = False
        Else
            txtMailServer.Enabled = True
            cmdSMTPServer.Enabled = True
        End If

    End Sub

    Private Sub txtMailServer_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMailServer.Enter
        cControl = txtMailServer
    End Sub

    Private Sub txtTempDirectory_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        cControl = txtTempDirectory
    End Sub

    Private Sub txtAttachmentPath_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        cControl = txtAttachmentPath
    End Sub

    ''' <summary>
    ''' Each browse button below follows one pattern: it opens a DataBrowser on the activity with
    ''' the originator listed, and on OK lets GeneralMod.SetDataInControl write the chosen field
    ''' into the paired text box. Errors are shown in a message box.
    ''' </summary>
    Private Sub cmdFrom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFrom.Click
        Try

            Dim oDataBrowser As New K2Utilities.DataBrowser(oActivity) 'K2.net 2003
            oDataBrowser.ShowOriginator = True

            If oDataBrowser.ShowDialog = Windows.Forms.DialogResult.OK Then
                GeneralMod.SetDataInControl(oDataBrowser.oReturnDataField, txtFrom) 'K2.net 2003

            End If
            oDataBrowser.Dispose()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "K2.net Studio")
        End Try
    End Sub

    Private Sub cmdEmailAddress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEmailAddress.Click
        Try

            Dim oDataBrowser As New K2Utilities.DataBrowser(oActivity) 'K2.net 2003
            oDataBrowser.ShowOriginator = True

            If oDataBrowser.ShowDialog = Windows.Forms.DialogResult.OK Then
                GeneralMod.SetDataInControl(oDataBrowser.oReturnDataField, txtEmailAddress) 'K2.net 2003

            End If
            oDataBrowser.Dispose()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "K2.net Studio")
        End Try
    End Sub

    Private Sub cmdSubject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSubject.Click
        Try

            Dim oDataBrowser As New K2Utilities.DataBrowser(oActivity) 'K2.net 2003
            oDataBrowser.ShowOriginator = True

            If oDataBrowser.ShowDialog = Windows.Forms.DialogResult.OK Then
                GeneralMod.SetDataInControl(oDataBrowser.oReturnDataField, txtSubject) 'K2.net 2003

            End If
            oDataBrowser.Dispose()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "K2.net Studio")
        End Try
    End Sub

    Private Sub cmdBody_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBody.Click


        Try

            Dim oDataBrowser As New K2Utilities.DataBrowser(oActivity) 'K2.net 2003
            oDataBrowser.ShowOriginator = True

            ' Which URL entries are offered depends on the flags the caller set; both can be added
            ' to the same browser.
            If WebURLSelected = True Then
                oDataBrowser.ShowClientEventURL = True
                oDataBrowser.ClientEventURLString.Add("Web Page URL")
            End If

            If MobileURLSelected = True Then
                oDataBrowser.ShowClientEventURL = True
                oDataBrowser.ClientEventURLString.Add("Mobile URL")
            End If

            If oDataBrowser.ShowDialog = Windows.Forms.DialogResult.OK Then
                GeneralMod.SetDataInControl(oDataBrowser.oReturnDataField, txtBody) 'K2.net 2003
            End If
            oDataBrowser.Dispose()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "K2.net Studio")
        End Try

    End Sub

    Private Sub cmdSMTPServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSMTPServer.Click
        Try

            Dim oDataBrowser As New K2Utilities.DataBrowser(oActivity) 'K2.net 2003
            oDataBrowser.ShowOriginator = True

            If oDataBrowser.ShowDialog = Windows.Forms.DialogResult.OK Then
                GeneralMod.SetDataInControl(oDataBrowser.oReturnDataField, txtMailServer) 'K2.net 2003

            End If
            oDataBrowser.Dispose()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' Fills the attachment path from process data rather than from a file picked on disk.
    ''' </summary>
    Private Sub cmdAttachmentPathDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAttachmentPathDF.Click
        Try

            Dim oDataBrowser As New K2Utilities.DataBrowser(oActivity) 'K2.net 2003
            oDataBrowser.ShowOriginator = True

            If oDataBrowser.ShowDialog = Windows.Forms.DialogResult.OK Then
                GeneralMod.SetDataInControl(oDataBrowser.oReturnDataField, txtAttachmentPath) 'K2.net 2003

            End If
            oDataBrowser.Dispose()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' Unlike cmdBrowseTempDir, which picks a folder on disk, this fills the temp directory from
    ''' process data.
    ''' </summary>
    Private Sub cmdTempDirectory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTempDirectory.Click
        Try

            Dim oDataBrowser As New K2Utilities.DataBrowser(oActivity) 'K2.net 2003
            oDataBrowser.ShowOriginator = True

            If oDataBrowser.ShowDialog = Windows.Forms.DialogResult.OK Then
                GeneralMod.SetDataInControl(oDataBrowser.oReturnDataField, txtTempDirectory) 'K2.net 2003

            End If
            oDataBrowser.Dispose()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' Fills the file name used when the attachment comes from process data.
    ''' </summary>
    Private Sub cmdFileName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFileName.Click
        Try

            Dim oDataBrowser As New K2Utilities.DataBrowser(oActivity) 'K2.net 2003
            oDataBrowser.ShowOriginator = True

            If oDataBrowser.ShowDialog = Windows.Forms.DialogResult.OK Then
                GeneralMod.SetDataInControl(oDataBrowser.oReturnDataField, txtFileName) 'K2.net 2003

            End If
            oDataBrowser.Dispose()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "K2.net Studio")
        End Try
    End Sub


End Class
