' Lets the user view and edit, for each export server, a table of name-to-replacement string
' entries kept in the shared oExportServers collection that the caller supplies. Choosing a server
' in the combo box refills the list view from that server's StringTableEntries. Add, edit and
' remove each open a child dialog, and a checkbox in that dialog decides whether the change goes
' to the selected server only or to all servers. Entries are keyed by their trimmed, lowercased
' name, so lookups lowercase the displayed text. After every change the list is rebuilt, and Edit
' and Remove stay enabled only while a row is selected.
Option Strict Off
Option Explicit On
Imports System.io
Public Class frmStringSheet
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' The caller sets this before showing the form; every read and write in the form goes through
	''' it, so edits land in the caller's collection directly.
	''' </summary>
	Public oExportServers As ExportServers
    ''' <summary>
    ''' Shared cursor that serves both as the selected server and as the loop variable of several
    ''' For Each loops; methods reassign it before use, so after a loop it may hold the last server
    ''' iterated rather than the selected one.
    ''' </summary>
    Private oExportServer As ExportServer
    Private oStringTableEntry As StringTableEntry
	
	Private Sub Cancel_cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_cmd.Click
		Close()
	End Sub
	
	''' <summary>
	''' Closes the modal form with OK; entries were already written into oExportServers, so Cancel
	''' does not undo them.
	''' </summary>
	Private Sub OK_cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_cmd.Click
        DialogResult = System.Windows.Forms.DialogResult.OK
	End Sub
	
	Private Sub frmStringSheet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Try
			
			'Load Servers from the ExportServersCollection
			PopulateDropDown()
			' Setting index 0 raises SelectedIndexChanged, which fills the list for the first
			' server; with no servers Add is disabled as well, since adding needs a selected
			' server.
			If cmbServers.Items.Count > 0 Then
				cmbServers.SelectedIndex = 0
			Else
				cmdRemove.Enabled = False
				cmdEdit.Enabled = False
				cmdAdd.Enabled = False
			End If
		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "K2.net Studio")
		End Try
	End Sub
	
	Public Sub PopulateDropDown()
		Try
			' Clearing first lets repeated calls refill the combo without duplicating names; when
			' oExportServers is Nothing the combo simply stays empty.
			cmbServers.Items.Clear()
			If Not IsNothing(oExportServers) Then
				For Each oExportServer In oExportServers.ExportServers.Values
					cmbServers.Items.Add(oExportServer.Name)
				Next oExportServer
			End If
			
		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "K2.net Studio")
		End Try
	End Sub
	
	
	Public Sub PopulateStringTableEntries(ByVal ServerName As String)
		Try
			Dim oListViewItem As System.Windows.Forms.ListViewItem
			lstString.Items.Clear()
			oExportServer = Nothing
			oExportServer = oExportServers.ExportServers(ServerName)
			
            If Not IsNothing(oExportServer) Then
                For Each oStringTableEntry In oExportServer.StringTableEntries.Values
                    ' The name goes in the first column and ReplaceWith in the sub-item, both
                    ' trimmed, so the first column lowercased gives the key, e.g. "MyHost" maps to
                    ' "myhost".
                    oListViewItem = New System.Windows.Forms.ListViewItem(oStringTableEntry.Name.Trim)
                    oListViewItem.SubItems.Add(oStringTableEntry.ReplaceWith.Trim)
                    lstString.Items.Add(oListViewItem)
                Next oStringTableEntry
            End If
			
			'Disable the buttons depending on whether there're any items or not
			EnableDisableControls()
		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "K2.net Studio")
		End Try
	End Sub
	
	
	''' <summary>
	''' An edit may rename the entry, so the old key is removed and a new entry is added under the
	''' new lowercase key instead of updating in place.
	''' </summary>
	Public Sub DisplayFormOnEdit()
        Try
            If lstString.SelectedItems.Count = 0 Then
                MsgBox("Please select a String Table Entry to Edit", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "K2.net Studio")
                Exit Sub
            Else
                Dim frmNewStrTableEntry As New frmStrTableEntry

                oExportServer = Nothing
                oExportServer = oExportServers.ExportServers(cmbServers.Text)
                frmNewStrTableEntry.bAdd = False 'This is not called from Add
                If Not IsNothing(oExportServer) Then

                    ' The row text is already trimmed, so lowercasing it reproduces the key the
                    ' entry was stored under.
                    Dim oSSEntry As StringTableEntry = CType(oExportServer.StringTableEntries(lstString.SelectedItems(0).Text.ToLower), StringTableEntry)
                    If Not IsNothing(oSSEntry) Then
                        frmNewStrTableEntry.oExportServer = oExportServer
                        frmNewStrTableEntry.InitialValue = oSSEntry.Name
                        frmNewStrTableEntry.Replace = oSSEntry.ReplaceWith

                        If frmNewStrTableEntry.ShowDialog() = DialogResult.OK Then
                            'If user hits Ok then ensure the updates are done so we won't be left with dirty cache
                            If frmNewStrTableEntry.chkUpdateEntry.Checked Then
                                'Clear the Cache of the previous entry and populate the new one for all servers
                                oExportServer = Nothing
                                ' With the box ticked, only servers that already hold an entry of
                                ' the old name are rewritten; servers without it are left alone,
                                ' unlike Add, which sets the entry on every server.
                                For Each oExportServer In oExportServers.ExportServers.Values
                                    If Not IsNothing(oExportServer.StringTableEntries(oSSEntry.Name.ToLower)) Then
                                        oExportServer.StringTableEntries.Remove(oSSEntry.Name.Trim.ToLower)
                                        oExportServer.StringTableEntries.Add(frmNewStrTableEntry.txtName.Text.Trim.ToLower, New StringTableEntry(frmNewStrTableEntry.txtName.Text.Trim, frmNewStrTableEntry.txtReplace.Text.Trim))
                                    End If
                                Next oExportServer
                            Else 'Just update in the History
                                ' Unticked, only the server chosen in the combo box is changed.
                                oExportServer.StringTableEntries.Remove(oSSEntry.Name.Trim.ToLower)
                                oExportServer.StringTableEntries.Add(frmNewStrTableEntry.txtName.Text.Trim.ToLower, New StringTableEntry(frmNewStrTableEntry.txtName.Text.Trim, frmNewStrTableEntry.txtReplace.Text.Trim))
                            End If

                            'Reload the Listview
                            PopulateStringTableEntries(cmbServers.Text)
                        End If
                    End If
                End If
            End If

            'Disable the buttons depending on whether there're any items or not
            EnableDisableControls()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub
	
	Private Sub EnableDisableControls()
		Try
			Dim item As System.Windows.Forms.ListViewItem
			Dim bItemSelected As Boolean
			
			bItemSelected = False
			' The flag turns True if any row is selected.
			For	Each item In lstString.SelectedItems
				bItemSelected = True
			Next item
			' Edit and Remove need both a non-empty list and a selected row.
			If lstString.Items.Count = 0 Or bItemSelected = False Then
				cmdRemove.Enabled = False
				cmdEdit.Enabled = False
			Else
				cmdRemove.Enabled = True
				cmdEdit.Enabled = True
			End If
		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "K2.net Studio")
		End Try
	End Sub
	
	Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Try
            Dim frmNewStrTableEntry As New frmStrTableEntry
            oExportServer = Nothing
            ' The dialog gets the current server; if the combo text names no server, no dialog is
            ' shown and nothing changes.
            oExportServer = oExportServers.ExportServers(cmbServers.Text)
            frmNewStrTableEntry.bAdd = True
            If Not IsNothing(oExportServer) Then
                frmNewStrTableEntry.oExportServer = oExportServer

                ' With the checkbox ticked, the new entry is set on every server under the same
                ' lowercase key, replacing a server's entry of that name.
                If frmNewStrTableEntry.ShowDialog() = DialogResult.OK Then
                    'If user hits Ok then ensure the updates are done for all servers
                    If frmNewStrTableEntry.chkUpdateEntry.Checked Then
                        'Add the new entry for all servers
                        oExportServer = Nothing
                        For Each oExportServer In oExportServers.ExportServers.Values
                            oExportServer.StringTableEntries(frmNewStrTableEntry.txtName.Text.Trim.ToLower) = New StringTableEntry(frmNewStrTableEntry.txtName.Text.Trim, frmNewStrTableEntry.txtReplace.Text.Trim)
                        Next oExportServer
                    Else
                        ' Unticked, the entry goes only to the selected server, through Add rather
                        ' than the indexer assignment used in the loop above.
                        oExportServer.StringTableEntries.Add(frmNewStrTableEntry.txtName.Text.Trim.ToLower, New StringTableEntry(frmNewStrTableEntry.txtName.Text.Trim, frmNewStrTableEntry.txtReplace.Text.Trim))
                    End If
                    'Reload the listview box by re-reading from the cache
                    PopulateStringTableEntries(cmbServers.Text)
                End If
            End If

            'Disable the buttons depending on whether there're any items or not
            EnableDisableControls()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
	End Sub
	
	Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click
		
		DisplayFormOnEdit()
		
	End Sub
	
	Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
		
		RemoveSS()
		
	End Sub
	
	
	Private Sub RemoveSS()
		
		Dim oRemovefrm As New frmStrTableEntryDelete
		Dim oListItem As System.Windows.Forms.ListViewItem
		
		' With nothing selected, only a message box is shown; style 0 gives a plain OK button.
		If lstString.SelectedItems.Count < 1 Then
			MsgBox("Please select a row to be removed.", 0, "K2.net Studio")
		Else
			If oRemovefrm.ShowDialog = DialogResult.OK Then
				
				'OK - let's remove the entries
				oExportServer = Nothing
				' Looked up before the loop; the checkbox value is the same for every row, so the
				' inner loop's reuse of oExportServer never reaches the single-server branch.
				oExportServer = oExportServers.ExportServers(cmbServers.Text)
				
                ' Each selected row is removed by its lowercase key, from every server when Remove
                ' All is ticked, otherwise from the selected server only.
                For Each oListItem In lstString.SelectedItems
                    'Remove entire history and all servers
                    If oRemovefrm.chkRemoveAll.Checked Then
                        oExportServer = Nothing
                        For Each oExportServer In oExportServers.ExportServers.Values
                            oExportServer.StringTableEntries.Remove(oListItem.Text.Trim.ToLower)
                        Next oExportServer
                        'Just remove from the cache
                    Else
                        If Not IsNothing(oExportServer) Then
                            oExportServer.StringTableEntries.Remove(oListItem.Text.Trim.ToLower)
                        End If
                    End If
                Next oListItem

				
				'Reload the Listview
				PopulateStringTableEntries(cmbServers.Text)
            End If
			
		End If
		'Disable the buttons depending on whether there're any items or not
		EnableDisableControls()
	End Sub
	
	Private Sub lstString_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstString.DoubleClick
		'Same action as Edit Click
		DisplayFormOnEdit()
	End Sub
	
	''' <summary>
	''' Every change of server reloads the list from the collection.
	''' </summary>
	Private Sub cmbServers_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbServers.SelectedIndexChanged
		PopulateStringTableEntries(cmbServers.Text)
	End Sub
	
	Private Sub lstString_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstString.Click
		'Disable the buttons depending on whether there're any items or not
		EnableDisableControls()
	End Sub
	
	Private Sub lstString_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstString.SelectedIndexChanged
		'Disable the buttons depending on whether there're any items or not
		EnableDisableControls()
	End Sub
	
	Private Sub lstString_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstString.KeyDown
		Try
			' Any exception from RemoveSS is swallowed by the empty Catch here, since RemoveSS has
			' no handler of its own.
			Select Case e.KeyValue
				Case 46
					'Delete key
					RemoveSS()
			End Select
		Catch
		End Try
	End Sub
	
    Private Sub Help_cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Help_cmd.Click

        Dim oAssembly As System.Reflection.Assembly
        Dim intPos As Integer
        Dim strLoadPath As String

        oAssembly = Reflection.Assembly.GetExecutingAssembly()
        ' Cutting at the last backslash keeps the folder, e.g. "C:\App\bin\Tool.dll" becomes
        ' "C:\App\bin"; the help file is then looked up in the sibling Help folder and opened with
        ' the hh viewer.
        strLoadPath = oAssembly.Location
        intPos = strLoadPath.LastIndexOf("\")
        strLoadPath = strLoadPath.Substring(0, intPos)

        Try
            strLoadPath = "hh " + strLoadPath + "\..\Help\K22003.chm"
            Shell(strLoadPath, AppWinStyle.MaximizedFocus)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub lstString_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstString.ColumnClick

        ' The first click finds Sorting not Ascending and sorts ascending; after that each click
        ' on any column flips the direction, and the chosen comparer sorts by the clicked column
        ' index.
        If lstString.Sorting = SortOrder.Ascending Then
            lstString.ListViewItemSorter = New ListViewItemComparerDesc(e.Column)
            lstString.Sorting = SortOrder.Descending
        Else
            lstString.ListViewItemSorter = New ListViewItemComparerAsc(e.Column)
            lstString.Sorting = SortOrder.Ascending
        End If
        lstString.Sort()

    End Sub
End Class
