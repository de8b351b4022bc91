' Edits the authentication settings of a cIpcData object through radio buttons and text boxes.
' PopulateUserControl copies the stored settings into the controls. The CheckedChanged handlers
' enable, clear or prefill the dependent fields as options change. IsValid checks the input and
' then calls SaveData to write the controls back. For Windows authentication SaveData builds the
' connection string itself; for External it takes the text box as typed, and every method works on
' the single myData instance given to the second constructor.
Option Strict On
Option Explicit On
Partial Public Class ucIPCAuth
    Implements SourceCode.K2Utilities.TemplateController.ITemplateItem

    ''' <summary>
    ''' Leaves myData as Nothing, so SaveData, BuildConnectionString and PopulateUserControl cannot
    ''' be used on a control made this way.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Sub New(ByVal Data As cIpcData)
        MyBase.New()
        ' Stored before InitializeComponent; every other method reads and writes this instance.
        myData = Data
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Returns False when a check fails, because Exit Function leaves the default False. On success
    ''' it saves before returning True, so passing validation also commits the page to myData.
    ''' </summary>
    Public Function IsValid(ByRef ErrorMessage As String) As Boolean Implements SourceCode.K2Utilities.TemplateController.ITemplateItem.IsValid

        ' User and domain are required only for clear-text Windows logins; the password may stay
        ' empty.
        If Me.optClearText.Checked = True And Me.optAuthWindows.Checked = True Then

            If Len(Trim(Me.txtUser.Text)) = 0 Then
                ErrorMessage = "Please specify a user name"
                ' Restores the normal cursor and focuses the empty field so it can be corrected.
                Me.Cursor = System.Windows.Forms.Cursors.Default
                Me.txtUser.Focus()
                Exit Function
            End If

            If Len(Trim(Me.txtDomain.Text)) = 0 Then
                ErrorMessage = "Please specify a domain"
                Me.Cursor = System.Windows.Forms.Cursors.Default
                Me.txtDomain.Focus()
                Exit Function
            End If

        End If

        SaveData()
        Return True

    End Function

    Private myData As cIpcData

    Public Sub SaveData()

        ' If neither button is checked, AuthOption keeps its earlier value and the branch below
        ' follows that value.
        If Me.optAuthWindows.Checked Then myData.AuthOption = SourceCode.K2StudioTemplates.cIpcData.IPCAuthOption.Windows
        If Me.optAuthExt.Checked Then myData.AuthOption = SourceCode.K2StudioTemplates.cIpcData.IPCAuthOption.External

        If myData.AuthOption = SourceCode.K2StudioTemplates.cIpcData.IPCAuthOption.Windows Then

            If Me.optIntegrated.Checked Then myData.AuthType = SourceCode.K2StudioTemplates.cIpcData.IPCAuthType.Intergrated
            If Me.optClearText.Checked Then myData.AuthType = SourceCode.K2StudioTemplates.cIpcData.IPCAuthType.ClearText
            If Me.optOriginator.Checked Then myData.AuthType = SourceCode.K2StudioTemplates.cIpcData.IPCAuthType.Originator
            If Me.optAnonymous.Checked Then myData.AuthType = SourceCode.K2StudioTemplates.cIpcData.IPCAuthType.Anonymouus

            ' The boxes are copied even when disabled; optClearText_CheckedChanged empties them
            ' when another type is chosen, so other types store empty credentials.
            myData.User = Me.txtUser.Text
            myData.Password = Me.txtPassword.Text
            myData.Domain = Me.txtDomain.Text
            myData.SecPackage = Me.cboSecPac.Text
            ' Called last because it reads AuthType, User, Password, Domain and SecPackage back
            ' from myData, not from the controls.
            myData.ConnectionString = BuildConnectionString()

        End If

        If myData.AuthOption = SourceCode.K2StudioTemplates.cIpcData.IPCAuthOption.External Then

            If Me.optConString.Checked Then myData.AuthType = SourceCode.K2StudioTemplates.cIpcData.IPCAuthType.ConnectionString
            If Me.optExOriginator.Checked Then myData.AuthType = SourceCode.K2StudioTemplates.cIpcData.IPCAuthType.Originator
            If Me.optExAnonymous.Checked Then myData.AuthType = SourceCode.K2StudioTemplates.cIpcData.IPCAuthType.Anonymouus

            ' The External string is taken verbatim from the text box, which the External option
            ' handlers prefill.
            myData.ConnectionString = Me.txtConString.Text

        End If


    End Sub

    ''' <summary>
    ''' Originator and Anonymous return early, without a security package. ClearText with user u,
    ''' password p, domain d and package P gives
    ''' "[;];Authentication=Windows;user=u;password=p;domain=d;SecurityPackage=P". Integrated gives
    ''' "[;];Authentication=Windows;SecurityPackage=P".
    ''' </summary>
    Private Function BuildConnectionString() As String

        Dim ConStr As String = "[;];Authentication=Windows"

        If myData.AuthType = SourceCode.K2StudioTemplates.cIpcData.IPCAuthType.Originator Then
            ConStr = ConStr & ";Originator=True"
            Return ConStr
        End If

        If myData.AuthType = SourceCode.K2StudioTemplates.cIpcData.IPCAuthType.Anonymouus Then
            ConStr = ConStr & ";Anonymous=True"
            Return ConStr
        End If

        If myData.AuthType = SourceCode.K2StudioTemplates.cIpcData.IPCAuthType.ClearText Then
            ConStr = ConStr & ";user=" & myData.User
            ConStr = ConStr & ";password=" & myData.Password
            ConStr = ConStr & ";domain=" & myData.Domain
        End If

        ConStr = ConStr & ";SecurityPackage=" & myData.SecPackage
        Return ConStr

    End Function

    Private m_SkipME As Boolean
    ''' <summary>
    ''' Flag required by ITemplateItem; this control only stores it.
    ''' </summary>
    Public Property SkipMe() As Boolean Implements SourceCode.K2Utilities.TemplateController.ITemplateItem.SkipMe
        Get
            Return m_SkipME
        End Get
        Set(ByVal Value As Boolean)
            m_SkipME = Value
        End Set
    End Property


    'Populates the user control
    Public Sub PopulateUserControl()
        Try
            ' A server name that is blank after trimming, or equals "local" in any letter case,
            ' counts as local. Any other name disables the Windows originator option.
            If Not (myData.Server.Trim = "" Or myData.Server.ToLower = "local") Then
                'We are on a remote server so disable the originator option which only works locally.
                Me.optOriginator.Enabled = False
            End If

            If (myData.AuthOption = cIpcData.IPCAuthOption.Windows) Then
                Me.optAuthWindows.Checked = True
            Else
                ' Any AuthOption other than Windows checks the External button.
                Me.optAuthExt.Checked = True
            End If

            If myData.AuthOption = SourceCode.K2StudioTemplates.cIpcData.IPCAuthOption.Windows Then
                Select Case myData.AuthType
                    Case SourceCode.K2StudioTemplates.cIpcData.IPCAuthType.Intergrated
                        Me.optIntegrated.Checked = True
                    Case SourceCode.K2StudioTemplates.cIpcData.IPCAuthType.ClearText

                        Me.optClearText.Checked = True

                    Case SourceCode.K2StudioTemplates.cIpcData.IPCAuthType.Originator

                        ' On a remote server a stored Originator type leaves no Windows type
                        ' button set by this code.
                        If Me.optOriginator.Enabled Then Me.optOriginator.Checked = True

                    Case SourceCode.K2StudioTemplates.cIpcData.IPCAuthType.Anonymouus

                        Me.optAnonymous.Checked = True

                End Select

                ' Filled after the type buttons because unchecking optClearText clears these
                ' boxes, so the stored values survive.
                Me.txtUser.Text = myData.User
                Me.txtPassword.Text = myData.Password
                Me.txtDomain.Text = myData.Domain
                Me.cboSecPac.Text = myData.SecPackage
            End If


            If myData.AuthOption = SourceCode.K2StudioTemplates.cIpcData.IPCAuthOption.External Then

                Select Case myData.AuthType

                    Case SourceCode.K2StudioTemplates.cIpcData.IPCAuthType.ConnectionString
                        Me.optConString.Checked = True
                    Case SourceCode.K2StudioTemplates.cIpcData.IPCAuthType.Anonymouus
                        Me.optExAnonymous.Checked = True
                    Case SourceCode.K2StudioTemplates.cIpcData.IPCAuthType.Originator
                        Me.optExOriginator.Checked = True

                End Select

                ' Set after the type button because checking it runs a handler that overwrites
                ' txtConString with a fixed template.
                Me.txtConString.Text = myData.ConnectionString

            End If

        Catch ex As Exception
            Throw
        End Try

    End Sub

    Private Sub optAuthWindows_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAuthWindows.CheckedChanged
        If optAuthWindows.Checked Then
            ' Raises the Windows group in z-order so its settings show above the External group.
            Me.gbpWindows.BringToFront()
        End If
    End Sub

    Private Sub optAuthExt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAuthExt.CheckedChanged
        If optAuthExt.Checked Then
            Me.gbpExternal.BringToFront()
        End If
    End Sub


    Private Sub optClearText_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optClearText.CheckedChanged

        ' The credential boxes are enabled only while ClearText is checked.
        Dim Visible As Boolean = Me.optClearText.Checked
        txtUser.Enabled = Visible
        txtPassword.Enabled = Visible
        txtDomain.Enabled = Visible

        If Visible = False Then
            Me.txtUser.Text = ""
            Me.txtPassword.Text = ""
            Me.txtDomain.Text = ""
        End If

        ToggleControls()

    End Sub


    Private Sub optIntegrated_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optIntegrated.CheckedChanged
        ToggleControls()
    End Sub

    Private Sub optOriginator_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optOriginator.CheckedChanged
        ToggleControls()
    End Sub

    ''' <summary>
    ''' The security package appears only in Integrated and ClearText strings, since
    ''' BuildConnectionString returns before adding it for Originator and Anonymous. optAnonymous
    ''' has no handler. When it replaces another selected type, that button's handler runs this and
    ''' disables the box.
    ''' </summary>
    Private Sub ToggleControls()

        If Me.optClearText.Checked = True Or Me.optIntegrated.Checked = True Then
            Me.cboSecPac.Enabled = True
        Else
            Me.cboSecPac.Enabled = False
        End If

    End Sub

    Private Sub optConString_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optConString.CheckedChanged

        ' Connection-string mode starts from an editable External template. The originator and
        ' anonymous modes below use fixed strings and lock the box.
        Me.txtConString.Text = "[;];Authentication=External"
        txtConString.Enabled = True

    End Sub

    Private Sub optExAnonymous_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optExAnonymous.CheckedChanged

        Me.txtConString.Text = "[;];Authentication=External;Anonymous=True"
        txtConString.Enabled = False

    End Sub

    Private Sub optExOriginator_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optExOriginator.CheckedChanged

        Me.txtConString.Text = "[;];Authentication=External;Originator=True"
        txtConString.Enabled = False

    End Sub

End Class
