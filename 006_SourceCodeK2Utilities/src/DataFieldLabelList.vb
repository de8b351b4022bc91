' Shows a process's field labels in a two-column list (label and K2String) and lets the user
' delete them. The constructor stores the process, adds the columns and fills the list.
' PopulateList rebuilds the list from GeneralMod.GetFieldLabels and disables Delete. Deleting from
' the context menu (first selected item) or the Delete button (every selected item) calls
' GeneralMod.DeleteFieldLabel, then reloads. Clicking an item enables Delete, and errors appear in
' message boxes.
Imports System.Security.Principal
Imports System.Runtime.InteropServices
Imports System.Xml
Imports K2Studio

Public Class DataFieldLabelList

    ''' <summary>
    ''' Process passed to every GeneralMod call; set once in the constructor.
    ''' </summary>
    Dim oProcess As K2Studio.Process

    Public Sub New(ByVal oProcess As K2Studio.Process)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Try
            Me.oProcess = oProcess

            ' Column order must match PopulateList, which puts the label in the item text and
            ' K2String in the first subitem.
            lstLabels.Columns.Add("Label", 200, HorizontalAlignment.Left)
            lstLabels.Columns.Add("K2String", 530, HorizontalAlignment.Left)

            Me.PopulateList()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    Public Sub PopulateList()

        Dim lstSubItem As ListViewItem
        Dim oNode As System.Xml.XmlNode

        Try

            lstLabels.Items.Clear()

            ' When this returns Nothing the list stays empty; a node lacking a Label or K2String
            ' attribute throws on .Value, which the catch below reports, leaving the list
            ' part-filled.
            Dim oNodeList As System.Xml.XmlNodeList = GeneralMod.GetFieldLabels(oProcess)

            If Not IsNothing(oNodeList) Then
                For Each oNode In oNodeList
                    lstSubItem = New ListViewItem(oNode.Attributes.Item("Label").Value)
                    lstSubItem.SubItems.Add(oNode.Attributes.Item("K2String").Value)
                    ' Deletion uses this Tag, not the displayed text, as the key passed to
                    ' DeleteFieldLabel.
                    lstSubItem.Tag = oNode.Attributes.Item("Label").Value
                    lstLabels.Items.Add(lstSubItem)
                Next
            End If

            ' A reload leaves nothing selected, so Delete stays off until a mouse-down on an item
            ' turns it on.
            cmdDelete.Enabled = False

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub lstLabels_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstLabels.ColumnClick
        ' One sort direction is shared by all columns: unless it is already Ascending, a click
        ' sorts ascending, and the next click on any column sorts descending.
        If lstLabels.Sorting = SortOrder.Ascending Then
            lstLabels.ListViewItemSorter = New ListViewItemComparerDesc(e.Column)
            lstLabels.Sorting = SortOrder.Descending
        Else
            lstLabels.ListViewItemSorter = New ListViewItemComparerAsc(e.Column)
            lstLabels.Sorting = SortOrder.Ascending
        End If
        lstLabels.Sort()
    End Sub

    Private Sub mnuDeleteLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeleteLabel.Click
        Try
            ' SelectedItems(0) throws when nothing is selected, caught below; only the first
            ' selected item is deleted here.
            If Not IsNothing(lstLabels.SelectedItems(0).Tag) Then
                If MsgBox("The selected item will be deleted, do you want to continue?", MsgBoxStyle.YesNo, "K2.net Studio") = MsgBoxResult.Yes Then
                    Call GeneralMod.DeleteFieldLabel(oProcess, lstLabels.SelectedItems(0).Tag)
                    Me.PopulateList()
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    Private Sub lstLabels_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstLabels.MouseDown
        Try
            ' GetItemAt returns Nothing over empty space, so clicks there neither open the menu
            ' nor enable Delete.
            Dim selectedItem As ListViewItem = lstLabels.GetItemAt(e.X, e.Y)
            If Not IsNothing(selectedItem) Then
                If e.Button = Windows.Forms.MouseButtons.Right Then
                    LabelContextMenu.Show(lstLabels, New Point(e.X, e.Y))
                End If
                cmdDelete.Enabled = True
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        ' Delete can stay enabled after the selection is cleared, so the selection is checked
        ' again here.
        If lstLabels.SelectedItems.Count = 0 Then
            MsgBox("Please select a Label to delete.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
            Exit Sub
        End If

        Dim lstSubItem As ListViewItem

        If MsgBox("The selected item(s) will be deleted, do you want to continue?", MsgBoxStyle.YesNo, "K2.net Studio") = MsgBoxResult.Yes Then
            ' There is no Try here, so a failing delete escapes the handler before the single
            ' reload runs.
            For Each lstSubItem In lstLabels.SelectedItems
                Call GeneralMod.DeleteFieldLabel(oProcess, lstSubItem.Tag)
            Next
            Me.PopulateList()
        End If
    End Sub
End Class
