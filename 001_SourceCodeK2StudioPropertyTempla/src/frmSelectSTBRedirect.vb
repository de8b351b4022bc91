''' <summary>
''' Lets the user pick a send-to behaviour for a destination or destination queue, and on OK returns
''' it in SelectedSendToBehaviour. The caller sets oDestination or oDestinationQ before showing the
''' form. If both are set, oDestination is used; if neither is, both lists stay empty. Load lists
''' every sibling in the given item's Parent and selects the given one, which through
''' SelectedIndexChanged fills the name box and sOriginalName. On OK, a changed name renames the
''' destination, then the selected name and behaviour index pick the result.
''' </summary>
Public Class frmSelectSTBRedirect

    Friend oDestination As SourceCode.K2Utilities.InternalSharedClasses.CDestination
    Friend oDestinationQ As SourceCode.K2Utilities.InternalSharedClasses.CDestinationQueue

#Region " Public Variables "

    Friend SelectedSendToBehaviour As SourceCode.K2Utilities.InternalSharedClasses.CSendToBehaviour

#End Region

#Region " Private Variables "

    ''' <summary>
    ''' Name of the selected entry at the time it was selected. OK renames only when the name box
    ''' differs from it.
    ''' </summary>
    Private sOriginalName As String
#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call
    End Sub

#End Region

#Region " Control Event Handlers "

    Private Sub frmNewDest_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim iIndex As Int32
        Dim thisDest As SourceCode.K2Utilities.InternalSharedClasses.CDestination
        Dim thisQ As SourceCode.K2Utilities.InternalSharedClasses.CDestinationQueue
        Dim tempSTB As SourceCode.K2Utilities.InternalSharedClasses.CSendToBehaviour
        Dim thisSTB As SourceCode.K2Utilities.InternalSharedClasses.CSendToBehaviour

        If Not (Me.oDestination Is Nothing) Then
            ' Only the entry matching the given name fills cboSTB. cboSTB is never refilled, so
            ' its list stays that entry's even if another destination is selected later.
            For Each thisDest In Me.oDestination.Parent
                If Me.oDestination.Name = thisDest.Name Then
                    iIndex = Me.cboDestinations.Items.Add(thisDest.Name)
                    ' The behaviours listed are the given destination's.
                    For Each tempSTB In thisDest.SendToBehaviours
                        Me.cboSTB.Items.Add(tempSTB.Name)
                    Next
                Else
                    Me.cboDestinations.Items.Add(thisDest.Name)
                End If
            Next
        ElseIf Not (Me.oDestinationQ Is Nothing) Then
            For Each thisQ In Me.oDestinationQ.Parent
                If Me.oDestinationQ.Name = thisQ.Name Then
                    iIndex = Me.cboDestinations.Items.Add(thisQ.Name)
                    For Each thisSTB In thisQ.SendToBehaviours
                        Me.cboSTB.Items.Add(thisSTB.Name)
                    Next
                Else
                    Me.cboDestinations.Items.Add(thisQ.Name)
                End If
            Next
        End If
        ' Setting SelectedIndex raises SelectedIndexChanged, which copies the name into
        ' txtLocationName and into sOriginalName, the name the rename check on OK compares with.
        If Me.cboDestinations.Items.Count > 0 Then
            ' The list is sorted, so a name added later can move the given one from iIndex.
            Me.cboDestinations.SelectedIndex = Me.cboDestinations.FindStringExact(If(Me.oDestination Is Nothing, Me.oDestinationQ.Name, Me.oDestination.Name))
            ' Defaults to the first behaviour. With no behaviours, cboSTB is left unselected.
            If Me.cboSTB.Items.Count > 0 Then
                Me.cboSTB.SelectedIndex = 0
            End If
            Me.sOriginalName = Me.cboDestinations.Text
        End If

    End Sub

    Private Sub cmdYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdYes.Click

        Dim CDestination As SourceCode.K2Utilities.InternalSharedClasses.CDestination
        Dim CDestinationQueue As SourceCode.K2Utilities.InternalSharedClasses.CDestinationQueue

        If Not (Me.oDestination Is Nothing) Then

            Try
                ' Renaming happens only in the destination branch and always targets oDestination,
                ' whichever entry is selected. Example: given A, typing B sets oDestination.Name
                ' to B and replaces the selected item's text, so the loop below matches B.
                If txtLocationName.Text <> sOriginalName Then
                    Me.oDestination.Name = Me.txtLocationName.Text
                    Me.cboDestinations.Items(Me.cboDestinations.SelectedIndex) = Me.txtLocationName.Text
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, "K2.net Studio")
                ' Clearing DialogResult keeps the dialog open so the name can be corrected. No
                ' behaviour is chosen.
                Me.DialogResult = System.Windows.Forms.DialogResult.None
                Exit Sub
            End Try

            For Each CDestination In Me.oDestination.Parent
                If CDestination.Name = Me.cboDestinations.Text Then
                    ' cboSTB's index is applied to the matched destination's behaviour list. If
                    ' several siblings share the name, the last match wins.
                    Me.SelectedSendToBehaviour = CDestination.SendToBehaviours.Item(Me.cboSTB.SelectedIndex)
                End If
            Next

        ElseIf Not (Me.oDestinationQ Is Nothing) Then

            For Each CDestinationQueue In Me.oDestinationQ.Parent
                If CDestinationQueue.Name = Me.cboDestinations.Text Then
                    Me.SelectedSendToBehaviour = CDestinationQueue.SendToBehaviours.Item(Me.cboSTB.SelectedIndex)
                End If
            Next

            ' Replaces the loop's result with a lookup by position, taking cboDestinations'
            ' selected index as the index into Parent.
            Me.SelectedSendToBehaviour = Me.oDestinationQ.Parent.Item(Me.cboDestinations.SelectedIndex).SendToBehaviours.Item(Me.cboSTB.SelectedIndex)
        End If

    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Sets the caption and the prompt label in one call.
    ''' </summary>
    Public Sub New(ByVal Prompt As String, ByVal Title As String)
        MyBase.New()
        Me.InitializeComponent()
        Me.Text = Title
        Me.lblPrompt.Text = Prompt
    End Sub

#End Region

    Private Sub cboDestinations_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDestinations.SelectedIndexChanged
        Me.txtLocationName.Text = Me.cboDestinations.Text
        Me.sOriginalName = Me.cboDestinations.Text
    End Sub

    Private Sub txtLocationName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLocationName.Enter
        ' Typing then replaces the whole name rather than inserting into it.
        Me.txtLocationName.SelectAll()
    End Sub
End Class
