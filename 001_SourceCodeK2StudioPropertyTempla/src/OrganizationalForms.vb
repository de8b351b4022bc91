' Modal dialog for choosing an organizational form. On load it fills a combo with profile names
' from an OrgForms instance, Search lists the selected profile's form names, and OK or a
' double-click on a listed form records the choice and closes with DialogResult.OK. Callers read
' the public ProfileName and OrgFormName after the dialog returns OK.
Imports SourceCode.K2Utilities
Imports SourceCode.K2StudioPropertyTemplates.Templates.K2NETTasks
Imports SourceCode.HostEnvironment.Studio.PropertyTemplates

Public Class OrganizationalForms
    Inherits System.Windows.Forms.Form

    Private oK2OF As New OrgForms
    ''' <summary>
    ''' Set on OK or double-click to the selected list text prefixed with "IPM.Note.", so a form
    ''' listed as "Expense" becomes "IPM.Note.Expense"; Cancel does not set it.
    ''' </summary>
    Public OrgFormName As String
    ''' <summary>
    ''' Set when Search runs, not when OK is pressed, so it names the profile last searched even if
    ''' the combo selection changed afterwards.
    ''' </summary>
    Public ProfileName As String

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region "Form Events"
    ''' <summary>
    ''' A failure while loading profiles is shown in a message box and can leave the combo empty or
    ''' partly filled.
    ''' </summary>
    Private Sub OrganizationalForms_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            Dim slProfiles As Specialized.StringCollection
            Dim iLoop As Integer
            slProfiles = oK2OF.GetProfileNames

            For iLoop = 0 To slProfiles.Count - 1
                cboProfiles.Items.Add(slProfiles(iLoop))
            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")

        End Try
    End Sub


    Private Sub cmdSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearch.Click
        Try
            If cboProfiles.SelectedIndex > -1 Then
                Dim iLoop As Integer
                ' Clearing before the lookup means a failing GetFormNames leaves the list empty
                ' rather than showing forms from an earlier profile.
                lstOrgForms.Items.Clear()
                Dim slOrgForms As Specialized.StringCollection = oK2OF.GetFormNames(cboProfiles.Items(cboProfiles.SelectedIndex).ToString)
                ProfileName = cboProfiles.Items(cboProfiles.SelectedIndex).ToString
                For iLoop = 0 To slOrgForms.Count - 1
                    lstOrgForms.Items.Add(slOrgForms(iLoop))
                Next
            Else
                MsgBox("Please select a Profile", MsgBoxStyle.Information, "K2.net Studio")
                cboProfiles.Focus()
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")

        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            ' Without a selected form the dialog stays open and focus returns to the list.
            If lstOrgForms.SelectedIndex > -1 Then
                OrgFormName = "IPM.Note." & lstOrgForms.Items(lstOrgForms.SelectedIndex).ToString
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            Else
                MsgBox("Please select an Organizational Form", MsgBoxStyle.Information, "K2.net Studio")
                lstOrgForms.Focus()

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Does the same as OK but ignores a double-click with nothing selected instead of prompting.
    ''' </summary>
    Private Sub lstOrgForms_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstOrgForms.DoubleClick
        Try
            If lstOrgForms.SelectedIndex > -1 Then
                OrgFormName = "IPM.Note." & lstOrgForms.Items(lstOrgForms.SelectedIndex).ToString
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub
#End Region

End Class
