' Lets the user choose whether a mail gets an attachment, and whether it comes from a file path or
' from a process data field saved to a temp directory under a file name. On Load, PopulateFields
' copies settings from oServerMailObject into the controls, and EnableDisableAttachment enables
' only the inputs for the current choice. The CheckedChanged handlers keep that state in step as
' the user clicks. The data-field buttons go through SetDataFieldInControl, which opens a
' DataBrowser, and IsValid checks the required inputs for the chosen source.
Imports SourceCode.K2Utilities

Public Class ServerMailWiz2
    Implements K2Utilities.TemplateController.ITemplateItem

    ''' <summary>
    ''' Must be assigned before Load, because PopulateFields reads every setting from it and
    ''' SetDataFieldInControl uses its oActivity. No code here writes control values back into it.
    ''' </summary>
    Public oServerMailObject As ServerMailObject

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub cmdAttachmentPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAttachmentPath.Click

        ' The filter accepts any file type, and the text box changes only when the user confirms
        ' the dialog.
        OpenFileDialog.Filter = "All Files (*.*)|*.*"
        If OpenFileDialog.ShowDialog() = DialogResult.OK Then
            If IsNothing(OpenFileDialog.FileName) = False Then
                txtAttachmentPath.Text = OpenFileDialog.FileName
            End If
        End If
    End Sub

    Private Sub cmdProcDataField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProcDataField.Click
        SetDataFieldInControl(txtProcessDataField)
    End Sub
    ''' <summary>
    ''' Checks run only when the attachment box is ticked, and each option counts only if it is both
    ''' checked and enabled. The file option needs a path. The process-data option needs a field, a
    ''' temp directory and a file name. The first three failures show a message box themselves and
    ''' leave ErrorMessage empty. The file-name failure instead fills ErrorMessage and focuses the
    ''' box, so showing it is left to the caller.
    ''' </summary>
    Public Function IsValid(ByRef ErrorMessage As String) As Boolean Implements K2Utilities.TemplateController.ITemplateItem.IsValid
        If chkAttachment.Checked Then
            If optFile.Checked = True And optFile.Enabled = True Then
                If txtAttachmentPath.Text.Length = 0 Then
                    ErrorMessage = ""
                    MsgBox("Please select the Attachment File", MsgBoxStyle.Information, "K2.net Studio")
                    ' Exit Function returns the Boolean default, False, the same result as the
                    ' Return False branches.
                    Exit Function
                End If
            End If
            If optProcessData.Checked = True And optProcessData.Enabled = True Then
                If txtProcessDataField.Text.Length = 0 Then
                    ErrorMessage = ""
                    MsgBox("Please select the Process Field", MsgBoxStyle.Information, "K2.net Studio")
                    Return False
                End If
                If txtTempDirectory.Text.Length = 0 Then
                    ErrorMessage = ""
                    MsgBox("Please select the Temp Directory", MsgBoxStyle.Information, "K2.net Studio")
                    Return False
                End If
                If txtFileName.Text.Length = 0 Then
                    ErrorMessage = "Please Enter the File Name"
                    txtFileName.Focus()
                    Return False
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' The page is never reported as skippable, and any value assigned to SkipMe is ignored.
    ''' </summary>
    Public Property SkipMe() As Boolean Implements K2Utilities.TemplateController.ITemplateItem.SkipMe
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    Private Sub cmdBrowseTempDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseTempDir.Click

        Dim oFolderBrowser As New K2Utilities.API.BrowseForFolder
        ' The current text box value is passed as the starting folder. If the dialog returns
        ' Nothing or an empty string, sFolder stays Nothing, Len gives 0, and the text box is left
        ' unchanged.
        Dim sReturn As String = oFolderBrowser.BrowseForFolder(Me.Handle.ToInt32, txtTempDirectory.Text)
        Dim sFolder As String
        If Not sReturn Is Nothing Then
            If sReturn.Length > 0 Then
                sFolder = sReturn
            End If
        End If
        oFolderBrowser = Nothing
        If Len(sFolder) > 0 Then
            txtTempDirectory.Text = sFolder
        End If
    End Sub
    ''' <summary>
    ''' strControlName picks which rule to apply, and bAction is that control's new checked state.
    ''' For example, ticking chkAttachment selects the file option, enables the path controls and
    ''' disables the process-data controls. Unticking it disables every attachment input.
    ''' </summary>
    Private Sub EnableDisableAttachment(ByVal bAction As Boolean, ByVal strControlName As String)
        Select Case strControlName.Trim
            Case "chkAttachment"
                If bAction = True Then
                    optProcessData.Enabled = bAction
                    optFile.Enabled = bAction
                    txtAttachmentPath.Enabled = bAction
                    cmdAttachmentPath.Enabled = bAction
                    cmdAttachmentPathDF.Enabled = bAction
                    txtFileName.Enabled = Not bAction
                    txtProcessDataField.Enabled = Not bAction
                    txtTempDirectory.Enabled = Not bAction
                    cmdBrowseTempDir.Enabled = Not bAction
                    cmdTempDirectory.Enabled = Not bAction
                    cmdProcDataField.Enabled = Not bAction
                    cmdFileName.Enabled = Not bAction
                    ' Changing optFile.Checked here can raise optFile_CheckedChanged, which
                    ' applies the optFile case with the same value.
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
                    cmdTempDirectory.Enabled = bAction
                    cmdBrowseTempDir.Enabled = bAction
                    cmdProcDataField.Enabled = bAction
                End If
            ' The optFile and optProcessData cases mirror each other. A checked option enables its
            ' own inputs and disables the other option's inputs; an unchecked one reverses that.
            Case "optFile"
                optFile.Checked = bAction
                txtAttachmentPath.Enabled = bAction
                cmdAttachmentPath.Enabled = bAction
                cmdAttachmentPathDF.Enabled = bAction
                txtFileName.Enabled = Not bAction
                cmdFileName.Enabled = Not bAction
                txtProcessDataField.Enabled = Not bAction
                txtTempDirectory.Enabled = Not bAction
                cmdTempDirectory.Enabled = Not bAction
                cmdBrowseTempDir.Enabled = Not bAction
                cmdProcDataField.Enabled = Not bAction
            Case "optProcessData"
                optProcessData.Checked = bAction
                txtAttachmentPath.Enabled = Not bAction
                cmdAttachmentPath.Enabled = Not bAction
                cmdAttachmentPathDF.Enabled = Not bAction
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
    ''' Order matters here. The chkAttachment case forces the file option on, so the stored UseFile
    ''' and UseProcessData values are applied afterwards to restore the saved choice. For example,
    ''' with Attachment True, UseFile False and UseProcessData True: optFile is first checked, then
    ''' the False optFile pass unchecks it and enables the process-data inputs, and finally the True
    ''' pass checks optProcessData.
    ''' </summary>
    Public Function PopulateFields()
        chkAttachment.Checked = oServerMailObject.Attachment
        txtAttachmentPath.Text = oServerMailObject.AttachmentPath
        txtTempDirectory.Text = oServerMailObject.TempDirectory
        optFile.Checked = oServerMailObject.UseFile
        optProcessData.Checked = oServerMailObject.UseProcessData
        ' When neither source was saved, the file option becomes the default.
        If optFile.Checked = False And optProcessData.Checked = False Then
            optFile.Checked = True
        End If
        txtProcessDataField.Text = oServerMailObject.ProcessDataField
        txtFileName.Text = oServerMailObject.FileName
        EnableDisableAttachment(chkAttachment.Checked, "chkAttachment")
        If chkAttachment.Checked = True Then
            EnableDisableAttachment(oServerMailObject.UseFile, "optFile")
            EnableDisableAttachment(oServerMailObject.UseProcessData, "optProcessData")
        End If

    End Function

    Private Sub chkAttachment_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAttachment.CheckedChanged
        Me.EnableDisableAttachment(chkAttachment.Checked, "chkAttachment")
    End Sub

    Private Sub optFile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optFile.CheckedChanged
        Me.EnableDisableAttachment(optFile.Checked, "optFile")
    End Sub

    Private Sub optProcessData_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optProcessData.CheckedChanged
        Me.EnableDisableAttachment(optProcessData.Checked, "optProcessData")
    End Sub

    Private Sub ServerMailWiz2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Relies on oServerMailObject already being set when the control loads.
        PopulateFields()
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

    ''' <summary>
    ''' The parent form's type name decides what the DataBrowser browses: the activity under
    ''' ServerMailParent, or that activity's process under EscalationMailParent. Any other parent
    ''' does nothing. The chosen field is written into oControl only on OK, and the browser is
    ''' disposed after each use.
    ''' </summary>
    Public Function SetDataFieldInControl(ByVal oControl As TextBox)
        Dim ParentFormName As String = Me.ParentForm.GetType.Name
        Select Case ParentFormName
            Case "ServerMailParent"
                Dim frmOriginator As New DataBrowser(Me.oServerMailObject.oActivity)
                frmOriginator.ShowOriginator = True
                If frmOriginator.ShowDialog() = DialogResult.OK Then
                    K2Utilities.SetDataInControl(frmOriginator.oReturnDataField, oControl)
                End If
                frmOriginator.Dispose()
            Case "EscalationMailParent"
                Dim frmDataField As New DataBrowser(Me.oServerMailObject.oActivity.Process)
                frmDataField.ShowOriginator = True
                If frmDataField.ShowDialog = DialogResult.OK Then
                    K2Utilities.SetDataInControl(frmDataField.oReturnDataField, oControl)
                End If
                frmDataField.Dispose()
                ' Sends an End keystroke to the focused control, and only in the escalation case.
                System.Windows.Forms.SendKeys.Send("{END}")
        End Select

    End Function
End Class
