' Shows a K2 process's or activity's data as a tree and lets the user pick one field, returning it
' to the caller as a DataBrowserField when the dialog closes with OK. The caller creates the form
' with either a process or an activity, sets the public Show flags and
' DefaultXPath/DefaultDataType, then shows it; on Load the flags are copied into a
' BrowserSelectData helper, which builds the tree nodes and tags field nodes with DataBrowserField
' objects. Right-click menus on the tree add, edit, remove and import data fields, XML fields and
' string table entries through separate detail dialogs. After each change the whole tree is
' rebuilt and the selection is moved back to the affected field or group by a slash-separated
' path.
Imports System.Xml
Partial Public Class DataBrowser

''' <summary>
''' Set directly by the process constructor, or filled in from the helper by InitializeForm when the
''' form was opened for an activity.
''' </summary>
Public oProcess As K2Studio.Process
''' <summary>
''' Set by the activity constructor; it stays Nothing for a form opened on a process unless
''' InitializeSelectData supplies one.
''' </summary>
Dim oActivity As K2Studio.Activity
Public strReturnValue As String = ""
Public DefaultDataType As DataBrowserField.K2TypeEnum 'Passed in value which states the default type to show
''' <summary>
''' Helper that owns the tree-building logic; it is created in InitializeForm, so LoadMainTree and
''' every menu handler that reloads the tree depend on InitializeForm having run first.
''' </summary>
Dim oSelectData As BrowserSelectData
''' <summary>
''' Filled only when the dialog is about to close with OK from a double-click or the OK button; the
''' caller should read it only after a DialogResult of OK.
''' </summary>
Public oReturnDataField As DataBrowserField
''' <summary>
''' Node under the mouse at the last MouseDown; every context-menu handler acts on this node rather
''' than on DataTree.SelectedNode, so MouseDown must run before a menu is shown.
''' </summary>
Dim selectedNode As TreeNode
''' <summary>
''' The Show flags are copied into the helper only once, in InitializeForm during Load, so they must
''' be set before the form is shown; later changes take effect only if InitializeForm and
''' LoadMainTree run again.
''' </summary>
Public ShowProcessXMLFields As Boolean = True
Public ShowProcessXMLFieldNamesOnly As Boolean = False
Public ShowProcessDataFields As Boolean = True
Public ShowActivityXMLFields As Boolean = True
Public ShowActivityXMLFieldNamesOnly As Boolean = False
Public ShowActivityDataFields As Boolean = True
Public ShowProcessFields As Boolean = True
Public ShowActivityFields As Boolean = True
Public ShowFolioField As Boolean = True
Public ShowStringTable As Boolean = True
Public ShowXMLFieldsAttributes As Boolean = True
Public ShowOriginator As Boolean = False
''' <summary>
''' Slash-separated node texts below the section picked by DefaultDataType, e.g. "Amount" with
''' ProcessDataField becomes "Process/DataFields/Amount"; GotoDefaultNode rewrites this field in
''' place by adding the prefix.
''' </summary>
Public DefaultXPath As String = ""
Public ShowProcessDataInstance As Boolean = False
Public ShowActivityDataInstance As Boolean = False
Public ShowClientEventURL As Boolean = False
''' <summary>
''' Each item is converted with CStr and added as its own node, but only while ShowClientEventURL is
''' True.
''' </summary>
Public ClientEventURLString As New ArrayList

