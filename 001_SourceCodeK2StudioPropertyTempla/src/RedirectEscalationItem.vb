''' <summary>
''' Destination page of the redirect escalation, shown by the wizard (RedirectEscalationParent)
''' and by the escalation action page (RedirectRule). Both hand it their RedirectRule.CMyProperties
''' and read the destinations back from there, so every edit here goes straight into
''' oProperties: the tree is the view the destinations keep up themselves once tvDest_Setup has
''' attached it.
''' </summary>
Public Class RedirectEscalationItem
    Implements SourceCode.K2Utilities.TemplateController.ITemplateItem

#Region "Object Declarations"
    Public oParent As SourceCode.K2PTI.IPTParent
    Public oCodeItem As K2Studio.CodeItem
    Public oProperties As RedirectRule.CMyProperties
    Public oAct As K2Studio.Activity
    Public oK2Proc As K2Studio.Process
#End Region

#Region "Destinations"

    ''' <summary>
    ''' Called before any saved settings are loaded, so that loading them fills the tree.
    ''' </summary>
    Public Sub tvDest_Setup()
        oProperties.oDestinations._TreeObject = tvDest
    End Sub

    ''' <summary>
    ''' A new destination gets the two send-to behaviours the rule code is generated for.
    ''' </summary>
    Private Function NewDestination() As SourceCode.K2Utilities.InternalSharedClasses.CDestination
        Dim oDest As SourceCode.K2Utilities.InternalSharedClasses.CDestination
        oDest = oProperties.oDestinations.Add(New SourceCode.K2Utilities.InternalSharedClasses.CDestination)
        oDest.SendToBehaviours.Add(New SourceCode.K2Utilities.InternalSharedClasses.CSendToBehaviour("Send To", "sendto"))
        oDest.SendToBehaviours.Add(New SourceCode.K2Utilities.InternalSharedClasses.CSendToBehaviour("Send To Manager Of", "sendtomanager"))
        oDest._TreeObject.Expand()
        Return oDest
    End Function

    ''' <summary>
    ''' The destination of the selected node, or the first one when nothing is selected.
    ''' </summary>
    Private Function SelectedDestination() As SourceCode.K2Utilities.InternalSharedClasses.CDestination
        Dim oNode As TreeNode = tvDest.SelectedNode
        If oNode Is Nothing Then
            If oProperties.oDestinations.Count = 0 Then Return Nothing
            Return oProperties.oDestinations.Item(0)
        End If
        Do While Not oNode.Parent Is Nothing
            oNode = oNode.Parent
        Loop
        Return oNode.Tag
    End Function

    Private Sub cmdNewDest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNewDest.Click
        tvDest.SelectedNode = NewDestination()._TreeObject
    End Sub

    ''' <summary>
    ''' Finds users, groups or units in the directory, then asks which destination and behaviour
    ''' the checked ones go to (the destination can be renamed there).
    ''' </summary>
    Private Sub cmdAddDest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddDest.Click
        Try
            If oProperties.DomainReference.Length = 0 Then
                MsgBox("Please enter the domain to search", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "K2.net Studio")
                txtDomain.Focus()
                Exit Sub
            End If

            Dim oSearch As New frmSearchDataSourceRedirect
            oSearch.DomainReference = New SourceCode.K2Utilities.DSHelper().FixDomainReference(oProperties.DomainReference)
            If oSearch.ShowDialog(Me) <> DialogResult.OK Then Exit Sub

            Dim oDest As SourceCode.K2Utilities.InternalSharedClasses.CDestination = SelectedDestination()
            If oDest Is Nothing Then oDest = NewDestination()
            Dim oSelect As New frmSelectSTBRedirect("Add the selected items to:", "K2.net Studio")
            oSelect.oDestination = oDest
            If oSelect.ShowDialog(Me) <> DialogResult.OK OrElse oSelect.SelectedSendToBehaviour Is Nothing Then Exit Sub

            ' Each result carries its name, its category (user, group, organizationalUnit) and its
            ' directory path; the type is kept in lower case, as the code generator reads it.
            Dim oItem As ListViewItem
            For Each oItem In oSearch.lvResults.CheckedItems
                oSelect.SelectedSendToBehaviour.SendToItems.Add(New SourceCode.K2Utilities.InternalSharedClasses.CSendToItem(oItem.Text, oItem.Tag, oItem.SubItems(1).Text.ToLower, SourceCode.K2Utilities.DSHelper.K2Context.Studio))
            Next
            oSelect.SelectedSendToBehaviour._TreeObject.Expand()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' The tree's own Delete key (after its confirmation) removes only the node; this runs after
    ''' it and drops whatever lost its node from the destinations as well.
    ''' </summary>
    Private Sub tvDest_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvDest.KeyDown
        If e.KeyCode <> Keys.Delete Then Exit Sub
        For Each oDest As SourceCode.K2Utilities.InternalSharedClasses.CDestination In New ArrayList(oProperties.oDestinations)
            If oDest._TreeObject.TreeView Is Nothing Then
                oProperties.oDestinations.Remove(oDest)
            Else
                For Each oSTB As SourceCode.K2Utilities.InternalSharedClasses.CSendToBehaviour In New ArrayList(oDest.SendToBehaviours)
                    If oSTB._TreeObject.TreeView Is Nothing Then
                        oDest.SendToBehaviours.Remove(oSTB)
                    Else
                        For Each oSTI As SourceCode.K2Utilities.InternalSharedClasses.CSendToItem In New ArrayList(oSTB.SendToItems)
                            If oSTI._TreeObject.TreeView Is Nothing Then oSTB.SendToItems.Remove(oSTI)
                        Next
                    End If
                Next
            End If
        Next
    End Sub

