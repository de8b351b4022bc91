''' <summary>
''' A user control that keeps a list view of data fields, one row per field, with seven sub-items:
''' name, type, value, metadata and three Y/N flags. Rows arrive through addToGrid, through a
''' frmVariable dialog opened in add mode, or through an import dialog built from the parent object.
''' Existing rows are edited in the same dialog or removed as the current selection. Selection
''' handlers turn the Edit and Remove buttons on and off. DisplayFormOnEdit reads sub-items back by
''' index 0 to 6, so it depends on the order addToGrid uses.
''' </summary>
Public Class DataFieldControl
    ''' <summary>
    ''' Set by the host. Import acts only when this holds a K2Studio.Process or a K2Studio.Activity;
    ''' for Nothing or any other object it does nothing.
    ''' </summary>
    Public oDataFieldParent As Object

    ''' <summary>
    ''' Both buttons start disabled because nothing is selected yet; the selection handlers enable
    ''' them later.
    ''' </summary>
    Private Sub DataFieldControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AddHeaders()
        cmdRemove.Enabled = False
        cmdEdit.Enabled = False
    End Sub

    ''' <summary>
    ''' Builds one row with its sub-items in a fixed order. The three flag strings are stored as
    ''' given, and DisplayFormOnEdit treats only "Y" (after trimming) as checked.
    ''' </summary>
    Public Sub addToGrid(ByVal name As String, ByVal type As String, ByVal value As String, ByVal metadata As String, ByVal HiddenField As String, ByVal AuditTrail As String, ByVal DataOnDemand As String)
        Dim oListViewItem As New ListViewItem
        Dim oDate As Date
        oListViewItem.Text = name

        oListViewItem.SubItems.Add(type)

        ' The type match ignores case here, but DisplayFormOnEdit matches "Date" exactly. An empty
        ' value skips formatting and is stored as empty text.
        If type.ToLower = "date" And value.Length > 0 Then
            Try
                ' The string is converted to Date implicitly. Text that cannot convert throws, and
                ' the catch stores the raw text instead.
                oDate = value
                ' Shows the value as day, abbreviated month and four-digit year, then 12-hour time
                ' with an AM/PM designator. DisplayFormOnEdit converts this text back into the
                ' pickers.
                oListViewItem.SubItems.Add(Format(oDate.Date, "dd MMM yyyy") & " " & Format(oDate, "hh:mm:ss tt"))
            Catch
                'The date might be invalid, i.e cannot be parsed deliberately into a date
                oListViewItem.SubItems.Add(value)
            End Try
        Else
            oListViewItem.SubItems.Add(value)
        End If

        oListViewItem.SubItems.Add(metadata)

        oListViewItem.SubItems.Add(HiddenField)

        oListViewItem.SubItems.Add(AuditTrail)

        oListViewItem.SubItems.Add(DataOnDemand)

        lstData.Items.Add(oListViewItem)

    End Sub

    ''' <summary>
    ''' Names, types, values and metadata are left-aligned. The three Y/N flag columns are centred.
    ''' </summary>
    Private Sub AddHeaders()

        lstData.Columns.Add("Name", 150, System.Windows.Forms.HorizontalAlignment.Left)
        lstData.Columns.Add("Type", 100, System.Windows.Forms.HorizontalAlignment.Left)
        lstData.Columns.Add("Value", 100, System.Windows.Forms.HorizontalAlignment.Left)
        lstData.Columns.Add("Metadata", 170, System.Windows.Forms.HorizontalAlignment.Left)
        lstData.Columns.Add("Hidden Field", 100, System.Windows.Forms.HorizontalAlignment.Center)
        lstData.Columns.Add("Audit Trail", 100, System.Windows.Forms.HorizontalAlignment.Center)
        lstData.Columns.Add("Data on Demand", 100, System.Windows.Forms.HorizontalAlignment.Center)

    End Sub

    ''' <summary>
    ''' Opens the dialog in add mode with "String" as the type and audit trail pre-checked. The
    ''' dialog also gets the list and supplies the finished row in oListViewItem, which is appended
    ''' only when it returns OK.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Dim oTemp As New frmVariable

        oTemp.bAdd = True
        oTemp.oListViewItemList = lstData
        oTemp.cmbData.SelectedIndex = oTemp.cmbData.FindStringExact("String")
        oTemp.chkAuditTrail.Checked = True
        If oTemp.ShowDialog = DialogResult.OK Then
            lstData.Items.Add(oTemp.oListViewItem)
        End If
        oTemp.Dispose()
        oTemp = Nothing

    End Sub

    ''' <summary>
    ''' Both guards show a message and leave before any dialog opens.
    ''' </summary>
    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click

        If lstData.Items.Count < 1 Then
            MsgBox("No variables have been added", MsgBoxStyle.OkOnly, "K2.net Studio")
            Exit Sub
        End If
        If lstData.SelectedItems.Count < 1 Then
            MsgBox("Please select a row", MsgBoxStyle.OkOnly, "K2.net Studio")
            Exit Sub
        End If
        DisplayFormOnEdit()


    End Sub

    ''' <summary>
    ''' Opens one modal dialog for each selected row in turn. A double-click can reach here with
    ''' several rows selected even though the Edit button cannot. The row itself goes to the dialog
    ''' as oListEditViewItem, and the dialog's result is not checked here.
    ''' </summary>
    Private Sub DisplayFormOnEdit()
        Dim frmTemp As frmVariable
        Dim lvi As ListViewItem
        Dim objEx As Exception
        Dim strItem As String
        Dim ilv As IEnumerator

        Try
            frmTemp = New frmVariable()
            frmTemp.oListViewItemList = lstData
            ilv = lstData.SelectedItems.GetEnumerator
            While ilv.MoveNext()
                lvi = CType(ilv.Current(), ListViewItem)
                frmTemp.txtName.Text = lvi.SubItems(0).Text
                frmTemp.cmbData.Text = lvi.SubItems(1).Text
                strItem = frmTemp.cmbData.Text
                ' Fills only the control that matches the type text. An unrecognised type leaves
                ' every value control at its default.
                Select Case strItem
                    Case "Boolean"
                        frmTemp.cboBoolean.SelectedIndex = frmTemp.cboBoolean.FindStringExact(lvi.SubItems(2).Text)
                    Case "Date"
                        ' An empty date value checks the empty-date box and disables the date
                        ' picker.
                        If lvi.SubItems(2).Text.Length = 0 Then
                            If lvi.SubItems(2).Text.Length = 0 Then
                                frmTemp.chkEmptyDate.Checked = True
                                frmTemp.DateTimePicker.Enabled = False
                            End If
                        Else
                            frmTemp.chkEmptyDate.Checked = False
                            frmTemp.DateTimePicker.Enabled = True
                            frmTemp.TimePicker.Enabled = True
                            ' Assigning the text converts it to Date implicitly. Text that does
                            ' not convert throws, the catch below shows its message, and any
                            ' remaining selected rows are skipped.
                            frmTemp.DateTimePicker.Value = lvi.SubItems(2).Text
                            frmTemp.TimePicker.Value = lvi.SubItems(2).Text
                        End If
                    ' All four numeric types share one text box.
                    Case "Decimal", "Double", "Integer", "Long"
                        frmTemp.txtNumeric.Text = lvi.SubItems(2).Text
                    Case "String"
                        frmTemp.txtInitialValue.Text = lvi.SubItems(2).Text
                    Case "Binary"
                        frmTemp.txtInitialValue.Text = lvi.SubItems(2).Text
                End Select
                frmTemp.txtMetadata.Text = lvi.SubItems(3).Text
                frmTemp.oListEditViewItem = lvi

                ' A flag counts as set only when its trimmed text is exactly "Y". Anything else,
                ' including empty text, clears the box.
                If lvi.SubItems(4).Text.Trim = "Y" Then
                    frmTemp.chkHiddenField.Checked = True
                Else
                    frmTemp.chkHiddenField.Checked = False
                End If

                If lvi.SubItems(5).Text.Trim = "Y" Then
                    frmTemp.chkAuditTrail.Checked = True
                Else
                    frmTemp.chkAuditTrail.Checked = False
                End If

                If lvi.SubItems(6).Text.Trim = "Y" Then
                    frmTemp.chkDataOnDemand.Checked = True
                Else
                    frmTemp.chkDataOnDemand.Checked = False
                End If
                frmTemp.bAdd = False
                frmTemp.ShowDialog()
                frmTemp.Dispose()
                frmTemp = Nothing
            End While

        Catch ex As Exception
            ' One failure ends the whole loop; the message is shown as information.
            objEx = ex
            MsgBox(objEx.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try

    End Sub

    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click

        ' With nothing selected, the user is told and no confirmation is asked.
        If lstData.SelectedItems.Count < 1 Then
            MsgBox("Please select a row to be removed", MsgBoxStyle.OkOnly, "K2.net Studio")
            Exit Sub
        End If
        Dim buttonResult As MsgBoxResult
        ' One confirmation covers every selected row at once.
        buttonResult = MsgBox("These item(s) will be removed. Proceed?", MsgBoxStyle.OkCancel, "K2.net Studio")
        If buttonResult = MsgBoxResult.Ok Then
            Dim ilv As IEnumerator = lstData.SelectedItems.GetEnumerator
            Dim lvi As ListViewItem
            While ilv.MoveNext()
                lvi = CType(ilv.Current(), ListViewItem)
                lvi.Remove()
            End While

        End If

    End Sub

    Private Sub lstData_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstData.DoubleClick
        DisplayFormOnEdit()
    End Sub

    ''' <summary>
    ''' Same rule as the selection handler below. Several rows allow Remove only, exactly one allows
    ''' both buttons, and none allows neither.
    ''' </summary>
    Private Sub lstData_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstData.Click
        If lstData.SelectedItems.Count > 1 Then
            cmdRemove.Enabled = True
            cmdEdit.Enabled = False
        ElseIf lstData.SelectedItems.Count = 1 Then
            cmdRemove.Enabled = True
            cmdEdit.Enabled = True
        Else
            cmdRemove.Enabled = False
            cmdEdit.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Fires on every selection change, so keyboard selection updates the buttons too, not just
    ''' clicks.
    ''' </summary>
    Private Sub lstData_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstData.SelectedIndexChanged
        If lstData.SelectedItems.Count > 1 Then
            cmdRemove.Enabled = True
            cmdEdit.Enabled = False
        ElseIf lstData.SelectedItems.Count = 1 Then
            cmdRemove.Enabled = True
            cmdEdit.Enabled = True
        Else
            cmdRemove.Enabled = False
            cmdEdit.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Each header click flips the order: ascending becomes descending, and any other state becomes
    ''' ascending. The comparer gets the clicked column's index.
    ''' </summary>
    Private Sub lstData_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstData.ColumnClick
        If lstData.Sorting = SortOrder.Ascending Then
            lstData.ListViewItemSorter = New K2Utilities.ListViewItemComparerDesc(e.Column)
            lstData.Sorting = SortOrder.Descending

        Else
            lstData.ListViewItemSorter = New K2Utilities.ListViewItemComparerAsc(e.Column)
            lstData.Sorting = SortOrder.Ascending


        End If
        ' Sort is called explicitly so the new comparer is applied straight away.
        lstData.Sort()


    End Sub


    ''' <summary>
    ''' Builds the import dialog from the parent with the DataFields import type, False and this
    ''' list, then calls AddFields only when the dialog returns OK. Any exception is shown as a
    ''' critical message.
    ''' </summary>
    Private Sub cmdImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImport.Click
        Try
            If IsNothing(oDataFieldParent) = False Then
                If TypeOf (oDataFieldParent) Is K2Studio.Process Then
                    Dim oProc As K2Studio.Process
                    oProc = oDataFieldParent
                    Dim oDataImportParent As New K2Utilities.DataFieldImportParent(oProc, K2Utilities.DataFieldImportObject.DataImportType.DataFields, False, Me.lstData)

                    If oDataImportParent.ShowDialog = DialogResult.OK Then

                        oDataImportParent.oDataImport.AddFields()

                    End If
                ElseIf TypeOf (oDataFieldParent) Is K2Studio.Activity Then
                    Dim oActivity As K2Studio.Activity
                    oActivity = oDataFieldParent
                    Dim oDataImportParent As New K2Utilities.DataFieldImportParent(oActivity, K2Utilities.DataFieldImportObject.DataImportType.DataFields, False, Me.lstData)

                    If oDataImportParent.ShowDialog = DialogResult.OK Then
                        oDataImportParent.oDataImport.AddFields()
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "K2.net Studio")
        End Try

    End Sub
End Class
