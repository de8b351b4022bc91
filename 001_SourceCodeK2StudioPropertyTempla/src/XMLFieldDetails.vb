' Edits one XML field definition in a dialog: a name, an XSD schema built as a tree in DataTree,
' metadata text, three Y/N flags and an XSLT text. On OK the values go into a list view row given
' by the caller. The caller sets bAdd, oListView and, when editing, oListViewEditItem, and may
' fill txtSchema before the form loads; Load then builds DataTree either from that schema text or
' as a single Root node. Every tree node carries an XMLObject in its Tag, whose SchemaType decides
' menus, icons and drop rules, and whose DataType the context menus change. A right-click stores
' the hit node in selectedNode for the menu handlers to act on, and OK turns the tree back into
' schema text before validating and saving.
Imports System.Xml

Public Class XMLFieldDetails

#Region "'   Member Variables  "

    Public oXMLField As New XMLFieldControl
    ''' <summary>
    ''' Row handed back to the caller when bAdd is True; cmdOK_Click sets its Text to the name and
    ''' appends six subitems, so its columns end up in the same 0 to 6 order that the edit path
    ''' writes by index.
    ''' </summary>
    Public oListViewItem As New ListViewItem
    ''' <summary>
    ''' Existing row updated in place when bAdd is False; it must already have at least seven
    ''' subitems, because cmdOK_Click writes indexes 0 to 6 directly.
    ''' </summary>
    Public oListViewEditItem As ListViewItem
    ''' <summary>
    ''' Caller's list of all fields, read by ValidateData to find the current name of the row being
    ''' edited and to reject duplicate names.
    ''' </summary>
    Public oListView As ListView
    Public bDocValidated As Boolean = True
    ''' <summary>
    ''' Helper shared by OK, Load and Browse to turn DataTree into schema text and to fill DataTree
    ''' from schema text; node Tags hold their own separate XMLObject instances.
    ''' </summary>
    Private oXMLObject As New K2Utilities.XMLObject
    ''' <summary>
    ''' Node under the last right-click, set in DataTree_MouseDown and read by the add, rename and
    ''' data type menu handlers, so those handlers act on the clicked node rather than on whatever
    ''' is selected later.
    ''' </summary>
    Private selectedNode As New TreeNode
    ''' <summary>
    ''' Node that was selected before the current one; DataTree_AfterSelect uses it to give that
    ''' node's ImageIndex the icon worked out while it was selected.
    ''' </summary>
    Private PrevSelectedNode As New TreeNode
    Private xMouse As Long
    Private yMouse As Long
    ''' <summary>
    ''' Chooses the add path (fill oListViewItem, old name empty) or the edit path (update
    ''' oListViewEditItem, allow it to keep its own name) in cmdOK_Click and ValidateData.
    ''' </summary>
    Public bAdd As Boolean

#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " FORM CODE "

    ''' <summary>
    ''' Closes without touching either list view item, so the caller sees Cancel and nothing
    ''' changes.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        DialogResult = DialogResult.Cancel
        Close()

    End Sub

    ''' <summary>
    ''' Rebuilds the schema text from the tree first, so validation and the saved row both use what
    ''' the tree shows now rather than older text; on success the form closes with OK, otherwise it
    ''' stays open.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Try
            txtSchema.Text = oXMLObject.BuildXSDSchema(DataTree)
            Dim strName As String = Trim(txtName.Text)
            ' ValidateData ignores its argument and reads the text boxes directly.
            If ValidateData(Me.Name) Then
                ' New row: Text holds the name and each Add appends the next column, giving schema
                ' 1, metadata 2, hidden 3, audit 4, data on demand 5, XSLT 6.
                If bAdd Then
                    oListViewItem.Text = strName
                    oListViewItem.SubItems.Add(txtSchema.Text)
                    oListViewItem.SubItems.Add(txtMetaData.Text)
                    ' Each check box is stored as "Y" or "N"; for example hidden checked, audit
                    ' unchecked and data on demand checked give columns 3 to 5 as "Y", "N", "Y".
                    If chkHiddenField.Checked Then
                        oListViewItem.SubItems.Add("Y")
                    Else
                        oListViewItem.SubItems.Add("N")
                    End If
                    If chkAuditTrail.Checked Then
                        oListViewItem.SubItems.Add("Y")
                    Else
                        oListViewItem.SubItems.Add("N")
                    End If
                    If chkDataOnDemand.Checked Then
                        oListViewItem.SubItems.Add("Y")
                    Else
                        oListViewItem.SubItems.Add("N")
                    End If
                    oListViewItem.SubItems.Add(txtXSLTDefinition.Text)
                Else
                    ' Edit path writes the same columns by index; SubItems(0) is the item's own
                    ' Text, so this renames the row.
                    oListViewEditItem.SubItems(0).Text = strName
                    oListViewEditItem.SubItems(1).Text = Trim(txtSchema.Text)
                    oListViewEditItem.SubItems(2).Text = Trim(txtMetaData.Text)
                    If chkHiddenField.Checked Then
                        oListViewEditItem.SubItems(3).Text = "Y"
                    Else
                        oListViewEditItem.SubItems(3).Text = "N"
                    End If
                    If chkAuditTrail.Checked Then
                        oListViewEditItem.SubItems(4).Text = "Y"
                    Else
                        oListViewEditItem.SubItems(4).Text = "N"
                    End If
                    If chkDataOnDemand.Checked Then
                        oListViewEditItem.SubItems(5).Text = "Y"
                    Else
                        oListViewEditItem.SubItems(5).Text = "N"
                    End If
                    oListViewEditItem.SubItems(6).Text = Trim(txtXSLTDefinition.Text)
                End If
                DialogResult = DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            ' Any exception while building the schema or writing the row is shown here and the
            ' dialog stays open.
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only if the name and schema are non-empty, the name passes the
    ''' invalid-character check and no other row has the same name; each failure shows a message and
    ''' returns False, and an exception shows its message and returns the default False.
    ''' </summary>
    Private Function ValidateData(ByVal strName As String) As Boolean

        Try
            Dim ListViewItem As ListViewItem
            Dim ListViewEditItem As ListViewItem
            Dim strOldName As String

            ' When editing, the old name is the Text of the last selected row in oListView, so the
            ' row being edited can keep its own name.
            If Not bAdd Then
                For Each ListViewEditItem In oListView.SelectedItems
                    strOldName = ListViewEditItem.Text
                Next
            Else
                strOldName = ""
            End If

            If txtName.Text.Length = 0 Then
                MsgBox("Please enter a Name.", MsgBoxStyle.Information, "K2.net Studio")
                txtName.Focus()
                Return False
            End If

            ' txtSchema has already been rebuilt from the tree by cmdOK_Click before this check
            ' runs.
            If txtSchema.Text.Length = 0 Then
                MsgBox("Please enter a Schema.", MsgBoxStyle.Information, "K2.net Studio")
                txtSchema.Focus()
                Return False
            End If


            Dim strExceptionMessage As String = ""
            ' The helper returns True when the name has a forbidden character and fills
            ' strExceptionMessage with the text to show.
            If SourceCode.K2Utilities.GeneralMod.CheckForK2InvalidChar(txtName.Text, strExceptionMessage) Then
                MsgBox(strExceptionMessage, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "K2.net Studio")
                Return False
            End If

            ' Names are compared trimmed and in upper case. When adding, "Order" is refused if
            ' "ORDER " exists. When editing a row named "Order", "order" is allowed because it
            ' matches the old name.
            For Each ListViewItem In oListView.Items
                If ListViewItem.Text.Trim.ToUpper = txtName.Text.Trim.ToUpper And _
                Not txtName.Text.Trim.ToUpper = strOldName.Trim.ToUpper Then
                    MsgBox("XML Field with this Name already exists. Please enter another Name.", MsgBoxStyle.Exclamation, "K2.net Studio")
                    Return False
                End If
            Next
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "K2.net Studio")
        End Try

    End Function

    ''' <summary>
    ''' A schema already present in txtSchema is loaded into the tree; otherwise the tree starts
    ''' with just the Root element.
    ''' </summary>
    Private Sub XMLFieldDetails_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            If txtSchema.Text.Length > 0 Then
                oXMLObject.LoadXSDTree(txtSchema.Text, DataTree, "")
            Else
                LoadMainTree()
            End If
            DataTree.Visible = True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try

    End Sub
    ''' <summary>
    ''' Adds a "Root" node tagged with a fresh String-typed XMLObject and icon 0;
    ''' cmdClearSchema_Click clears the tree before calling this, so the tree then has one root.
    ''' </summary>
    Public Sub LoadMainTree()
        Dim xmlDoc As New XmlDocument
        Dim oXmlNode As XmlNode
        Dim oRootNode As TreeNode
        Dim oNode As TreeNode
        Dim oMaxOccursNode As TreeNode
        Dim oPrevMaxOccursNode As TreeNode
        Try
            oRootNode = DataTree.Nodes.Add("Root")
            ' Local object shadows the oXMLObject field, so the root gets its own Tag instance and
            ' the shared helper is not changed.
            Dim oXMLObject As New K2Utilities.XMLObject
            oXMLObject.DataType = K2Utilities.XMLObject.DataTypeEnum.String
            oRootNode.Tag = oXMLObject
            oRootNode.ImageIndex = 0
            DataTree.Refresh()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
        oRootNode = Nothing
        oNode = Nothing
        oMaxOccursNode = Nothing
        oPrevMaxOccursNode = Nothing
        xmlDoc = Nothing
        oXmlNode = Nothing
    End Sub

    ''' <summary>
    ''' Goes through the "Data Type" submenu of the element menu and checks only the item whose
    ''' trimmed, lower-case text matches the argument, unchecking every other item there.
    ''' </summary>
    Private Function CheckMenuItem(ByVal strMenuItemName As String)
        Dim intCount As Integer
        Dim intSubCount As Integer
        For intCount = 0 To mnuDropDown.MenuItems.Count - 1
            If mnuDropDown.MenuItems(intCount).Text = "Data Type" Then
                For intSubCount = 0 To mnuDropDown.MenuItems(intCount).MenuItems.Count - 1
                    If mnuDropDown.MenuItems(intCount).MenuItems(intSubCount).Text.Trim.ToLower = strMenuItemName.Trim.ToLower Then
                        mnuDropDown.MenuItems(intCount).MenuItems(intSubCount).Checked = True
                    Else
                        mnuDropDown.MenuItems(intCount).MenuItems(intSubCount).Checked = False
                    End If
                Next
            End If
        Next
    End Function
    ''' <summary>
    ''' Same as CheckMenuItem but for the attribute context menu.
    ''' </summary>
    Private Function CheckAMenuItem(ByVal strMenuItemName As String)
        Dim intCount As Integer
        Dim intSubCount As Integer
        For intCount = 0 To mnuAttributeDropDown.MenuItems.Count - 1
            If mnuAttributeDropDown.MenuItems(intCount).Text = "Data Type" Then
                For intSubCount = 0 To mnuAttributeDropDown.MenuItems(intCount).MenuItems.Count - 1
                    If mnuAttributeDropDown.MenuItems(intCount).MenuItems(intSubCount).Text.Trim.ToLower = strMenuItemName.Trim.ToLower Then
                        mnuAttributeDropDown.MenuItems(intCount).MenuItems(intSubCount).Checked = True
                    Else
                        mnuAttributeDropDown.MenuItems(intCount).MenuItems(intSubCount).Checked = False
                    End If
                Next
            End If
        Next
    End Function
    ''' <summary>
    ''' Adds a child named "NewElement" under the right-clicked node with a String-typed XMLObject
    ''' and the leaf icon 2, expands the parent and opens the label for editing, so
    ''' DataTree_AfterLabelEdit checks the name the user types.
    ''' </summary>
    Public Function AddNode() As Boolean
        Dim oNode As TreeNode
        If Not selectedNode Is Nothing Then
            Try
                oNode = selectedNode.Nodes.Add("NewElement")
                Dim oXMLObject As New K2Utilities.XMLObject
                oXMLObject.DataType = K2Utilities.XMLObject.DataTypeEnum.String
                oNode.Tag = oXMLObject
                oNode.ImageIndex = 2
                DataTree.Refresh()
                selectedNode.Expand()
                oNode.BeginEdit()
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
            End Try
        End If
        oNode = Nothing
    End Function
    ''' <summary>
    ''' Opens the label of the right-clicked node for editing; DataTree_AfterLabelEdit then checks
    ''' the new name.
    ''' </summary>
    Public Function EditNode() As Boolean
        If Not selectedNode Is Nothing Then
            selectedNode.BeginEdit()
        End If
    End Function
    ''' <summary>
    ''' Acts on DataTree.SelectedNode, which a right-click also sets. A node with no parent is the
    ''' root and cannot be deleted; any other node with a Tag is removed together with its subtree
    ''' once the user confirms.
    ''' </summary>
    Public Function DeleteNode()
        If Not IsNothing(DataTree.SelectedNode.Parent) Then
            If Not IsNothing(DataTree.SelectedNode.Tag) Then
                Dim oXMLObject As K2Utilities.XMLObject = CType(DataTree.SelectedNode.Tag, K2Utilities.XMLObject)
                ' The prompt wording follows the node's SchemaType; any other schema type is left
                ' in place.
                Select Case oXMLObject.SchemaType
                    Case K2Utilities.XMLObject.SchemaTypeEnum.Attribute
                        If MsgBox("Are you sure you want to delete this Attribute ?", MsgBoxStyle.YesNo, "K2.net Studio") = MsgBoxResult.Yes Then
                            DataTree.SelectedNode.Remove()
                        End If
                    Case K2Utilities.XMLObject.SchemaTypeEnum.Element
                        If MsgBox("Are you sure you want to delete this Element ?", MsgBoxStyle.YesNo, "K2.net Studio") = MsgBoxResult.Yes Then
                            DataTree.SelectedNode.Remove()
                        End If
                End Select
            End If
        Else
            MsgBox("This is the root Node and cannot be deleted", MsgBoxStyle.Information, "K2.net Studio")
        End If
    End Function
    Private Sub mnuAddNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddNode.Click
        AddNode()
    End Sub

    Private Sub mnuRenameNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRenameNode.Click
        EditNode()
    End Sub

    Private Sub mnuDeleteAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeleteAttribute.Click
        DeleteNode()
    End Sub

    Private Sub mnuRenameAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRenameAttribute.Click
        EditNode()
    End Sub

    Private Sub mnuDeleteNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeleteNode.Click
        DeleteNode()
    End Sub

    ''' <summary>
    ''' The element data type handlers below all follow this pattern: set DataType on the clicked
    ''' node's XMLObject, store it back in Tag, then update the check marks in the element menu.
    ''' </summary>
    Private Sub mnuBoolean_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBoolean.Click
        Dim oXMLObject As K2Utilities.XMLObject
        Try
            ' A node without a Tag keeps no type; only the menu check marks change.
            If Not IsNothing(selectedNode.Tag) Then
                oXMLObject = CType(selectedNode.Tag, K2Utilities.XMLObject)
                oXMLObject.DataType = K2Utilities.XMLObject.DataTypeEnum.Boolean
                selectedNode.Tag = oXMLObject
            End If
            CheckMenuItem("mnuBoolean")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
        oXMLObject = Nothing
    End Sub

    Private Sub mnuDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDate.Click
        Dim oXMLObject As K2Utilities.XMLObject
        Try
            If Not IsNothing(selectedNode.Tag) Then
                oXMLObject = CType(selectedNode.Tag, K2Utilities.XMLObject)
                oXMLObject.DataType = K2Utilities.XMLObject.DataTypeEnum.Date
                selectedNode.Tag = oXMLObject
            End If
            CheckMenuItem("mnuDate")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
        oXMLObject = Nothing
    End Sub

    Private Sub mnuDecimal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDecimal.Click
        Dim oXMLObject As K2Utilities.XMLObject
        Try
            If Not IsNothing(selectedNode.Tag) Then
                oXMLObject = CType(selectedNode.Tag, K2Utilities.XMLObject)
                oXMLObject.DataType = K2Utilities.XMLObject.DataTypeEnum.Decimal
                selectedNode.Tag = oXMLObject
            End If
            CheckMenuItem("mnuDecimal")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
        oXMLObject = Nothing
    End Sub

    Private Sub mnuDouble_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDouble.Click
        Dim oXMLObject As K2Utilities.XMLObject
        Try
            If Not IsNothing(selectedNode.Tag) Then
                oXMLObject = CType(selectedNode.Tag, K2Utilities.XMLObject)
                oXMLObject.DataType = K2Utilities.XMLObject.DataTypeEnum.Double
                selectedNode.Tag = oXMLObject
            End If
            CheckMenuItem("mnuDouble")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
        oXMLObject = Nothing
    End Sub

    Private Sub mnuInteger_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInteger.Click
        Dim oXMLObject As K2Utilities.XMLObject
        Try
            If Not IsNothing(selectedNode.Tag) Then
                oXMLObject = CType(selectedNode.Tag, K2Utilities.XMLObject)
                oXMLObject.DataType = K2Utilities.XMLObject.DataTypeEnum.Integer
                selectedNode.Tag = oXMLObject
            End If
            CheckMenuItem("mnuInteger")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
        oXMLObject = Nothing
    End Sub

    Private Sub mnuLong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLong.Click
        Dim oXMLObject As K2Utilities.XMLObject
        Try
            If Not IsNothing(selectedNode.Tag) Then
                oXMLObject = CType(selectedNode.Tag, K2Utilities.XMLObject)
                oXMLObject.DataType = K2Utilities.XMLObject.DataTypeEnum.Long
                selectedNode.Tag = oXMLObject
            End If
            CheckMenuItem("mnuLong")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
        oXMLObject = Nothing
    End Sub


    Private Sub mnuString_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuString.Click
        Dim oXMLObject As K2Utilities.XMLObject
        Try
            If Not IsNothing(selectedNode.Tag) Then
                oXMLObject = CType(selectedNode.Tag, K2Utilities.XMLObject)
                oXMLObject.DataType = K2Utilities.XMLObject.DataTypeEnum.String
                selectedNode.Tag = oXMLObject
            End If
            CheckMenuItem("mnuString")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
        oXMLObject = Nothing
    End Sub

    ''' <summary>
    ''' Adds a child named "NewAttribute" under the clicked node, marked as an Attribute with icon 3
    ''' for both states, so drops onto it are refused and right-clicking it shows the attribute
    ''' menu.
    ''' </summary>
    Private Sub mnuNewAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewAttribute.Click
        Dim oNode As TreeNode
        If Not selectedNode Is Nothing Then
            Try
                oNode = selectedNode.Nodes.Add("NewAttribute")
                oNode.SelectedImageIndex = 3
                oNode.ImageIndex = 3
                Dim oXMLObject As New K2Utilities.XMLObject
                oXMLObject.DataType = K2Utilities.XMLObject.DataTypeEnum.String
                oXMLObject.SchemaType = K2Utilities.XMLObject.SchemaTypeEnum.Attribute
                oNode.Tag = oXMLObject
                DataTree.Refresh()
                selectedNode.Expand()
                oNode.BeginEdit()
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
            End Try
        End If
        oNode = Nothing
    End Sub

    ''' <summary>
    ''' The attribute data type handlers only set DataType on the clicked node's XMLObject;
    ''' DataTree_MouseDown sets the attribute menu's check marks from that type the next time the
    ''' menu opens.
    ''' </summary>
    Private Sub mnuABoolean_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuABoolean.Click
        Dim oXMLObject As K2Utilities.XMLObject
        Try
            If Not IsNothing(selectedNode.Tag) Then
                oXMLObject = CType(selectedNode.Tag, K2Utilities.XMLObject)
                oXMLObject.DataType = K2Utilities.XMLObject.DataTypeEnum.Boolean
                selectedNode.Tag = oXMLObject
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
        oXMLObject = Nothing
    End Sub

    Private Sub mnuADouble_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuADouble.Click
        Dim oXMLObject As K2Utilities.XMLObject
        Try
            If Not IsNothing(selectedNode.Tag) Then
                oXMLObject = CType(selectedNode.Tag, K2Utilities.XMLObject)
                oXMLObject.DataType = K2Utilities.XMLObject.DataTypeEnum.Double
                selectedNode.Tag = oXMLObject
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
        oXMLObject = Nothing
    End Sub

    Private Sub mnuAInteger_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAInteger.Click
        Dim oXMLObject As K2Utilities.XMLObject
        Try
            If Not IsNothing(selectedNode.Tag) Then
                oXMLObject = CType(selectedNode.Tag, K2Utilities.XMLObject)
                oXMLObject.DataType = K2Utilities.XMLObject.DataTypeEnum.Integer
                selectedNode.Tag = oXMLObject
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
        oXMLObject = Nothing
    End Sub

    Private Sub mnuALong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuALong.Click
        Dim oXMLObject As K2Utilities.XMLObject
        Try
            If Not IsNothing(selectedNode.Tag) Then
                oXMLObject = CType(selectedNode.Tag, K2Utilities.XMLObject)
                oXMLObject.DataType = K2Utilities.XMLObject.DataTypeEnum.Long
                selectedNode.Tag = oXMLObject
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
        oXMLObject = Nothing
    End Sub

    Private Sub mnuAString_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAString.Click
        Dim oXMLObject As K2Utilities.XMLObject
        Try
            If Not IsNothing(selectedNode.Tag) Then
                oXMLObject = CType(selectedNode.Tag, K2Utilities.XMLObject)
                oXMLObject.DataType = K2Utilities.XMLObject.DataTypeEnum.String
                selectedNode.Tag = oXMLObject
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
        oXMLObject = Nothing
    End Sub

    Private Sub mnuADecimal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuADecimal.Click
        Dim oXMLObject As K2Utilities.XMLObject
        Try
            If Not IsNothing(selectedNode.Tag) Then
                oXMLObject = CType(selectedNode.Tag, K2Utilities.XMLObject)
                oXMLObject.DataType = K2Utilities.XMLObject.DataTypeEnum.Decimal
                selectedNode.Tag = oXMLObject
            End If
            ' This call updates the element menu's check marks, not the attribute menu's.
            CheckMenuItem("mnuADecimal")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
        oXMLObject = Nothing
    End Sub

    Private Sub mnuADate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuADate.Click
        Dim oXMLObject As K2Utilities.XMLObject
        Try
            If Not IsNothing(selectedNode.Tag) Then
                oXMLObject = CType(selectedNode.Tag, K2Utilities.XMLObject)
                oXMLObject.DataType = K2Utilities.XMLObject.DataTypeEnum.Date
                selectedNode.Tag = oXMLObject
            End If
            CheckMenuItem("mnuADate")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
        oXMLObject = Nothing
    End Sub

    ''' <summary>
    ''' Clicking this label shows or hides the tree.
    ''' </summary>
    Private Sub Label3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label3.Click
        If DataTree.Visible = True Then
            DataTree.Visible = False
        Else
            DataTree.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Loads a chosen .xml or .xsd file through the helper, reads back the schema and metadata it
    ''' produced, fills the tree from that schema, then rebuilds txtSchema from the tree so the text
    ''' matches the tree exactly.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Dim xmlDoc As New xmlDocument
        Dim strXMLSchema As String = ""
        Try
            FileDialog.Filter = "XML, XSD files|*.xml;*.xsd;"
            If FileDialog.ShowDialog <> DialogResult.Cancel And Trim(FileDialog.FileName) <> "" Then
                Try
                    Me.Cursor = Cursors.WaitCursor
                    txtSchema.Cursor = Cursors.WaitCursor
                    Try
                        oXMLObject.DetermineXSDString(FileDialog.FileName, "")
                        Dim strMetaData As String
                        ' The schema is read into a local before LoadXSDTree, because that call
                        ' uses the same helper object that holds K2XMLSchema.
                        Dim strXMLSchemaSave As String = oXMLObject.K2XMLSchema
                        strMetaData = oXMLObject.K2XMLMetaData
                        oXMLObject.LoadXSDTree(strXMLSchemaSave, DataTree, FileDialog.FileName)
                        txtSchema.Text = Trim(oXMLObject.BuildXSDSchema(DataTree))
                        txtMetaData.Text = strMetaData.Trim
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
                    End Try
                    ' The wait cursor is reset on both the success and the error path, because the
                    ' inner Catch handles the error and lets control reach here.
                    Me.Cursor = Cursors.Default
                    txtSchema.Cursor = Cursors.Default
                Catch ex As Exception
                    Me.Cursor = Cursors.Default
                    txtSchema.Cursor = Cursors.Default
                    MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
                End Try
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' Resets the schema to empty and the tree to a lone Root node; metadata and XSLT text are
    ''' kept.
    ''' </summary>
    Private Sub cmdClearSchema_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearSchema.Click
        txtSchema.Text = ""
        DataTree.Nodes.Clear()
        LoadMainTree()
    End Sub

    ''' <summary>
    ''' Reads a chosen XSLT file into an XmlDocument and puts its full markup in txtXSLTDefinition;
    ''' a file that is not well-formed XML raises an error that is shown, and the text box keeps its
    ''' old contents.
    ''' </summary>
    Private Sub cmdBrowseXSLT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseXSLT.Click
        Dim xmlDoc As New xmlDocument
        Try
            FileDialog.Filter = "XSLT files|*.xsl;*.xslt;"
            If FileDialog.ShowDialog <> DialogResult.Cancel And Trim(FileDialog.FileName) <> "" Then
                Try
                    Me.Cursor = Cursors.WaitCursor
                    txtXSLTDefinition.Cursor = Cursors.WaitCursor
                    Try
                        ' With no resolver, loading does not fetch external DTDs or entities named
                        ' in the file.
                        xmlDoc.XmlResolver = Nothing
                        xmlDoc.Load(FileDialog.FileName)
                        txtXSLTDefinition.Text = xmlDoc.OuterXml
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
                    End Try
                    Me.Cursor = Cursors.Default
                    txtXSLTDefinition.Cursor = Cursors.Default
                Catch ex As Exception
                    Me.Cursor = Cursors.Default
                    txtXSLTDefinition.Cursor = Cursors.Default
                    MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
                End Try
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' Empties only the XSLT text.
    ''' </summary>
    Private Sub cmdClearDefinition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearDefinition.Click
        txtXSLTDefinition.Text = ""
    End Sub

    ''' <summary>
    ''' Moves the dragged node, with its subtree, under the node below the cursor. Targets without a
    ''' Tag or marked as Attribute are refused, so attributes never get children.
    ''' </summary>
    Private Sub DataTree_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DataTree.DragDrop
        Dim intTreePtX As Integer
        Dim intTreePtY As Integer
        Dim oTargetNode As TreeNode
        Dim oXMLObject As K2Utilities.XMLObject
        Dim oDataObject As DataObject
        Dim oDraggedNode As TreeNode
        Dim oDroppedNode As TreeNode
        Try
            ' Drag coordinates are in screen space, so they are converted to tree client space
            ' before the hit test.
            intTreePtX = DataTree.PointToClient(New Point(e.X, e.Y)).X
            intTreePtY = DataTree.PointToClient(New Point(e.X, e.Y)).Y
            oTargetNode = DataTree.GetNodeAt(New Point(intTreePtX, intTreePtY))
            If Not IsNothing(oTargetNode) Then
                If IsNothing(oTargetNode.Tag) Then
                    Exit Sub
                Else
                    oXMLObject = CType(oTargetNode.Tag, K2Utilities.XMLObject)
                    If oXMLObject.SchemaType = K2Utilities.XMLObject.SchemaTypeEnum.Attribute Then
                        Exit Sub
                    End If
                End If
                If Not IsNothing(e.Data) Then
                    oDataObject = e.Data
                    If oDataObject.GetDataPresent(GetType(TreeNode)) Then
                        oDraggedNode = oDataObject.GetData(GetType(TreeNode))
                        ' A node cannot be dropped onto itself or onto one of its own descendants.
                        Dim oCheckNode As TreeNode = oTargetNode
                        Do While Not IsNothing(oCheckNode)
                            If oCheckNode Is oDraggedNode Then Exit Sub
                            oCheckNode = oCheckNode.Parent
                        Loop
                        ' The clone is attached under the target before the original is removed,
                        ' so the subtree is never detached from the tree.
                        oDroppedNode = oDraggedNode.Clone
                        oTargetNode.Nodes.Add(oDroppedNode)
                        DataTree.Nodes.Remove(oDraggedNode)
                        oTargetNode.Expand()
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' Cancels any name that has a forbidden character or a space and reopens the label for
    ''' editing, so the user must correct it before the name is kept.
    ''' </summary>
    Private Sub DataTree_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles DataTree.AfterLabelEdit
        Dim strExceptionMessage As String = ""
        If SourceCode.K2Utilities.GeneralMod.CheckForK2InvalidChar(e.Label, strExceptionMessage) Then
            MsgBox(strExceptionMessage, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "K2.net Studio")
            e.CancelEdit = True
            e.Node.BeginEdit()
        ElseIf InStr(e.Label, " ") Then
            MsgBox("An Element or Attribute may not contain spaces", MsgBoxStyle.Exclamation, "K2.net Studio")
            e.CancelEdit = True
            e.Node.BeginEdit()
        Else
            e.CancelEdit = False
        End If

    End Sub

    ''' <summary>
    ''' Sets the collapsed icon: 0 for the root element and 1 for any other element with
    ''' descendants. Attributes are left unchanged.
    ''' </summary>
    Private Sub DataTree_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles DataTree.AfterCollapse
        DataTree.SelectedNode = e.Node
        Dim oXMLObject As K2Utilities.XMLObject
        ' The cast expects every node to carry an XMLObject in Tag.
        oXMLObject = CType(DataTree.SelectedNode.Tag, K2Utilities.XMLObject)
        Select Case oXMLObject.SchemaType
            Case K2Utilities.XMLObject.SchemaTypeEnum.Element
                If DataTree.SelectedNode.Parent Is Nothing Then
                    DataTree.SelectedNode.SelectedImageIndex = 0
                Else
                    If DataTree.SelectedNode.GetNodeCount(True) > 0 Then
                        DataTree.SelectedNode.SelectedImageIndex = 1
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Sets the expanded icon before the node opens: 4 for the root element and 5 for any other
    ''' element with descendants.
    ''' </summary>
    Private Sub DataTree_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles DataTree.BeforeExpand
        DataTree.SelectedNode = e.Node
        Dim oXMLObject As K2Utilities.XMLObject
        oXMLObject = CType(DataTree.SelectedNode.Tag, K2Utilities.XMLObject)
        Select Case oXMLObject.SchemaType
            Case K2Utilities.XMLObject.SchemaTypeEnum.Element
                If DataTree.SelectedNode.Parent Is Nothing Then
                    DataTree.SelectedNode.SelectedImageIndex = 4
                Else
                    If DataTree.SelectedNode.GetNodeCount(True) > 0 Then
                        DataTree.SelectedNode.SelectedImageIndex = 5
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Chooses the selected icon from the node's role: root 0, element with descendants 1, element
    ''' with no children 2, attribute 3. The previous node first gets that value as its normal
    ''' ImageIndex, so its icon stays right after it loses selection.
    ''' </summary>
    Private Sub DataTree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles DataTree.AfterSelect
        If Not PrevSelectedNode Is Nothing Then
            ' Copies the icon worked out while the previous node was selected into its unselected
            ' state.
            PrevSelectedNode.ImageIndex = PrevSelectedNode.SelectedImageIndex
        End If
        DataTree.SelectedNode = e.Node

        Dim oXMLObject As K2Utilities.XMLObject
        oXMLObject = CType(DataTree.SelectedNode.Tag, K2Utilities.XMLObject)

        Select Case oXMLObject.SchemaType
            Case K2Utilities.XMLObject.SchemaTypeEnum.Element
                If DataTree.SelectedNode.Parent Is Nothing Then
                    DataTree.SelectedNode.SelectedImageIndex = 0
                Else
                    If DataTree.SelectedNode.GetNodeCount(True) > 0 Then
                        DataTree.SelectedNode.SelectedImageIndex = 1
                    Else
                        DataTree.SelectedNode.SelectedImageIndex = 2
                    End If
                End If
            Case K2Utilities.XMLObject.SchemaTypeEnum.Attribute
                DataTree.SelectedNode.SelectedImageIndex = 3
        End Select
        ' Remembered so the next selection can fix this node's icon.
        PrevSelectedNode = DataTree.SelectedNode
    End Sub

    ''' <summary>
    ''' Accepts every effect so any drag over the tree is let through; DataTree_DragDrop decides
    ''' what to do with it.
    ''' </summary>
    Private Sub DataTree_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DataTree.DragEnter
        e.Effect = DragDropEffects.All
    End Sub

    ''' <summary>
    ''' Starts a drag only for the left button; the TreeNode itself is the drag data, which
    ''' DataTree_DragDrop reads back with GetData(GetType(TreeNode)).
    ''' </summary>
    Private Sub DataTree_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles DataTree.ItemDrag
        Try
            If e.Button = MouseButtons.Left Then
                If TypeOf e.Item Is TreeNode Then
                    Me.DoDragDrop(e.Item, DragDropEffects.All)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' The Delete key takes the same confirm-and-remove path as the menu, but only for a selected
    ''' node that carries a Tag.
    ''' </summary>
    Private Sub DataTree_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataTree.KeyDown
        Try
            If e.KeyCode = Keys.Delete Then
                If Not IsNothing(DataTree.SelectedNode) Then
                    If Not IsNothing(DataTree.SelectedNode.Tag) Then
                        DeleteNode()
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' On a right-click, hit-tests the node under the mouse, selects it, stores it in selectedNode
    ''' and opens the attribute or element menu with the check mark on the data type name that
    ''' GetDataString gives for that node. Nodes without a Tag get no menu.
    ''' </summary>
    Private Sub DataTree_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataTree.MouseDown
        Dim intCount As Integer
        Dim intSubCount As Integer
        If e.Button = MouseButtons.Right Then
            Try
                ' Mouse event coordinates are already client coordinates, so no conversion is
                ' needed here.
                selectedNode = DataTree.GetNodeAt(New Point(e.X, e.Y))
                If Not selectedNode Is Nothing Then
                    selectedNode.TreeView.SelectedNode = selectedNode
                    Dim bTargetOK As Boolean = False
                    If Not IsNothing(selectedNode.Tag) Then
                        Dim oXMLObject As K2Utilities.XMLObject = CType(selectedNode.Tag, K2Utilities.XMLObject)
                        Dim enmDataType As K2Utilities.XMLObject.DataTypeEnum = oXMLObject.DataType
                        If oXMLObject.SchemaType = K2Utilities.XMLObject.SchemaTypeEnum.Attribute Then
                            For intCount = 0 To mnuAttributeDropDown.MenuItems.Count - 1
                                If mnuAttributeDropDown.MenuItems(intCount).Text = "Data Type" Then
                                    For intSubCount = 0 To mnuAttributeDropDown.MenuItems(intCount).MenuItems.Count - 1
                                        ' Menu text and the type name are both trimmed and
                                        ' lower-cased, so a difference only in case or spacing
                                        ' still matches.
                                        If mnuAttributeDropDown.MenuItems(intCount).MenuItems(intSubCount).Text.Trim.ToLower = oXMLObject.GetDataString(enmDataType, oXMLObject.UserDataType).Trim.ToLower Then
                                            mnuAttributeDropDown.MenuItems(intCount).MenuItems(intSubCount).Checked = True
                                        Else
                                            mnuAttributeDropDown.MenuItems(intCount).MenuItems(intSubCount).Checked = False
                                        End If
                                    Next
                                End If
                            Next
                            mnuAttributeDropDown.Show(DataTree, New Point(e.X, e.Y))
                        Else
                            For intCount = 0 To mnuDropDown.MenuItems.Count - 1
                                If mnuDropDown.MenuItems(intCount).Text = "Data Type" Then
                                    For intSubCount = 0 To mnuDropDown.MenuItems(intCount).MenuItems.Count - 1
                                        If mnuDropDown.MenuItems(intCount).MenuItems(intSubCount).Text.Trim.ToLower = oXMLObject.GetDataString(enmDataType, oXMLObject.UserDataType).Trim.ToLower Then
                                            mnuDropDown.MenuItems(intCount).MenuItems(intSubCount).Checked = True
                                        Else
                                            mnuDropDown.MenuItems(intCount).MenuItems(intSubCount).Checked = False
                                        End If
                                    Next
                                End If
                            Next
                            mnuDropDown.Show(DataTree, New Point(e.X, e.Y))
                        End If
                    End If
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Writes the current schema text, trimmed, to a chosen .xsd file.
    ''' </summary>
    Private Sub cmdCreateFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCreateFile.Click
        Try
            SaveFileDialog1.Filter = "XSD files|*.xsd;"
            If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
                Dim file As System.IO.FileStream
                Dim fstream As System.IO.StreamWriter
                If SaveFileDialog1.CheckFileExists Then
                    Try
                        ' A failed delete shows its message and stops before anything is written.
                        System.IO.File.Delete(SaveFileDialog1.FileName)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
                        Exit Sub
                    End Try
                End If
                ' File.Create creates the file or truncates an existing one; closing the writer
                ' flushes the text into it before the stream is closed.
                file = System.IO.File.Create(SaveFileDialog1.FileName)
                fstream = New System.IO.StreamWriter(file)
                fstream.Write(txtSchema.Text.Trim)
                fstream.Close()
                file.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

#End Region

End Class
