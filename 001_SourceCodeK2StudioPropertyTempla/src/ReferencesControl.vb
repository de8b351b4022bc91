''' <summary>
''' Shows the names of the components in oRefCollection as a one-column list, and lets the user add
''' or remove references. Adding opens a modal frmReferenceBrowser that is handed this control, the
''' same collection and strReferenceFolder. When that dialog returns OK, the list is rebuilt from
''' the collection. Removing deletes each selected file from the TempLib subfolder of
''' strReferenceFolder first, and only then drops it from the collection and the list. RefsChanged
''' records that either kind of edit happened, and clicking a column header alternates the sort
''' direction.
''' </summary>
Public Class ReferencesControl
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The dialog gets this same instance, so any references it adds are read back by PopulateList.
    ''' </summary>
    Public oRefCollection As New ReferencesCollection()
    Public oK2RefCollection As K2Studio.References
    Public oParent As SourceCode.K2PTI.IPTParent
    Public strReferenceFolder As String
    ''' <summary>
    ''' Set to True after an OK from the add dialog or after any successful removal; this control
    ''' never resets it.
    ''' </summary>
    Public RefsChanged As Boolean = False

#Region "  Buttons  "

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Dim oGUI As New frmReferenceBrowser

        Try
            oGUI.oCallingForm = Me
            oGUI.oK2ReferenceCollection = oRefCollection
            oGUI.strReferencePath = strReferenceFolder

            If oGUI.ShowDialog = Windows.Forms.DialogResult.OK Then
                Call PopulateList()
                Me.RefsChanged = True
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        Finally
            ' Runs whether or not the dialog threw, so the form is always disposed.
            oGUI.Dispose()
            oGUI = Nothing
        End Try
    End Sub

#End Region

#Region "  Private methods  "

    ' ==============================================================
    Public Sub PopulateList()
        Dim lvItem As ListViewItem
        Dim intLoop As Integer

        ' Clear also removes the columns, which is why the header column is added again below;
        ' without that the list would show no column.
        lstRef.Clear()

        'Re-populate
        lstRef.Columns.Add("Component Name", 500, HorizontalAlignment.Left)
        ' An empty collection leaves just the header.
        For intLoop = 0 To oRefCollection.Count - 1
            lvItem = New ListViewItem
            lvItem.Text = oRefCollection.Item(intLoop).Name
            lstRef.Items.Add(lvItem)
        Next

        lvItem = Nothing

    End Sub

#End Region

#Region "  Private functions  "

    Private Function ValidDLLComObj(ByVal fileName As String, ByVal path As String) As Boolean

        Dim fileType As String = fileName.Split(Chr(46))(1)
        If fileType = "exe" Then
        End If

        Dim lst As ListViewItem
        ' A name matches only when the list text is exactly equal to fileName, including case.
        For Each lst In lstRef.Items
            If lst.Text = fileName Then
                MsgBox("A reference to " & path & " could not be added. A reference to the component " & fileName & " already exists in this project", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "K2.net Studio")
                Return False
            End If
        Next
        lst = Nothing

        Return True
    End Function
    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        Dim l As ListViewItem
        Dim o As New SelectedList
        Try
            If Me.lstRef.SelectedItems.Count < 1 Then
                MsgBox("Please select a row to be removed", MsgBoxStyle.OkOnly, "K2.net Studio")
            Else
                Dim intResult As MsgBoxResult = MsgBox("These item(s) will be removed. Proceed?", MsgBoxStyle.OkCancel, "K2.net Studio")
                If intResult = MsgBoxResult.Ok Then
                    For Each l In Me.lstRef.SelectedItems
                        ' The file is removed before anything else; if RemoveFile returns False,
                        ' the collection and the list keep that item.
                        If o.RemoveFile(Me.strReferenceFolder & "\TempLib", l.Text) Then
                            Me.oRefCollection.Remove(l.Text)
                            l.Remove()
                            Me.RefsChanged = True
                            If Me.lstRef.Items.Count > 0 Then
                                Me.lstRef.Items(0).Selected = True
                                Me.lstRef.Focus()
                            Else
                                ' Once the list is empty the button stays disabled until
                                ' lstRef_Click sees a selection again.
                                Me.cmdRemove.Enabled = False
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub
#End Region

    Private Sub lstRef_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstRef.Click
        If lstRef.SelectedItems.Count > 0 Then
            cmdRemove.Enabled = True
        End If
    End Sub

    Private Sub lstRef_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstRef.ColumnClick
        ' The direction flips from the current Sorting, so from None or Descending the first click
        ' sorts ascending, and the next click sorts descending.
        If lstRef.Sorting = SortOrder.Ascending Then
            lstRef.ListViewItemSorter = New K2Utilities.ListViewItemComparerDesc(e.Column)
            lstRef.Sorting = SortOrder.Descending
        Else
            lstRef.ListViewItemSorter = New K2Utilities.ListViewItemComparerAsc(e.Column)
            lstRef.Sorting = SortOrder.Ascending
        End If
        lstRef.Sort()
    End Sub
End Class
