' A wizard page that edits the server mail settings in a shared ServerMailObject: the From
' address, the recipient, the SMTP server, the subject and the body. On load it copies the
' object's values into the controls. The radio buttons and the default-server checkbox then
' enable, disable or clear the related text boxes. Each lookup button opens a DataBrowser, scoped
' by the host form's type name, and inserts the chosen field into its text box. IsValid checks the
' controls themselves, not the object.
Imports SourceCode.K2Utilities

Public Class ServerMailWiz1
    Inherits System.Windows.Forms.UserControl
    Implements TemplateController.ITemplateItem

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region "Declarations"
    ''' <summary>
    ''' Must be assigned before the control loads, because PopulateFields and SetDataFieldInControl
    ''' read it, and through it oActivity, without checking.
    ''' </summary>
    Public oServerMailObject As ServerMailObject
#End Region

#Region "Interface implementation"

    ''' <summary>
    ''' Reports False to the template controller whatever value is assigned, since the setter
    ''' discards it.
    ''' </summary>
    Public Property SkipMe() As Boolean Implements TemplateController.ITemplateItem.SkipMe
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' For the recipient, UseDestination takes precedence over UseOriginator. Only when both are
    ''' False is the stored EmailAddress shown and made editable.
    ''' </summary>
    Function PopulateFields()
        txtFrom.Text = oServerMailObject.FromAddress
        If oServerMailObject.UseDestination Then
            optDestUser.Checked = True
            txtEmailAddress.Enabled = False
            txtEmailAddress.Text = ""
            cmdEmailAddress.Enabled = False
        ElseIf oServerMailObject.UseOriginator Then
            optOriginator.Checked = True
            txtEmailAddress.Enabled = False
            txtEmailAddress.Text = ""
            cmdEmailAddress.Enabled = False
        Else
            optEmailAddress.Checked = True
            txtEmailAddress.Enabled = True
            txtEmailAddress.Text = oServerMailObject.EmailAddress
            cmdEmailAddress.Enabled = True
        End If

        ' A blank or all-space MailServer, such as "  ", is treated as the default server. Setting
        ' Checked can raise CheckedChanged, which applies the same enablement.
        If oServerMailObject.MailServer.Trim.Length = 0 Then
            chkUseDefaultMailServer.Checked = True
            txtMailServer.Enabled = False
            cmdSMTPServer.Enabled = False
        Else
            chkUseDefaultMailServer.Checked = False
            txtMailServer.Text = oServerMailObject.MailServer
            txtMailServer.Enabled = True
            cmdSMTPServer.Enabled = True
        End If

        txtSubject.Text = oServerMailObject.Subject
        txtBody.Text = oServerMailObject.Body

    End Function

    ''' <summary>
    ''' Checks run in order and stop at the first failure, setting ErrorMessage and focusing the
    ''' offending box. ErrorMessage is left untouched when True is returned. For example, a From of
    ''' "a b" passes the empty check but fails the spaces check.
    ''' </summary>
    Function IsValid(ByRef ErrorMessage As String) As Boolean Implements TemplateController.ITemplateItem.IsValid
        With Me
            If txtFrom.Text.Trim.Length = 0 Then
                ErrorMessage = "Please enter the From Address"
                txtFrom.Focus()
                Return False
            End If

            If K2FieldDoesContainSpaces(txtFrom.Text.Trim) Then
                ErrorMessage = "The ""From"" field may not contain any spaces"
                txtFrom.Focus()
                Return False
            End If

            ' The address is required only when the explicit-address option is chosen. A blank box
            ' is fine for the destination or originator options.
            If (txtEmailAddress.Text.Trim.Length = 0 And optEmailAddress.Checked) Then
                ErrorMessage = "Please enter the Email Address"
                txtEmailAddress.Focus()
                Return False
            End If


            'Code to check if the use defaults is checked
            If chkUseDefaultMailServer.Checked = False Then
                ' A custom server must be non-blank after trimming.
                If txtMailServer.Text.Trim.Length = 0 Then
                    ErrorMessage = "Please enter the SMTP Server"
                    txtMailServer.Focus()
                    Return False
                End If
            End If
        End With

        'If you have made it this far, everything must be fine
        Return True

    End Function

#End Region

    ''' <summary>
    ''' Makes the host's Next button the AcceptButton so Enter advances the wizard after the body is
    ''' left. The host is recognised only by its type name, so any other host form keeps its current
    ''' AcceptButton.
    ''' </summary>
    Private Sub txtBody_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBody.Leave
        'Find the parent form and set its AcceptButton to the nest 

        Dim sParentForm As String = Me.ParentForm.GetType.Name

        If sParentForm = "ServerMailParent" Then
            Dim oParent As ServerMailParent
            oParent = CType(Me.ParentForm, ServerMailParent)
            Me.ParentForm.AcceptButton = oParent.cmdNext

        ElseIf sParentForm = "EscalationMailParent" Then
            Dim oParent As EscalationMailParent
            oParent = CType(Me.ParentForm, EscalationMailParent)
            Me.ParentForm.AcceptButton = oParent.cmdNext

        End If
    End Sub

    ''' <summary>
    ''' Focus is requested before the fields are filled.
    ''' </summary>
    Private Sub ServerMailWiz1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtFrom.Focus()
        PopulateFields()
    End Sub

    ''' <summary>
    ''' Picking the destination user clears any typed address. Returning to the address option
    ''' therefore starts with an empty box.
    ''' </summary>
    Private Sub optDestUser_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDestUser.Click
        If optDestUser.Checked = True Then
            txtEmailAddress.Enabled = False
            txtEmailAddress.Text = ""
            cmdEmailAddress.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Only re-enables the box; the text cleared by the other options is not restored.
    ''' </summary>
    Private Sub optEmailAddress_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optEmailAddress.Click
        If optEmailAddress.Checked = True Then
            txtEmailAddress.Enabled = True
            cmdEmailAddress.Enabled = True
        End If
    End Sub

    Private Sub optOriginator_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optOriginator.Click
        If optOriginator.Checked = True Then
            txtEmailAddress.Enabled = False
            txtEmailAddress.Text = ""
            cmdEmailAddress.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Checking the default server discards the typed server name, and unchecking it does not
    ''' restore that name.
    ''' </summary>
    Private Sub chkUseDefaultMailServer_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseDefaultMailServer.CheckedChanged
        If chkUseDefaultMailServer.Checked = True Then
            txtMailServer.Text = ""
            txtMailServer.Enabled = False
            cmdSMTPServer.Enabled = False
        Else
            txtMailServer.Enabled = True
            cmdSMTPServer.Enabled = True
        End If
    End Sub

    Private Sub cmdFrom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFrom.Click
        SetDataFieldInControl(txtFrom)
    End Sub

    Private Sub cmdEmailAddress_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEmailAddress.Click
        SetDataFieldInControl(txtEmailAddress)
    End Sub

    Private Sub cmdSubject_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSubject.Click
        SetDataFieldInControl(txtSubject)
    End Sub

    Private Sub cmdBody_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBody.Click
        SetDataFieldInControl(txtBody)
    End Sub

    Private Sub cmdSMTPServer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSMTPServer.Click
        SetDataFieldInControl(txtMailServer)
    End Sub

    ''' <summary>
    ''' Server mail hosts browse fields of the activity, while escalation hosts browse its Process.
    ''' The field is inserted only when the dialog returns OK, and the browser is disposed either
    ''' way. A host of any other type gets no dialog.
    ''' </summary>
    Public Sub SetDataFieldInControl(ByVal oControl As TextBox)
        'Find the parent form and do something with it

        Dim sParentForm As String = Me.ParentForm.GetType.Name

        If sParentForm = "ServerMailParent" Then
            Dim oDataBrowser As DataBrowser
            oDataBrowser = New DataBrowser(oServerMailObject.oActivity)
            oDataBrowser.ShowOriginator = True
            If oDataBrowser.ShowDialog() = DialogResult.OK Then
                SetDataInControl(oDataBrowser.oReturnDataField, oControl)
            End If
            oDataBrowser.Dispose()


        ElseIf sParentForm = "EscalationMailParent" Then
            Dim oDataBrowser As DataBrowser
            oDataBrowser = New DataBrowser(oServerMailObject.oActivity.Process)
            oDataBrowser.ShowOriginator = True
            If oDataBrowser.ShowDialog() = DialogResult.OK Then
                SetDataInControl(oDataBrowser.oReturnDataField, oControl)
            End If
            oDataBrowser.Dispose()

            ' Only for escalation hosts, an END keystroke is queued to whichever control has
            ' focus, which moves its caret to the end of the text.
            System.Windows.Forms.SendKeys.Send("{END}")

        End If

    End Sub

End Class
