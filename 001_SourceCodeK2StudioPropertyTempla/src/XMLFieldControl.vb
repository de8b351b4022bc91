' Keeps a grid of XML data field definitions, each row holding a name, schema, metadata, Hidden
' Field, Audit Trail and Data On Demand flags, and an XSLT definition. Rows come in through
' addToGrid from outside, through the XMLFieldDetails or AddColumn dialogs, or through an import
' dialog when the parent object is a process or activity. Editing sends rows whose schema begins
' with a DataGrid schema tag to AddColumn and all others to XMLFieldDetails, handing each dialog
' both the row and the grid. Every path depends on the sub-item order matching the column order
' set in AddHeaders.
Option Strict Off
Option Explicit On
Imports SourceCode.K2Utilities

Public Class XMLFieldControl
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    'Data Fields Grid Control

    Public oDataFieldParent As Object

    ''' <summary>
    ''' Headers are added once, on load. Edit and Remove start disabled because no row is selected
    ''' yet.
    ''' </summary>
    Private Sub DataFieldControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Add Headers for the Grid
        Call AddHeaders()

        cmdRemove.Enabled = False
        cmdEdit.Enabled = False

    End Sub

    ''' <summary>
    ''' The argument order fixes sub-item indexes 0 to 6, which DisplayFormOnEdit reads back by
    ''' position. The three flags count as checked only when their trimmed text is "Y", so " Y " is
    ''' checked and "y" or "Yes" is not.
    ''' </summary>
    Public Sub addToGrid(ByVal strName As String, ByVal strSchema As String, ByVal strMetaData As String, ByVal HiddenField As String, ByVal AuditTrail As String, ByVal DataOnDemand As String, ByVal strXSLT As String)
        Try
            Dim oListItem As New ListViewItem
            oListItem.Text = strName
            oListItem.SubItems.Add(strSchema)
            oListItem.SubItems.Add(strMetaData)
            oListItem.SubItems.Add(HiddenField)
            oListItem.SubItems.Add(AuditTrail)
            oListItem.SubItems.Add(DataOnDemand)
            oListItem.SubItems.Add(strXSLT)
            lstData.Items.Add(oListItem)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' Column order must match the sub-item order written in addToGrid and read in
    ''' DisplayFormOnEdit, because index 3 is read as Hidden Field, 4 as Audit Trail, 5 as Data On
    ''' Demand and 6 as XSLT.
    ''' </summary>
    Private Sub AddHeaders()
        'Add Headers for the Grid
        lstData.Columns.Add("Name", 150, HorizontalAlignment.Left)
        lstData.Columns.Add("Schema", 450, HorizontalAlignment.Left)
        lstData.Columns.Add("MetaData", 450, HorizontalAlignment.Left)
        lstData.Columns.Add("Hidden Field", 100, HorizontalAlignment.Center)
        lstData.Columns.Add("Audit Trail", 100, HorizontalAlignment.Center)
        lstData.Columns.Add("Data On Demand", 100, HorizontalAlignment.Center)
        lstData.Columns.Add("XSLT Definition", 100, HorizontalAlignment.Left)
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Try
            Dim oDataFieldDetails As New XMLFieldDetails
            oDataFieldDetails.bAdd = True
            oDataFieldDetails.oListView = lstData

            ' New fields start with Audit Trail checked, the same default that cmdAddCols_Click
            ' uses.
            oDataFieldDetails.chkAuditTrail.Checked = True

            ' The row the dialog built is added only when the dialog returns OK, so a cancelled
            ' dialog leaves the grid unchanged.
            If oDataFieldDetails.ShowDialog = Windows.Forms.DialogResult.OK Then
                lstData.Items.Add(oDataFieldDetails.oListViewItem)
            End If
            oDataFieldDetails.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click
        ' These guards cover only the button path. Double-click calls DisplayFormOnEdit directly,
        ' and with no selection its loop body simply never runs.
        If lstData.Items.Count < 1 Then
            MsgBox("No variables have been added", , "K2.net Studio")
            Exit Sub
        ElseIf lstData.SelectedItems.Count < 1 Then
            MsgBox("Please select a row", , "K2.net Studio")
            Exit Sub
        End If

        Call DisplayFormOnEdit()
    End Sub

    Private Sub DisplayFormOnEdit()
        Try
            Dim oListViewItem As ListViewItem

            ' Opens one modal dialog for each selected row, in turn. The Edit button is enabled
            ' only for a single selection, so more than one dialog appears only by other paths.
            For Each oListViewItem In lstData.SelectedItems
                ' The literal is exactly 24 characters, so the test is a case-sensitive prefix
                ' match. Strings.Left returns a shorter schema whole, so such a schema fails the
                ' test and opens in XMLFieldDetails.
                If Strings.Left(oListViewItem.SubItems(1).Text, 24) = "<xs:schema id=""DataGrid""" Then
                    Dim xdfTemp As New AddColumn
                    ' AddColumn receives only the name, schema and the three flags. Metadata and
                    ' XSLT are not passed on this path.
                    xdfTemp.Add = False
                    xdfTemp.DataName = oListViewItem.SubItems(0).Text
                    xdfTemp.Schema = oListViewItem.SubItems(1).Text

                    If oListViewItem.SubItems(3).Text.Trim = "Y" Then
                        xdfTemp.chkHiddenField.Checked = True
                    Else
                        xdfTemp.chkHiddenField.Checked = False
                    End If

                    If oListViewItem.SubItems(4).Text.Trim = "Y" Then
                        xdfTemp.chkAuditTrail.Checked = True
                    Else
                        xdfTemp.chkAuditTrail.Checked = False
                    End If

                    If oListViewItem.SubItems(5).Text.Trim = "Y" Then
                        xdfTemp.chkDataOnDemand.Checked = True
                    Else
                        xdfTemp.chkDataOnDemand.Checked = False
                    End If

                    ' The dialog gets the row and the grid itself, and is disposed after
                    ' ShowDialog returns whatever the result.
                    xdfTemp.oListViewEditItem = oListViewItem
                    xdfTemp.oListView = lstData
                    xdfTemp.ShowDialog()
                    xdfTemp.Dispose()
                Else
                    Dim xdfTemp As New XMLFieldDetails
                    xdfTemp.oListView = lstData
                    xdfTemp.txtName.Text = oListViewItem.SubItems(0).Text
                    xdfTemp.txtSchema.Text = oListViewItem.SubItems(1).Text
                    xdfTemp.txtMetaData.Text = oListViewItem.SubItems(2).Text

                    If oListViewItem.SubItems(3).Text.Trim = "Y" Then
                        xdfTemp.chkHiddenField.Checked = True
                    Else
                        xdfTemp.chkHiddenField.Checked = False
                    End If

                    If oListViewItem.SubItems(4).Text.Trim = "Y" Then
                        xdfTemp.chkAuditTrail.Checked = True
                    Else
                        xdfTemp.chkAuditTrail.Checked = False
                    End If

                    If oListViewItem.SubItems(5).Text.Trim = "Y" Then
                        xdfTemp.chkDataOnDemand.Checked = True
                    Else
                        xdfTemp.chkDataOnDemand.Checked = False
                    End If

                    xdfTemp.txtMetaData.Text = oListViewItem.SubItems(2).Text
                    xdfTemp.txtXSLTDefinition.Text = oListViewItem.SubItems(6).Text

                    xdfTemp.oListViewEditItem = oListViewItem
                    ' bAdd False puts the shared details dialog in edit mode, the opposite of
                    ' cmdAdd_Click.
                    xdfTemp.bAdd = False
                    xdfTemp.ShowDialog()
                    xdfTemp.Dispose()
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        ' Removal needs at least one selected row and an OK on the confirmation. Cancel leaves
        ' every row in place.
        If lstData.SelectedItems.Count < 1 Then
            MsgBox("Please select a row to be removed", , "K2.net Studio")
            Exit Sub
        Else
            Dim ans As MsgBoxResult
            Dim oListViewItem As ListViewItem
            ans = MsgBox("These item(s) will be removed. Proceed?", MsgBoxStyle.OKCancel, "K2.net Studio")
            If ans = MsgBoxResult.Ok Then
                For Each oListViewItem In lstData.SelectedItems
                    oListViewItem.Remove()
                Next
            End If
        End If
    End Sub

    Private Sub lstData_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstData.DoubleClick
        Call DisplayFormOnEdit()
    End Sub

    Private Sub cmdAddCols_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddCols.Click
        Try
            Dim oListViewItem As New ListViewItem
            Dim oDataFieldDetails As New AddColumn
            ' This opens the AddColumn dialog in add mode, the same dialog that DisplayFormOnEdit
            ' uses for DataGrid schemas, with Audit Trail pre-checked. A row is added only on OK.
            oDataFieldDetails.Add = True
            oDataFieldDetails.oListView = lstData
            oDataFieldDetails.chkAuditTrail.Checked = True

            If oDataFieldDetails.ShowDialog = Windows.Forms.DialogResult.OK Then
                lstData.Items.Add(oDataFieldDetails.oListViewItem)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' Edit is enabled only for exactly one selected row, and Remove for one or more. For example,
    ''' 3 selected rows enable Remove and disable Edit, and 0 rows disable both.
    ''' SelectedIndexChanged repeats the same rule.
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
    ''' Runs the same rule as the Click handler, so keyboard selection changes update the buttons
    ''' too.
    ''' </summary>
    Private Sub lstData_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstData.SelectedIndexChanged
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

    Private Sub lstData_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstData.ColumnClick
        ' Toggles the direction on each header click using the clicked column index. Any state
        ' other than Ascending, including the initial one, sorts ascending, so the first click
        ' gives A to Z and the next gives Z to A.
        If lstData.Sorting = SortOrder.Ascending Then
            ' Set the ListViewItemSorter property to a new ListViewItemComparer 
            ' object. Setting this property immediately sorts the 
            ' ListView using the ListViewItemComparer object.
            lstData.ListViewItemSorter = New ListViewItemComparerDesc(e.Column)
            lstData.Sorting = SortOrder.Descending
        Else
            Me.lstData.ListViewItemSorter = New ListViewItemComparerAsc(e.Column)
            lstData.Sorting = SortOrder.Ascending
        End If
        ' Sorting is reapplied explicitly after the sorter and Sorting property are both set.
        Me.lstData.Sort()
    End Sub

    Private Sub cmdImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImport.Click
        Try
            If Not IsNothing(oDataFieldParent) Then
                ' The process and activity branches differ only in the object passed to
                ' DataFieldImportParent. Both pass the XMLFieldControl import type and this grid,
                ' and call AddFields only when the dialog returns OK.
                If TypeOf oDataFieldParent Is K2Studio.Process Then
                    Dim oProcess As K2Studio.Process = CType(oDataFieldParent, K2Studio.Process)
                    Dim oParent As New DataFieldImportParent(oProcess, DataFieldImportObject.DataImportType.XMLFieldControl, False, lstData)
                    If oParent.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        oParent.oDataImport.AddFields()
                    End If
                ElseIf TypeOf oDataFieldParent Is K2Studio.Activity Then
                    Dim oActivity As K2Studio.Activity = CType(oDataFieldParent, K2Studio.Activity)
                    Dim oParent As New DataFieldImportParent(oActivity, DataFieldImportObject.DataImportType.XMLFieldControl, False, lstData)
                    If oParent.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        oParent.oDataImport.AddFields()
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

End Class