#End Region

#Region "Settings"

    ''' <summary>
    ''' Shows the settings oProperties holds. The action page calls nothing but tvDest_Setup, so
    ''' this also runs when the page loads. Without a saved domain the directory's default one is
    ''' proposed; where it cannot be read the box stays empty for the user to fill.
    ''' </summary>
    Public Sub InitializeForm()
        If oProperties.DomainReference.Length = 0 Then
            Try
                Dim oDSH As New SourceCode.K2Utilities.DSHelper(SourceCode.K2Utilities.DSHelper.DSHelperNewOptionsEnum.DefaultLDAPDomain)
                oProperties.DomainReference = oDSH.FixDomainReference(oDSH.ADServer)
            Catch
            End Try
        End If
        txtDomain.Text = oProperties.DomainReference
        chkAllTrue.Checked = oProperties.RulesAllTrue
        optCode.Checked = oProperties.UseCode
        optGUI.Checked = Not oProperties.UseCode

        ' Code mode, Generate Code and Edit Code need the sheet's code item, so the wizard has no
        ' such group.
        grpCodeGen.Visible = Not oParent Is Nothing
        ToggleEnableDisable()
    End Sub

    Private Sub RedirectEscalationItem_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitializeForm()
    End Sub

    Private Sub ToggleEnableDisable()
        txtDomain.Enabled = Not optCode.Checked
        tvDest.Enabled = Not optCode.Checked
        cmdNewDest.Enabled = Not optCode.Checked
        cmdAddDest.Enabled = Not optCode.Checked
        chkAllTrue.Enabled = Not optCode.Checked
        cmdEditCode.Enabled = optCode.Checked
    End Sub

    Private Sub txtDomain_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDomain.TextChanged
        oProperties.DomainReference = txtDomain.Text.Trim
    End Sub

    Private Sub chkAllTrue_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAllTrue.CheckedChanged
        oProperties.RulesAllTrue = chkAllTrue.Checked
    End Sub

    ''' <summary>
    ''' With Use Code, saving keeps the code item's code as it is.
    ''' </summary>
    Private Sub optCode_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optCode.CheckedChanged
        oProperties.UseCode = optCode.Checked
        ToggleEnableDisable()
    End Sub

#End Region

#Region "Code"

    Private Sub cmdEditCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditCode.Click
        'start the IDE, and open the code window for this code item
        oCodeItem.OpenCodeWindow()

        'save, close the PTI
        oParent.Save()
        oParent.Close()

        'close the parent form
        Me.ParentForm.Close()
        System.Windows.Forms.SendKeys.Send("{ESC}")
    End Sub

    Private Sub cmdGenCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenCode.Click
        If MsgBox("All the previously generated code will be erased, do you want to continue ?", MsgBoxStyle.OkCancel, "K2.net Studio") = MsgBoxResult.Ok Then
            oCodeItem.Code = oProperties.GenCode(oCodeItem.Parent.Project.Language)
        End If
    End Sub

#End Region

#Region "ITemplateItem interface implementation"

    Property SkipMe() As Boolean Implements SourceCode.K2Utilities.TemplateController.ITemplateItem.SkipMe
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' Valid once some behaviour of some destination has an item to send to.
    ''' </summary>
    Function IsValid(ByRef ErrorMessage As String) As Boolean Implements SourceCode.K2Utilities.TemplateController.ITemplateItem.IsValid
        For Each oDest As SourceCode.K2Utilities.InternalSharedClasses.CDestination In oProperties.oDestinations
            For Each oSTB As SourceCode.K2Utilities.InternalSharedClasses.CSendToBehaviour In oDest.SendToBehaviours
                If oSTB.SendToItems.Count > 0 Then Return True
            Next
        Next
        ErrorMessage = "Please add at least one user, group or unit to a destination"
        Return False
    End Function
#End Region

End Class
