' A user control in which references are listed and edited by name. Add prompts for a name and
' appends a ReferenceObject holding only that name. Remove confirms with the user, deletes the
' file through SelectedList.RemoveFile and drops the entry from the collection and the list.
' PopulateList redraws the list from oRefCollection. The owning ReferencesManual assigns
' strReferenceFolder and oRefCollection before calling PopulateList, and Save reads the collection
' back. Clicking a column header toggles the sort direction.
Option Explicit On 
Option Strict Off

#Region " Imports "

Imports System
Imports SourceCode.K2PTI
Imports K2Studio
Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO
Imports System.DirectoryServices
Imports System.Runtime.InteropServices
Imports SourceCode.K2Utilities
Imports SourceCode.GACLib

#End Region

Public Class ReferencesManualControl
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Replaced in Initialize by the owner's collection; the owner reads this field on Save.
    ''' </summary>
    Public oRefCollection As ReferencesCollection = New ReferencesCollection
    Public oK2RefCollection As K2Studio.References
    Public oParent As K2PTI.IPTParent
    Public strReferenceFolder As String

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Dim oRefBrowse As frmReferenceBrowser = New frmReferenceBrowser
        Try

            ' InputBox returns an empty string on Cancel, so a cancelled or blank entry adds
            ' nothing.
            Dim str As String = Trim(InputBox("Reference Name:", "Manual Reference", ""))

            If str.Trim.Length > 0 Then
                ' Only Name is set, so FullName and GAC keep their defaults when the owner's Save
                ' passes them to the host. A repeated name is appended as a separate entry.
                Dim oRef As ReferenceObject = New ReferenceObject
                oRef.Name = str.Trim
                Me.oRefCollection.Add(oRef)
                PopulateList()
            End If

        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    Public Sub PopulateList()
        ' Clear also removes the columns, so the single 500-pixel column is added again on each
        ' call.
        Me.lstRef.Clear()
        Me.lstRef.Columns.Add("Component Name", 500, HorizontalAlignment.Left)

        For idx As Integer = 0 To Me.oRefCollection.Count - 1
            Dim item As New ListViewItem
            item.Text = Me.oRefCollection(idx).Name
            Me.lstRef.Items.Add(item)
        Next
    End Sub

    Private Function ValidDLLComObj(ByVal fileName As String, ByVal path As String) As Boolean
        Dim arrName As String
        arrName = fileName.Split(CType(".", Char))(1)

        For Each item As ListViewItem In Me.lstRef.Items
            If item.Text = fileName Then
                MsgBox("A reference to " & path & " could not be added. A reference to the component " & fileName & " already exists in this project", MsgBoxStyle.Critical, "K2.net Studio")
                Return False
            End If
        Next
        Return True
    End Function

    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        Dim oSelList As SelectedList = New SelectedList

        Try
            'Exception if nor item is selected
            If Me.lstRef.SelectedItems.Count < 1 Then
                MsgBox("Please select a row to be removed", MsgBoxStyle.OKOnly, "K2.net Studio")
                Exit Sub
            End If

            'Confirm if user is OK with removing the file
            Dim msgResult As MsgBoxResult = MsgBox("This item will be removed. Proceed?", MsgBoxStyle.OKCancel, "K2.net Studio")

            'If Ok Remove the item from the array then from the listbox
            If msgResult = MsgBoxResult.Ok Then
                ' An entry leaves the collection and the list only when RemoveFile reports
                ' success; entries that fail stay in both.
                For Each item As ListViewItem In Me.lstRef.SelectedItems
                    If oSelList.RemoveFile(Me.strReferenceFolder, item.Text) Then
                        ' Removes by the displayed text, which PopulateList set from each entry's
                        ' Name.
                        Me.oRefCollection.Remove(item.Text)
                        item.Remove()
                        ' Selecting the first remaining row lets Remove be used again at once;
                        ' when the list is empty the button is disabled instead.
                        If Me.lstRef.Items.Count > 0 Then
                            Me.lstRef.Items(0).Selected = True
                            Me.lstRef.Focus()
                        Else
                            Me.cmdRemove.Enabled = False
                        End If
                    End If
                Next
            End If

        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    Private Sub lstRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstRef.Click
        ' This handler only enables the button; it is disabled again only once the list becomes
        ' empty after a removal.
        If lstRef.SelectedItems.Count > 0 Then
            cmdRemove.Enabled = True
        End If
    End Sub

    Private Sub lstRef_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstRef.ColumnClick
        ' Any state other than Ascending, including the initial unsorted state, leads to an
        ' ascending sort, so the first header click sorts ascending.
        If lstRef.Sorting = SortOrder.Ascending Then
            lstRef.ListViewItemSorter = New ListViewItemComparerDesc(e.Column)
            lstRef.Sorting = SortOrder.Descending
        Else
            lstRef.ListViewItemSorter = New ListViewItemComparerAsc(e.Column)
            lstRef.Sorting = SortOrder.Ascending
        End If
        lstRef.Sort()
    End Sub

End Class