''' <summary>
''' Numbering starts at 1, so an uninitialised DataType variable (0) equals none of the members.
''' </summary>
Public Enum DataType
	dBoolean = 1
	dDateTime = 2
	dDecimal = 3
	dDouble = 4
	dInteger = 5
	dLong = 6
	dString = 7
	dBinary = 8
End Enum

	''' <summary>
	''' Opens the browser on an activity; oProcess stays Nothing here and is resolved later through
	''' InitializeForm.
	''' </summary>
	Public Sub New(ByVal oActivity As K2Studio.Activity)
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()
		Me.oActivity = oActivity
		'Add any initialization after the InitializeComponent() call

	End Sub

	''' <summary>
	''' Opens the browser on a process; oActivity stays Nothing, so no activity branch is added to
	''' the tree.
	''' </summary>
	Public Sub New(ByVal oProcess As K2Studio.Process)
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()
		Me.oProcess = oProcess
		'Add any initialization after the InitializeComponent() call

	End Sub

    ''' <summary>
    ''' Copies the form's process, activity and display flags into a new BrowserSelectData, lets it
    ''' initialise, then copies the process and activity back, so whatever InitializeSelectData
    ''' leaves in them becomes the form's own. Calling it again discards the previous helper.
    ''' </summary>
    Public Sub InitializeForm()
        oSelectData = New BrowserSelectData
        oSelectData.oActivity = oActivity
        oSelectData.oProcess = oProcess
        oSelectData.ShowProcessXMLFields = ShowProcessXMLFields
        oSelectData.ShowProcessXMLFieldNamesOnly = ShowProcessXMLFieldNamesOnly
        oSelectData.ShowProcessDataFields = ShowProcessDataFields
        oSelectData.ShowActivityXMLFields = ShowActivityXMLFields
        oSelectData.ShowActivityXMLFieldNamesOnly = ShowActivityXMLFieldNamesOnly
        oSelectData.ShowActivityDataFields = ShowActivityDataFields
        oSelectData.ShowProcessFields = ShowProcessFields
        oSelectData.ShowActivityFields = ShowActivityFields
        oSelectData.ShowFolioField = ShowFolioField
        oSelectData.ShowStringTable = ShowStringTable
        oSelectData.ShowXMLFieldAttributes = ShowXMLFieldsAttributes
        oSelectData.ShowOriginator = ShowOriginator
        oSelectData.InitializeSelectData()
        Me.oActivity = oSelectData.oActivity
        Me.oProcess = oSelectData.oProcess
    End Sub

    ''' <summary>
    ''' The order matters: InitializeForm creates the helper that LoadMainTree uses, and
    ''' GotoDefaultNode needs the finished tree. With no default path the root node is selected so
    ''' the tree always starts with a selection.
    ''' </summary>
    Private Sub DataViewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitializeForm()
        LoadMainTree()
        If DefaultXPath IsNot Nothing Then
            If Trim(DefaultXPath.Length > 0) Then
                GotoDefaultNode()
            Else
                DataTree.SelectedNode = DataTree.Nodes(0)
            End If
        Else
            DataTree.SelectedNode = DataTree.Nodes(0)
        End If
    End Sub

    ''' <summary>
    ''' Prefixes DefaultXPath with the tree path of the section named by DefaultDataType and walks
    ''' down from the root. Because the prefix is written back into DefaultXPath, each call adds it
    ''' again, which is why every handler below assigns DefaultXPath fresh before calling. Example:
    ''' ProcessDataField with "" gives "Process/DataFields/", and FindNode ends on the DataFields
    ''' group node.
    ''' </summary>
    Public Sub GotoDefaultNode()
        Dim strPrefix As String = ""
        Select Case DefaultDataType
            Case DataBrowserField.K2TypeEnum.ActivityDataField
                strPrefix = "Activity/DataFields/"
                DefaultXPath = strPrefix & DefaultXPath
                FindNode(DataTree.Nodes(0), DefaultXPath)
            Case DataBrowserField.K2TypeEnum.ActivityXMLField
                strPrefix = "Activity/XMLFields/"
                DefaultXPath = strPrefix & DefaultXPath
                FindNode(DataTree.Nodes(0), DefaultXPath)
            Case DataBrowserField.K2TypeEnum.ProcessDataField
                strPrefix = "Process/DataFields/"
                DefaultXPath = strPrefix & DefaultXPath
                FindNode(DataTree.Nodes(0), DefaultXPath)
            Case DataBrowserField.K2TypeEnum.ProcessXMLField
                strPrefix = "Process/XMLFields/"
                DefaultXPath = strPrefix & DefaultXPath
                FindNode(DataTree.Nodes(0), DefaultXPath)
            ' String table paths hold the export server node text and the entry name, e.g.
            ' "Server1/Key" becomes "StringTable/Server1/Key".
            Case DataBrowserField.K2TypeEnum.StringTableField
                strPrefix = "StringTable/"
                DefaultXPath = strPrefix & DefaultXPath
                FindNode(DataTree.Nodes(0), DefaultXPath)
            Case DataBrowserField.K2TypeEnum.Process
                strPrefix = "Process/"
                DefaultXPath = strPrefix & DefaultXPath
                FindNode(DataTree.Nodes(0), DefaultXPath)
            Case DataBrowserField.K2TypeEnum.Activity
                strPrefix = "Activity/"
                DefaultXPath = strPrefix & DefaultXPath
                FindNode(DataTree.Nodes(0), DefaultXPath)
            ' Any other type has no known section, so the root node is shown and selected instead
            ' of searching.
            Case Else
                DataTree.Nodes(0).EnsureVisible()
                DataTree.SelectedNode = DataTree.Nodes(0)
        End Select
    End Sub

    ''' <summary>
    ''' Splits the path at its first "/" and matches the head against the text of each direct child
    ''' of oStartNode, trimmed and case-insensitive, recursing into every match with the rest of the
    ''' path. Example: "Process/DataFields/Amount" has its first "/" at position 8, so the head is
    ''' the first 7 characters "Process" and the rest is the last 25 - 8 = 17 characters,
    ''' "DataFields/Amount". On the last segment every matching child is expanded and selected, so
    ''' with duplicate names the last match stays selected.
    ''' </summary>
    Public Function FindNode(ByVal oStartNode As TreeNode, ByVal strXPath As String)
        Dim oNode As TreeNode
        Dim strTemp As String
        Dim strField As String
        Dim blnFound As Boolean = False
        Try
            Dim icnt As Integer
            ' An empty path selects nothing and leaves the current selection as it is.
            If strXPath.Length > 0 Then
                If InStr(strXPath, "/") > 0 Then
                    strField = Microsoft.VisualBasic.Strings.Left(strXPath, InStr(strXPath, "/") - 1)
                    ' A trailing slash leaves an empty remainder, so "DataFields/" selects the
                    ' DataFields node itself.
                    strTemp = Microsoft.VisualBasic.Strings.Right(strXPath, strXPath.Length - InStr(strXPath, "/"))
                Else
                    strField = strXPath
                    strTemp = ""
                End If
            Else
                Exit Function
            End If

            For Each oNode In oStartNode.Nodes
                If oNode.Text.Trim.ToLower = strField.Trim.ToLower Then
                    If strTemp.Length = 0 Then
                        oNode.Expand()
                        oNode.EnsureVisible()
                        oNode.TreeView.SelectedNode = oNode
                        blnFound = True
                    Else
                        FindNode(oNode, strTemp)
                    End If
                End If
            Next
            ' The root fallback fires only at the level that handled the last segment; if a middle
            ' segment matches nothing, no node is selected by this call.
            If blnFound = False And strTemp.Trim.Length = 0 Then
                DataTree.Nodes(0).EnsureVisible()
                DataTree.SelectedNode = DataTree.Nodes(0)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Function

    ''' <summary>
    ''' Clears and rebuilds the whole tree from the current process and activity; nodes from before
    ''' the call are no longer in DataTree afterwards. Sections are added in a fixed order
    ''' (originator, string table and process fields for a process, then activity fields, then
    ''' client event URLs), which sets their order under the root.
    ''' </summary>
    Public Sub LoadMainTree()
        Dim oChildNode As TreeNode
        Try
            Dim oX As Integer
            Dim oXml As XmlDocument
            oXml = New XmlDocument
            DataTree.Nodes.Clear()
            ' The root node carries no Tag, so selecting it leaves OK disabled and a right-click
            ' on it shows no menu, because it has no parent.
            Dim oParentNode As TreeNode = DataTree.Nodes.Add("K2.net Data Viewer")
            oParentNode.ImageIndex = 6

            If Not IsNothing(oProcess) Then
                oSelectData.AddOriginatorFields(oParentNode)
            End If

            If Not IsNothing(oProcess) Then
                oSelectData.AddStringTableFields(oParentNode, oProcess)
            End If

            If Not IsNothing(oProcess) Then
                ' Originator, string table and process sections are added only when a process is
                ' set; the helper builds the process fields from the XML it creates for that
                ' process.
                oSelectData.LoadXSDTree(oSelectData.CreateXML(oProcess), oParentNode, oProcess, "", "")
            End If

            If Not IsNothing(oActivity) Then
                oSelectData.LoadXSDTree(oSelectData.CreateXML(oActivity), oParentNode, oActivity, "", "")
            End If
            If ShowClientEventURL = True Then
                For oX = 0 To ClientEventURLString.Count - 1
                    oSelectData.AddClientURLString(oParentNode, CStr(ClientEventURLString.Item(oX)))
                Next
            End If
            ' Only the root and its direct children are expanded; deeper levels stay collapsed
            ' until FindNode expands a path.
            oParentNode.Expand()
            'Expand out the main Tree
            For Each oChildNode In oParentNode.Nodes
                oChildNode.Expand()
            Next
            DataTree.Refresh()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
	End Sub

    ''' <summary>
    ''' Ends the dialog at once for a data field or other leaf, but an XML field that still has
    ''' child nodes only enables OK, so a double-click on it can expand the node instead of choosing
    ''' it.
    ''' </summary>
    Private Sub DataTree_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataTree.DoubleClick
        'Handles Double Click events
        'Any Datafields and ReturnData fields (Folio & SP_Name) do not accept children so can be assigned right away
        'XMLFields may have children (on mapdata), if XMLField has children then do not accept value on doubleclick
        Dim oItem As DataBrowserField
        Dim oX As Integer

        Try
            If Not IsNothing(DataTree.SelectedNode.Tag) Then
                If TypeOf (DataTree.SelectedNode.Tag) Is DataBrowserField Then
                    oItem = DataTree.SelectedNode.Tag
                    If Not IsNothing(oItem) Then
                        Select Case oItem.K2Type
                            Case DataBrowserField.K2TypeEnum.ActivityXMLField, DataBrowserField.K2TypeEnum.ProcessXMLField
                                ' oX marks XML field types, the only types treated as possibly
                                ' having children.
                                oX = 1
                            Case Else
                                oX = 0
                        End Select
                        ' oX is 1 or 0 and the node-count test is True (-1) or False (0), so the
                        ' bitwise And is nonzero only when both hold: e.g. 1 And -1 = 1, while 0
                        ' And -1 = 0.
                        If oX And DataTree.SelectedNode.GetNodeCount(False) > 0 Then
                            cmdOK.Enabled = True
                        Else
                            oReturnDataField = oItem
                            ' HasChildren is taken from direct children only, which is enough
                            ' because any deeper descendant implies a direct child.
                            oReturnDataField.HasChildren = DataTree.SelectedNode.GetNodeCount(False) > 0


                            Me.DialogResult = Windows.Forms.DialogResult.OK
                            Me.Close()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

	''' <summary>
	''' Copies the node's normal image into its selected image so the icon does not change when the
	''' node is selected, then enables OK only when the selected node carries a DataBrowserField
	''' Tag.
	''' </summary>
	Private Sub DataTree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles DataTree.AfterSelect
		Dim strNamespace() As String
        DataTree.SelectedNode.SelectedImageIndex = DataTree.SelectedNode.ImageIndex
        If Not IsNothing(DataTree.SelectedNode) Then
            'Check that the returned object is a datafield
            If TypeOf (DataTree.SelectedNode.Tag) Is DataBrowserField Then
                Dim oRetDData As New DataBrowserField(Me.oProcess)
                oRetDData = DataTree.SelectedNode.Tag
                ' strNamespace holds the node's full path split on the tree's "\" path separator;
                ' it is not used further in this handler.
                strNamespace = Split(DataTree.SelectedNode.FullPath, "\")
                If oRetDData IsNot Nothing Then
                    cmdOK.Enabled = True
                Else
                    cmdOK.Enabled = False
                End If
            Else
                cmdOK.Enabled = False
            End If
        Else
            cmdOK.Enabled = False
        End If
    End Sub

	''' <summary>
	''' Returns the selected field the same way as a double-click, except that XML fields with
	''' children are also accepted here; nodes without a DataBrowserField Tag leave the dialog open.
	''' </summary>
	Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
		Try
			If Not IsNothing(DataTree.SelectedNode.Tag) Then
				'Check that the Returned object is a DataBrowserField
				If TypeOf (DataTree.SelectedNode.Tag) Is DataBrowserField Then
					Dim oRetDData As New DataBrowserField(Me.oProcess)
					oRetDData = DataTree.SelectedNode.Tag
					If Not IsNothing(oRetDData) Then
                        ' Counting all descendants gives the same HasChildren result as the
                        ' direct-child count in the double-click handler.
                        If DataTree.SelectedNode.GetNodeCount(True) > 0 Then
                            oRetDData.HasChildren = True
                        Else
                            oRetDData.HasChildren = False
                        End If
						oReturnDataField = oRetDData
					End If
					Me.DialogResult = Windows.Forms.DialogResult.OK
					Me.Close()
				End If
			End If
		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
		End Try
    End Sub

	''' <summary>
	''' Leaves oReturnDataField unchanged, so the caller should check the dialog result rather than
	''' the field.
	''' </summary>
	Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
		Me.DialogResult = Windows.Forms.DialogResult.Cancel
		Me.Close()
	End Sub

    ''' <summary>
    ''' Selects the node under the cursor for any button, so the context-menu handlers see the right
    ''' node in selectedNode, then for a right-click picks a menu and which of its items are visible
    ''' from the node's text, its parent's text and its Tag's K2Type.
    ''' </summary>
    Private Sub DataTree_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataTree.MouseDown
        Dim oRetDfield As DataBrowserField
        Try
            selectedNode = DataTree.GetNodeAt(New Point(e.X, e.Y))
            If selectedNode Is Nothing Then
                Exit Sub
            Else
                Try
                    ' Setting the selection can raise AfterSelect; an exception from that is
                    ' ignored so the menu can still be shown.
                    DataTree.SelectedNode = selectedNode
                Catch ex As Exception
                End Try

            End If
            'Process Mouse click if Right mouse
            If e.Button = Windows.Forms.MouseButtons.Right Then
                ' Untagged nodes are group nodes (Process, Activity, DataFields, XmlFields and the
                ' export server nodes under StringTable); tagged nodes are individual fields.
                If selectedNode.Tag Is Nothing Then
                    If Not IsNothing(selectedNode.Parent) Then
                        ' Group menus show items 0, 4 and 5 per the comments below, while field
                        ' menus further down show items 1 to 3, so one menu object serves both
                        ' levels.
                        If selectedNode.Text = "Process" Or selectedNode.Text = "Activity" Then
                            DataFieldImportMenu.Show(DataTree, New Point(e.X, e.Y))
                        ElseIf selectedNode.Text = "DataFields" And _
                        (selectedNode.Parent.Text = "Process" Or selectedNode.Parent.Text = "Activity") Then
                            'Show DataFields Menus: Add Field, and Import
                            DataFieldsContextMenu.MenuItems.Item(0).Visible = True
                            DataFieldsContextMenu.MenuItems.Item(1).Visible = False
                            DataFieldsContextMenu.MenuItems.Item(2).Visible = False
                            DataFieldsContextMenu.MenuItems.Item(3).Visible = False
                            DataFieldsContextMenu.MenuItems.Item(4).Visible = True
                            DataFieldsContextMenu.MenuItems.Item(5).Visible = True
                            DataFieldsContextMenu.Show(DataTree, New Point(e.X, e.Y))
                        ElseIf selectedNode.Text = "XmlFields" And _
                        (selectedNode.Parent.Text = "Process" Or selectedNode.Parent.Text = "Activity") Then
                            'Show XMLFields Menus: Add Field, and Import
                            XMLFieldsContextMenu.MenuItems.Item(0).Visible = True
                            XMLFieldsContextMenu.MenuItems.Item(1).Visible = False
                            XMLFieldsContextMenu.MenuItems.Item(2).Visible = False
                            XMLFieldsContextMenu.MenuItems.Item(3).Visible = False
                            XMLFieldsContextMenu.MenuItems.Item(4).Visible = True
                            XMLFieldsContextMenu.MenuItems.Item(5).Visible = True
                            XMLFieldsContextMenu.Show(DataTree, New Point(e.X, e.Y))
                        ElseIf selectedNode.Parent.Text = "StringTable" Then
                            StringTableContextMenu.MenuItems.Item(0).Visible = True
                            StringTableContextMenu.MenuItems.Item(1).Visible = False
                            StringTableContextMenu.MenuItems.Item(2).Visible = False
                            StringTableContextMenu.Show(DataTree, New Point(e.X, e.Y))
                        End If
                    End If
                ElseIf TypeOf (selectedNode.Tag) Is DataBrowserField Then
                    oRetDfield = selectedNode.Tag
                    Select Case oRetDfield.K2Type
                        Case DataBrowserField.K2TypeEnum.ActivityDataField, DataBrowserField.K2TypeEnum.ProcessDataField
                            DataFieldsContextMenu.MenuItems.Item(0).Visible = False
                            DataFieldsContextMenu.MenuItems.Item(1).Visible = True
                            DataFieldsContextMenu.MenuItems.Item(2).Visible = True
                            DataFieldsContextMenu.MenuItems.Item(3).Visible = True
                            DataFieldsContextMenu.MenuItems.Item(4).Visible = False
                            DataFieldsContextMenu.MenuItems.Item(5).Visible = False
                            DataFieldsContextMenu.Show(DataTree, New Point(e.X, e.Y))
                        Case DataBrowserField.K2TypeEnum.ActivityXMLField, DataBrowserField.K2TypeEnum.ProcessXMLField
                            ' A top-level XML field (parent "XmlFields") gets items 1 to 3; an XML
                            ' child node nested deeper gets only item 3.
                            If selectedNode.Parent.Text = "XmlFields" Then
                                XMLFieldsContextMenu.MenuItems.Item(0).Visible = False
                                XMLFieldsContextMenu.MenuItems.Item(1).Visible = True
                                XMLFieldsContextMenu.MenuItems.Item(2).Visible = True
                                XMLFieldsContextMenu.MenuItems.Item(3).Visible = True
                                XMLFieldsContextMenu.MenuItems.Item(4).Visible = False
                                XMLFieldsContextMenu.MenuItems.Item(5).Visible = False
                            Else
                                XMLFieldsContextMenu.MenuItems.Item(0).Visible = False
                                XMLFieldsContextMenu.MenuItems.Item(1).Visible = False
                                XMLFieldsContextMenu.MenuItems.Item(2).Visible = False
                                XMLFieldsContextMenu.MenuItems.Item(3).Visible = True
                                XMLFieldsContextMenu.MenuItems.Item(4).Visible = False
                                XMLFieldsContextMenu.MenuItems.Item(5).Visible = False
                            End If
                            XMLFieldsContextMenu.Show(DataTree, New Point(e.X, e.Y))
                        Case DataBrowserField.K2TypeEnum.StringTableField
                            StringTableContextMenu.MenuItems.Item(0).Visible = False
                            StringTableContextMenu.MenuItems.Item(1).Visible = True
                            StringTableContextMenu.MenuItems.Item(2).Visible = True
                            StringTableContextMenu.Show(DataTree, New Point(e.X, e.Y))
                    End Select
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' Opens DataFieldDetails in add mode (True, empty name) for the process or the activity,
    ''' depending on which DataFields group was right-clicked; after OK the tree is rebuilt and the
    ''' new field, found by the name the dialog returns, is selected.
    ''' </summary>
    Private Sub mnuAddNewDataField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddNewDataField.Click
        Try
            If selectedNode.Tag Is Nothing Then
                ' The parent text decides whether the field goes on the process or the activity,
                ' since both groups are named "DataFields".
                If selectedNode.Text = "DataFields" And selectedNode.Parent.Text = "Process" Then
                    Dim oDataDetails As New DataFieldDetails(oProcess, True, "")
                    If oDataDetails.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        LoadMainTree()
                        Me.DefaultXPath = CType(oDataDetails.oDataField, K2Studio.IDataField).Name
                        Me.DefaultDataType = DataBrowserField.K2TypeEnum.ProcessDataField
                        GotoDefaultNode()
                    End If
                ElseIf selectedNode.Text = "DataFields" And selectedNode.Parent.Text = "Activity" Then
                    Dim oDataDetails As New DataFieldDetails(oActivity, True, "")
                    If oDataDetails.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        LoadMainTree()
                        Me.DefaultDataType = DataBrowserField.K2TypeEnum.ActivityDataField
                        Me.DefaultXPath = CType(oDataDetails.oDataField, K2Studio.IDataField).Name
                        GotoDefaultNode()
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' Opens DataFieldDetails in edit mode with the current field name; after OK the field is
    ''' located again by the name the dialog reports, so a rename is followed to its new node.
    ''' </summary>
    Private Sub mnuEditDataField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditDataField.Click
        Try
            If Not selectedNode.Tag Is Nothing Then
                Dim oRetDfield As DataBrowserField = selectedNode.Tag
                Select Case oRetDfield.K2Type
                    Case DataBrowserField.K2TypeEnum.ProcessDataField
                        Dim oDataDetails As New DataFieldDetails(oProcess, False, oRetDfield.Name)
                        If oDataDetails.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            LoadMainTree()
                            Me.DefaultDataType = DataBrowserField.K2TypeEnum.ProcessDataField
                            Me.DefaultXPath = CType(oDataDetails.oDataField, K2Studio.IDataField).Name
                            GotoDefaultNode()
                        End If
                    Case DataBrowserField.K2TypeEnum.ActivityDataField
                        Dim oDataDetails As New DataFieldDetails(oActivity, False, oRetDfield.Name)
                        If oDataDetails.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            LoadMainTree()
                            Me.DefaultDataType = DataBrowserField.K2TypeEnum.ActivityDataField
                            Me.DefaultXPath = CType(oDataDetails.oDataField, K2Studio.IDataField).Name
                            GotoDefaultNode()
                        End If
                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' After a Yes confirmation removes the field by name from the process's or activity's
    ''' DataFields, rebuilds the tree and, with an empty path, lands on the owning DataFields group.
    ''' </summary>
    Private Sub mnuRemoveDataField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemoveDataField.Click
        Try
            If Not (selectedNode.Tag Is Nothing) Then
                If MsgBox("Are you sure you want to delete this DataField?", MsgBoxStyle.YesNo, "K2.net Studio") = MsgBoxResult.Yes Then
                    Dim oRetDfield As DataBrowserField = selectedNode.Tag
                    Select Case oRetDfield.K2Type
                        Case DataBrowserField.K2TypeEnum.ProcessDataField
                            Dim oDataFields As K2Studio.DataFields
                            oDataFields = CType(oProcess, K2Studio.IProcess).DataFields
                            CType(oDataFields, K2Studio.IDataFields).Remove(oRetDfield.Name)
                            LoadMainTree()
                            Me.DefaultDataType = DataBrowserField.K2TypeEnum.ProcessDataField
                            Me.DefaultXPath = ""
                            GotoDefaultNode()
                        Case DataBrowserField.K2TypeEnum.ActivityDataField
                            Dim oDataFields As K2Studio.DataFields
                            oDataFields = CType(oActivity, K2Studio.IActivity).DataFields
                            CType(oDataFields, K2Studio.IDataFields).Remove(oRetDfield.Name)
                            LoadMainTree()
                            Me.DefaultDataType = DataBrowserField.K2TypeEnum.ActivityDataField
                            Me.DefaultXPath = ""
                            GotoDefaultNode()
                    End Select
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as adding a data field, but through XMLFieldDetails and the XmlFields group of the
    ''' process or activity.
    ''' </summary>
    Private Sub mnuAddXMLField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddXMLField.Click
        Try
            If selectedNode.Tag Is Nothing Then
                If selectedNode.Text = "XmlFields" And selectedNode.Parent.Text = "Process" Then
                    Dim oXMLDetails As New XMLFieldDetails(Me.oProcess, True, "", "")
                    If oXMLDetails.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        LoadMainTree()
                        Me.DefaultXPath = CType(oXMLDetails.oXMLField, K2Studio.IXmlField).Name
                        Me.DefaultDataType = DataBrowserField.K2TypeEnum.ProcessXMLField
                        GotoDefaultNode()
                    End If
                ElseIf selectedNode.Text = "XmlFields" And selectedNode.Parent.Text = "Activity" Then
                    Dim oXMLDetails As New XMLFieldDetails(Me.oActivity, True, "", "")
                    If oXMLDetails.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        LoadMainTree()
                        Me.DefaultDataType = DataBrowserField.K2TypeEnum.ActivityXMLField
                        Me.DefaultXPath = CType(oXMLDetails.oXMLField, K2Studio.IXmlField).Name
                        GotoDefaultNode()
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' Edits a top-level XML field by name; after OK the tree is rebuilt and selection follows the
    ''' name the dialog returns.
    ''' </summary>
    Private Sub mnuEditXMLField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditXMLField.Click
        Try
            If Not selectedNode.Tag Is Nothing Then
                Dim oRetDfield As DataBrowserField = selectedNode.Tag
                Select Case oRetDfield.K2Type
                    Case DataBrowserField.K2TypeEnum.ProcessXMLField
                        Dim oXMLDetails As New XMLFieldDetails(Me.oProcess, False, oRetDfield.Name, "")
                        If oXMLDetails.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            LoadMainTree()
                            Me.DefaultDataType = DataBrowserField.K2TypeEnum.ProcessXMLField
                            Me.DefaultXPath = CType(oXMLDetails.oXMLField, K2Studio.IXmlField).Name
                            GotoDefaultNode()
                        End If
                    Case DataBrowserField.K2TypeEnum.ActivityXMLField
                        Dim oXMLDetails As New XMLFieldDetails(Me.oActivity, False, oRetDfield.Name, "")
                        If oXMLDetails.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            LoadMainTree()
                            Me.DefaultDataType = DataBrowserField.K2TypeEnum.ActivityXMLField
                            Me.DefaultXPath = CType(oXMLDetails.oXMLField, K2Studio.IXmlField).Name
                            GotoDefaultNode()
                        End If
                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' After confirmation removes the XML field by name from the process or activity XmlFields and
    ''' returns the selection to that XmlFields group.
    ''' </summary>
    Private Sub mnuRemoveXMLField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemoveXMLField.Click
        Try
            If Not IsNothing(selectedNode.Tag) Then
                If MsgBox("Are you sure you want to delete this XMLField?", MsgBoxStyle.YesNo, "K2.net Studio") = MsgBoxResult.Yes Then
                    Dim oRetDfield As DataBrowserField = selectedNode.Tag
                    Select Case oRetDfield.K2Type
                        Case DataBrowserField.K2TypeEnum.ProcessXMLField
                            Dim oXMLFields As K2Studio.XmlFields
                            oXMLFields = CType(oProcess, K2Studio.IProcess).XmlFields
                            CType(oXMLFields, K2Studio.IXmlFields).Remove(oRetDfield.Name)
                            LoadMainTree()
                            Me.DefaultDataType = DataBrowserField.K2TypeEnum.ProcessXMLField
                            Me.DefaultXPath = ""
                            GotoDefaultNode()
                        Case DataBrowserField.K2TypeEnum.ActivityXMLField
                            Dim oXMLFields As K2Studio.XmlFields
                            oXMLFields = CType(oActivity, K2Studio.IActivity).XmlFields
                            CType(oXMLFields, K2Studio.IXmlFields).Remove(oRetDfield.Name)
                            LoadMainTree()
                            Me.DefaultDataType = DataBrowserField.K2TypeEnum.ActivityXMLField
                            Me.DefaultXPath = ""
                            GotoDefaultNode()
                    End Select
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' Runs on an export server node: its text names the string table passed to the dialog, and its
    ''' parent, the StringTable node, supplies the ExportServers object in its Tag. The new entry is
    ''' then found by the path "server/entry".
    ''' </summary>
    Private Sub mnuAddStringTableField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddStringTableField.Click
        Try
            If selectedNode.Tag Is Nothing Then
                If selectedNode.Parent.Text = "StringTable" Then
                    Dim oStringTableEntryDetails As New StringTableFieldDetails(Me.oProcess, selectedNode.Text, True, "")
                    oStringTableEntryDetails.oExportServers = selectedNode.Parent.Tag
                    If oStringTableEntryDetails.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        LoadMainTree()
                        ' selectedNode still refers to a node from before LoadMainTree, so its
                        ' Text is the server name from before the rebuild.
                        Me.DefaultXPath = selectedNode.Text & "/" & CType(oStringTableEntryDetails.oStringTableEntry, K2Studio.IStringTableEntry).Name
                        Me.DefaultDataType = DataBrowserField.K2TypeEnum.StringTableField
                        GotoDefaultNode()
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' Runs on an entry node, so the server is the parent node and the ExportServers object sits on
    ''' the grandparent StringTable node's Tag.
    ''' </summary>
    Private Sub mnuEditStringTableField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditStringTableField.Click
        Try
            If Not selectedNode.Tag Is Nothing Then
                Dim oRetDfield As DataBrowserField = selectedNode.Tag
                Select Case oRetDfield.K2Type
                    Case DataBrowserField.K2TypeEnum.StringTableField
                        Dim oStringTableEntryDetails As New StringTableFieldDetails(Me.oProcess, selectedNode.Parent.Text, False, selectedNode.Text)
                        oStringTableEntryDetails.oExportServers = selectedNode.Parent.Parent.Tag
                        If oStringTableEntryDetails.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            LoadMainTree()
                            Me.DefaultXPath = selectedNode.Parent.Text & "/" & CType(oStringTableEntryDetails.oStringTableEntry, K2Studio.IStringTableEntry).Name
                            Me.DefaultDataType = DataBrowserField.K2TypeEnum.StringTableField
                            GotoDefaultNode()
                        End If
                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' Asks through frmStrTableEntryDelete whether to remove the key from every export server or
    ''' only from the one holding the clicked entry, then rebuilds the tree and selects that server
    ''' node.
    ''' </summary>
    Private Sub mnuRemoveStringTableField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemoveStringTableField.Click
        Try
            If Not DataTree.SelectedNode Is Nothing Then
                Dim oFrm As New frmStrTableEntryDelete
                Dim oT As K2Studio.ExportServers
                Dim oStrTable As K2Studio.StringTable
                If oFrm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    If oFrm.chkRemoveAll.Checked = True Then
                        'Remove All Strings With Given Key
                        oT = CType(selectedNode.Parent.Parent.Tag, K2Studio.ExportServers)
                        If Not IsNothing(oT) Then
                            Dim x As Integer
                            For x = 0 To CType(oT, K2Studio.IExportServers).Count - 1
                                oStrTable = CType(CType(oT, K2Studio.IExportServers).Item(x), K2Studio.IExportServer).StringTable
                                ' Each server is handled in its own Try with an empty Catch, so a
                                ' failure on one server does not stop removal from the rest, and
                                ' the key is removed only where the table's Item lookup returns
                                ' something.
                                Try
                                    If Not IsNothing(oStrTable) Then
                                        If Not IsNothing(CType(oStrTable, K2Studio.IStringTable).Item(selectedNode.Text.Trim)) Then
                                            CType(oStrTable, K2Studio.IStringTable).Remove((selectedNode.Text.Trim))
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try
                            Next
                        Else
                            ' Raised when the StringTable node has no ExportServers Tag; the outer
                            ' Catch shows it as a message and the tree is not reloaded.
                            Throw New Exception("No Export servers were found.")
                        End If
                    Else
                        'Remove the Specific String
                        oStrTable = CType(CType(CType(CType(oProcess, K2Studio.IProcess).Project, K2Studio.IProject).ExportServers, K2Studio.IExportServers).Item(selectedNode.Parent.Text), K2Studio.IExportServer).StringTable
                        If Not IsNothing(oStrTable) Then
                            CType(oStrTable, K2Studio.IStringTable).Remove(selectedNode.Text)
                        End If
                    End If
                    LoadMainTree()
                    Me.DefaultDataType = DataBrowserField.K2TypeEnum.StringTableField
                    ' The path is the server name only, so selection lands on the server node
                    ' whose entry was removed.
                    Me.DefaultXPath = selectedNode.Parent.Text
                    GotoDefaultNode()
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' Opens DataFieldLabel for the clicked field, passing the field's K2String; the tree is not
    ''' reloaded afterwards.
    ''' </summary>
    Private Sub mnuDataFieldLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDataFieldLabel.Click
        Try
            If Not selectedNode.Tag Is Nothing Then
                Dim oRetDfield As DataBrowserField = selectedNode.Tag
                Dim oLabel As New DataFieldLabel(Me.oProcess, oRetDfield.K2String)
                oLabel.ShowDialog()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' Same as the data field label handler, applied to an XML field node.
    ''' </summary>
    Private Sub mnuXMLFieldLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuXMLFieldLabel.Click
        Try
            If Not selectedNode.Tag Is Nothing Then
                Dim oRetDfield As DataBrowserField = selectedNode.Tag
                Dim oLabel As New DataFieldLabel(Me.oProcess, oRetDfield.K2String)
                oLabel.ShowDialog()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the label list dialog for the whole process, independent of the tree selection.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim oLabels As New DataFieldLabelList(Me.oProcess)
        oLabels.ShowDialog()
    End Sub

    ''' <summary>
    ''' The import dialog only gathers the choices; fields are added when this handler calls
    ''' AddFields after OK, and the tree is then rebuilt with the selection on the DataFields group.
    ''' </summary>
    Private Sub mnuImportDataFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImportDataFields.Click
        Try
            If selectedNode.Tag Is Nothing Then
                If selectedNode.Text = "DataFields" And selectedNode.Parent.Text = "Process" Then
                    Dim oDataImportDetails As New DataFieldImportParent(Me.oProcess, DataFieldImportObject.DataImportType.DataFields, True, Nothing)
                    If oDataImportDetails.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        oDataImportDetails.oDataImport.AddFields()
                        LoadMainTree()
                        Me.DefaultXPath = ""
                        Me.DefaultDataType = DataBrowserField.K2TypeEnum.ProcessDataField
                        GotoDefaultNode()
                    End If
                ElseIf selectedNode.Text = "DataFields" And selectedNode.Parent.Text = "Activity" Then
                    Dim oDataImportDetails As New DataFieldImportParent(Me.oActivity, DataFieldImportObject.DataImportType.DataFields, True, Nothing)
                    If oDataImportDetails.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        oDataImportDetails.oDataImport.AddFields()
                        LoadMainTree()
                        Me.DefaultXPath = ""
                        Me.DefaultDataType = DataBrowserField.K2TypeEnum.ActivityDataField
                        GotoDefaultNode()
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' Same as the data field import, but for XML fields, returning the selection to the XmlFields
    ''' group.
    ''' </summary>
    Private Sub mnuImportXMLFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImportXMLFields.Click
        Try
            If selectedNode.Tag Is Nothing Then
                If selectedNode.Text = "XmlFields" And selectedNode.Parent.Text = "Process" Then
                    Dim oDataImportDetails As New DataFieldImportParent(Me.oProcess, DataFieldImportObject.DataImportType.XMLFields, True, Nothing)
                    If oDataImportDetails.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        oDataImportDetails.oDataImport.AddFields()
                        LoadMainTree()
                        Me.DefaultXPath = ""
                        Me.DefaultDataType = DataBrowserField.K2TypeEnum.ProcessXMLField
                        GotoDefaultNode()
                    End If
                ElseIf selectedNode.Text = "XmlFields" And selectedNode.Parent.Text = "Activity" Then
                    Dim oDataImportDetails As New DataFieldImportParent(Me.oActivity, DataFieldImportObject.DataImportType.XMLFields, True, Nothing)
                    If oDataImportDetails.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        oDataImportDetails.oDataImport.AddFields()
                        LoadMainTree()
                        Me.DefaultXPath = ""
                        Me.DefaultDataType = DataBrowserField.K2TypeEnum.ActivityXMLField
                        GotoDefaultNode()
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub


    ''' <summary>
    ''' Imports both data and XML fields from the Process or Activity node; with an empty path and
    ''' type Process or Activity, GotoDefaultNode searches "Process/" or "Activity/" and selects
    ''' that node.
    ''' </summary>
    Private Sub mnuDataXMLFieldImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDataXMLFieldImport.Click
        Try
            If selectedNode.Tag Is Nothing Then
                If selectedNode.Text = "Process" Then
                    Dim oDataImportDetails As New DataFieldImportParent(Me.oProcess, DataFieldImportObject.DataImportType.BothFields, True, Nothing)
                    If oDataImportDetails.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        oDataImportDetails.oDataImport.AddFields()
                        LoadMainTree()
                        Me.DefaultXPath = ""
                        Me.DefaultDataType = DataBrowserField.K2TypeEnum.Process
                        GotoDefaultNode()
                    End If
                ElseIf selectedNode.Text = "Activity" Then
                    Dim oDataImportDetails As New DataFieldImportParent(Me.oActivity, DataFieldImportObject.DataImportType.BothFields, True, Nothing)
                    If oDataImportDetails.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        oDataImportDetails.oDataImport.AddFields()
                        LoadMainTree()
                        Me.DefaultXPath = ""
                        Me.DefaultDataType = DataBrowserField.K2TypeEnum.Activity
                        GotoDefaultNode()
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

End Class
