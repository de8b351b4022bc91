''' <summary>
''' A dialog that edits one XML field of a process or activity: its name, XSD schema, metadata, XSLT
''' text and the hidden, audit and on-demand flags. The schema is edited as a tree in DataTree. Each
''' node's Tag holds an XMLObject that records whether the node is an element or an attribute and
''' what its data type is. The shared oXMLObject turns schema text into that tree and builds the
''' text back from it. The constructors choose the field collection, load the existing field when
''' editing, and fill the form. The context menus act on the node last right-clicked. OK rebuilds
''' the schema from the tree, validates it, and writes either a newly added field or the edited one.
''' </summary>
Public Class XMLFieldDetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared converter between schema text and the tree, used by LoadXSDTree, BuildXSDSchema and
    ''' DetermineXSDString. It is separate from the per-node XMLObjects kept in each node's Tag.
    ''' </summary>
    Dim oXMLObject As New XMLObject
    ''' <summary>
    ''' The node the context-menu handlers and DeleteNode act on; MouseDown sets it on right-click
    ''' and KeyDown sets it on Delete. It starts as an unattached node rather than Nothing, so the
    ''' Is Nothing guards pass until a right-click replaces it.
    ''' </summary>
    Dim selectedNode As New TreeNode
    ''' <summary>
    ''' Node that was selected before the current one. AfterSelect copies its SelectedImageIndex
    ''' into its ImageIndex when the selection moves on.
    ''' </summary>
    Dim PrevSelectedNode As New TreeNode
    ''' <summary>
    ''' In edit mode the constructor fills this from the collection; in add mode OK fills it with
    ''' the new field. It is public, so the caller can read the result after DialogResult.OK.
    ''' </summary>
    Public oXMLField As K2Studio.XmlField
    Dim oXMLFields As K2Studio.XmlFields
    ''' <summary>
    ''' Name the field had when the dialog opened in edit mode, and empty in add mode. ValidateData
    ''' skips the duplicate check against this name, so saving an unchanged name is not rejected.
    ''' </summary>
    Private CurrentName As String = ""
    ''' <summary>
    ''' True makes OK add a new field to oXMLFields; False makes OK update the field loaded into
    ''' oXMLField.
    ''' </summary>
    Public bAdd As Boolean


    ''' <summary>
    ''' Opens the dialog on an activity's XML fields. FieldName is used only in edit mode; lSchema
    ''' seeds the tree only when no existing field is loaded.
    ''' </summary>
    Public Sub New(ByVal oActivity As K2Studio.Activity, ByVal bAdd As Boolean, _
    Optional ByVal FieldName As String = "", Optional ByVal lSchema As String = "")
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Any exception here, such as a failed lookup of FieldName, shows a message and skips
        ' PopulateForm, so the form opens with default controls.
        Try
            Me.bAdd = bAdd
            oXMLFields = oActivity.XmlFields
            If bAdd = False Then
                ' The field is looked up before PopulateForm runs, because PopulateForm takes the
                ' edit path only when oXMLField is set.
                oXMLField = oXMLFields.Item(FieldName)
                CurrentName = FieldName
            End If
            PopulateForm(lSchema)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try

    End Sub

    ''' <summary>
    ''' Same as the activity constructor, but takes the field collection from a process.
    ''' </summary>
    Public Sub New(ByVal oProcess As K2Studio.Process, ByVal bAdd As Boolean, _
    Optional ByVal FieldName As String = "", Optional ByVal lSchema As String = "")
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Try
            Me.bAdd = bAdd
            oXMLFields = oProcess.XmlFields
            If bAdd = False Then
                oXMLField = oXMLFields.Item(FieldName)
                CurrentName = FieldName
            End If
            PopulateForm(lSchema)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try

    End Sub

#Region "Form Controls"

    ''' <summary>
    ''' Closes the dialog without writing anything back to the field collection.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Validates the form and writes all of its values to either a new or an existing field. On
    ''' success the dialog closes with OK; on failure it stays open.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try

            ' The schema text is regenerated from the tree before validation. The tree is
            ' therefore what gets saved, and any text typed directly into txtSchema is replaced.
            txtSchema.Text = oXMLObject.BuildXSDSchema(DataTree)

            Dim strName As String = Trim(txtName.Text)

            If Me.ValidateData(Me.Name) Then

                ' The add and edit branches set the same six properties. The add branch first
                ' creates the field through Add with the trimmed name, while the edit branch
                ' renames the existing field in place.
                If bAdd = True Then
                    oXMLField = oXMLFields.Add(strName)
                    oXMLField.Schema = txtSchema.Text
                    oXMLField.MetaData = txtMetaData.Text
                    oXMLField.Hidden = chkHiddenField.Checked
                    oXMLField.Audit = chkAuditTrail.Checked
                    oXMLField.OnDemand = chkDataOnDemand.Checked
                    oXMLField.Xsl = txtXSLTDefinition.Text.Trim
                Else
                    oXMLField.Name = strName
                    oXMLField.Schema = txtSchema.Text
                    oXMLField.MetaData = txtMetaData.Text
                    oXMLField.Hidden = chkHiddenField.Checked
                    oXMLField.Audit = chkAuditTrail.Checked
                    oXMLField.OnDemand = chkDataOnDemand.Checked
                    oXMLField.Xsl = txtXSLTDefinition.Text.Trim
                End If

                ' DialogResult is set only on this path, so a failed validation or a caught
                ' exception leaves the dialog open.
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' Runs its checks in order: name present, schema present, no invalid characters, and no
    ''' duplicate name. The first failure shows a message and returns False. On an exception it
    ''' shows the message and falls off the end, returning the Boolean default of False, so OK does
    ''' not close the dialog.
    ''' </summary>
    Private Function ValidateData(ByVal strName As String) As Boolean
        ' check for name
        Try
            If txtName.Text.Length = 0 Then
                MsgBox("Please enter a Name.", MsgBoxStyle.OkOnly, "K2.net Studio")
                txtName.Focus()
                Return False
                ' check for schema
            ElseIf txtSchema.Text.Length = 0 Then
                MsgBox("Please enter a Schema.", MsgBoxStyle.OkOnly, "K2.net Studio")
                txtSchema.Focus()
                Return False
            Else
                Dim m_errormsg As String = ""
                ' CheckForK2InvalidChar returns True when the name contains characters it rejects,
                ' and fills m_errormsg with the text to show.
                If CheckForK2InvalidChar(txtName.Text, m_errormsg) Then
                    MsgBox(m_errormsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
                    Return False
                End If
                Dim i As Integer
                ' The comparison trims and upper-cases both sides. For example, with fields
                ' "Order" and "Customer" and "Order" being edited, typing "order " passes because
                ' it matches CurrentName, while typing "customer" is rejected.
                For i = 0 To oXMLFields.Count - 1 Step 1
                    If oXMLFields.Item(i).Name.Trim.ToUpper = txtName.Text.Trim.ToUpper And _
                    Not txtName.Text.Trim.ToUpper = CurrentName.Trim.ToUpper Then
                        MsgBox("An XML Field with this name already exists. Please enter a another Name.", _
                        MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
                        Return False
                    End If
                Next
                Return True
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Function

    ''' <summary>
    ''' Fills the controls and the tree from the loaded field, from the schema passed in, or from a
    ''' fresh single root.
    ''' </summary>
    Public Sub PopulateForm(ByVal Schema As String)
        Try

            ' Edit mode: copies every field property into the controls, then builds the tree from
            ' the field's stored schema.
            If Not IsNothing(oXMLField) Then
                txtSchema.Text = oXMLField.Schema
                txtName.Text = oXMLField.Name
                chkAuditTrail.Checked = oXMLField.Audit
                chkHiddenField.Checked = oXMLField.Hidden
                chkDataOnDemand.Checked = oXMLField.OnDemand
                txtXSLTDefinition.Text = oXMLField.Xsl.Trim
                txtMetaData.Text = oXMLField.MetaData
                oXMLObject.LoadXSDTree(txtSchema.Text, DataTree, "")
            Else
                ' A new field starts with the audit trail checked and the other flags left as
                ' designed.
                chkAuditTrail.Checked = True
                ' A non-empty schema passed to the constructor seeds the tree; otherwise the tree
                ' starts with just the "Root" node.
                If Schema.Trim.Length > 0 Then
                    oXMLObject.LoadXSDTree(Schema.Trim, DataTree, "")
                Else
                    LoadMainTree()
                End If
            End If
            DataTree.Visible = True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Adds a top-level "Root" node tagged with a string-typed XMLObject and image 0. It does not
    ''' clear the tree first, so calling it on a non-empty tree adds another top-level node;
    ''' cmdClearSchema clears before calling it.
    ''' </summary>
    Public Sub LoadMainTree()
        Dim Node As TreeNode
        Dim rootNode As TreeNode
        Dim objNode As TreeNode
        Dim Node2 As TreeNode
        Dim objDoc As System.Xml.XmlDocument = New System.Xml.XmlDocument
        Dim objDocRoot As System.Xml.XmlNode

        Try
            rootNode = DataTree.Nodes.Add("Root")
            Dim obj As New XMLObject
            obj.DataType = obj.DataTypeEnum.dString
            rootNode.Tag = obj
            rootNode.ImageIndex = 0
            DataTree.Refresh()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try

        rootNode = Nothing
        Node = Nothing
        objNode = Nothing
        Node2 = Nothing
        objDoc = Nothing
        objDocRoot = Nothing

    End Sub

#Region "Popup Menu"

#Region "Private Function CheckMenuItem(ByVal strMenuItemName As String)"
    ''' <summary>
    ''' Looks for the "Data Type" submenu under mnuDropDown by its exact text. It checks each item
    ''' whose text equals the argument, ignoring case and surrounding spaces, and unchecks every
    ''' other item. No value is returned.
    ''' </summary>
    Private Function CheckMenuItem(ByVal strMenuItemName As String)
        Dim i As Integer
        For i = 0 To mnuDropDown.MenuItems.Count - 1
            If mnuDropDown.MenuItems(i).Text = "Data Type" Then
                Dim j As Integer
                For j = 0 To mnuDropDown.MenuItems(i).MenuItems.Count - 1
                    If mnuDropDown.MenuItems(i).MenuItems(j).Text.Trim.ToLower = strMenuItemName.Trim.ToLower Then
                        mnuDropDown.MenuItems(i).MenuItems(j).Checked = True
                    Else
                        mnuDropDown.MenuItems(i).MenuItems(j).Checked = False
                    End If
                Next
            End If
        Next
    End Function
#End Region

#Region "Private Function CheckAMenuItem(ByVal strMenuItemName As String)"
    ''' <summary>
    ''' Same check-mark logic as CheckMenuItem, applied to the attribute context menu.
    ''' </summary>
    Private Function CheckAMenuItem(ByVal strMenuItemName As String)
        Dim i As Integer
        For i = 0 To mnuAttributeDropDown.MenuItems.Count - 1
            If mnuAttributeDropDown.MenuItems(i).Text = "Data Type" Then
                Dim j As Integer
                For j = 0 To mnuAttributeDropDown.MenuItems(i).MenuItems.Count - 1
                    If mnuAttributeDropDown.MenuItems(i).MenuItems(j).Text.Trim.ToLower = strMenuItemName.Trim.ToLower Then
                        mnuAttributeDropDown.MenuItems(i).MenuItems(j).Checked = True
                    Else
                        mnuAttributeDropDown.MenuItems(i).MenuItems(j).Checked = False
                    End If
                Next
            End If
        Next
    End Function
#End Region

#Region "Functions"

    ' This routine adds a new node to the currently selected node and allows the
    ' user to edit its name immediately.
    Public Function AddNode() As Boolean
        ' The new child gets a string-typed XMLObject whose SchemaType is left at XMLObject's
        ' default, unlike mnuNewAttribute, which sets dAttribute. BeginEdit opens the label at
        ' once so AfterLabelEdit validates the name. The function never assigns its Boolean
        ' result, so it returns False.
        Dim NewNode As TreeNode

        If Not selectedNode Is Nothing Then
            Try
                NewNode = selectedNode.Nodes.Add("NewElement")
                Dim obj As New XMLObject
                obj.DataType = obj.DataTypeEnum.dString
                NewNode.Tag = obj
                DataTree.Refresh()
                selectedNode.Expand()
                NewNode.BeginEdit()
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
            End Try
        End If
        NewNode = Nothing
    End Function

    ' This routine begins to edit the currently selected node.
    Public Function EditNode() As Boolean
        ' Opens the label editor on selectedNode; the name is accepted or rejected in
        ' DataTree_AfterLabelEdit.
        If Not selectedNode Is Nothing Then selectedNode.BeginEdit()
    End Function

    ' This routine deletes the current node.
    Public Function DeleteNode()
        ' A top-level node has no Parent, so it cannot be removed. Any other node is removed
        ' together with its whole subtree.
        If Not IsNothing(selectedNode.Parent) Then
            selectedNode.Remove()
        Else
            MsgBox("This is the root Node and cannot be deleted", MsgBoxStyle.Information)
        End If
    End Function

#End Region


#Region "Popup Menu for elements"

    ''' <summary>
    ''' Element-menu handlers delegate to the shared node routines, and the attribute menu reuses
    ''' the same EditNode and DeleteNode.
    ''' </summary>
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
    ''' Each element data-type handler sets DataType on the XMLObject in selectedNode's Tag, then
    ''' updates the check marks in the element menu. BuildXSDSchema later reads that DataType when
    ''' the schema is rebuilt.
    ''' </summary>
    Private Sub mnuBoolean_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBoolean.Click
        Dim obj As XMLObject
        Try
            If Not IsNothing(selectedNode.Tag) Then
                obj = selectedNode.Tag
                obj.DataType = obj.DataTypeEnum.dBoolean
                selectedNode.Tag = obj
            End If
            CheckMenuItem("mnuBoolean")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        obj = Nothing
    End Sub

    ''' <summary>
    ''' Same pattern as mnuBoolean_Click, setting the date type.
    ''' </summary>
    Private Sub mnuDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDate.Click
        Dim obj As XMLObject
        Try
            If Not IsNothing(selectedNode.Tag) Then
                obj = selectedNode.Tag
                obj.DataType = obj.DataTypeEnum.dDate
                selectedNode.Tag = obj
            End If
            CheckMenuItem("mnuDate")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        obj = Nothing
    End Sub

    ''' <summary>
    ''' Same pattern as mnuBoolean_Click, setting the decimal type.
    ''' </summary>
    Private Sub mnuDecimal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDecimal.Click
        Dim obj As XMLObject
        Try
            If Not IsNothing(selectedNode.Tag) Then
                obj = selectedNode.Tag
                obj.DataType = obj.DataTypeEnum.dDecimal
                selectedNode.Tag = obj
            End If
            CheckMenuItem("mnuDecimal")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        obj = Nothing
    End Sub

    ''' <summary>
    ''' Same pattern as mnuBoolean_Click, setting the double type.
    ''' </summary>
    Private Sub mnuDouble_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDouble.Click
        Dim obj As XMLObject
        Try
            If Not IsNothing(selectedNode.Tag) Then
                obj = selectedNode.Tag
                obj.DataType = obj.DataTypeEnum.dDouble
                selectedNode.Tag = obj
            End If
            CheckMenuItem("mnuDouble")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        obj = Nothing
    End Sub

    ''' <summary>
    ''' Same pattern as mnuBoolean_Click, setting the integer type.
    ''' </summary>
    Private Sub mnuInteger_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInteger.Click
        Dim obj As XMLObject
        Try
            If Not IsNothing(selectedNode.Tag) Then
                obj = selectedNode.Tag
                obj.DataType = obj.DataTypeEnum.dInteger
                selectedNode.Tag = obj
            End If
            CheckMenuItem("mnuInteger")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        obj = Nothing
    End Sub

    ''' <summary>
    ''' Same pattern as mnuBoolean_Click, setting the long type.
    ''' </summary>
    Private Sub mnuLong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLong.Click
        Dim obj As XMLObject
        Try
            If Not IsNothing(selectedNode.Tag) Then
                obj = selectedNode.Tag
                obj.DataType = obj.DataTypeEnum.dLong
                selectedNode.Tag = obj
            End If
            CheckMenuItem("mnuLong")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        obj = Nothing
    End Sub

    ''' <summary>
    ''' Same pattern as mnuBoolean_Click, setting the string type.
    ''' </summary>
    Private Sub mnuString_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuString.Click
        Dim obj As XMLObject
        Try
            If Not IsNothing(selectedNode.Tag) Then
                obj = selectedNode.Tag
                obj.DataType = obj.DataTypeEnum.dString
                selectedNode.Tag = obj
            End If
            CheckMenuItem("mnuString")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        obj = Nothing
    End Sub

    ''' <summary>
    ''' Adds a child marked as an attribute through SchemaType dAttribute, with image 3 both
    ''' selected and unselected. DragDrop refuses to drop onto such nodes, and MouseDown shows the
    ''' attribute menu for them.
    ''' </summary>
    Private Sub mnuNewAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewAttribute.Click
        Dim NewAttributeNode As TreeNode

        If Not selectedNode Is Nothing Then
            Try
                NewAttributeNode = selectedNode.Nodes.Add("NewAttribute")
                NewAttributeNode.SelectedImageIndex = 3
                NewAttributeNode.ImageIndex = 3
                Dim obj As New XMLObject
                obj.DataType = obj.DataTypeEnum.dString
                obj.SchemaType = obj.SchemaTypeEnum.dAttribute
                NewAttributeNode.Tag = obj
                DataTree.Refresh()
                selectedNode.Expand()
                NewAttributeNode.BeginEdit()
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
            End Try
        End If
        NewAttributeNode = Nothing
    End Sub

    ''' <summary>
    ''' The attribute data-type handlers only set DataType. MouseDown recomputes the attribute
    ''' menu's check marks from DataType each time before it shows the menu.
    ''' </summary>
    Private Sub mnuABoolean_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuABoolean.Click
        Dim obj As XMLObject
        Try
            If Not IsNothing(selectedNode.Tag) Then
                obj = selectedNode.Tag
                obj.DataType = obj.DataTypeEnum.dBoolean
                selectedNode.Tag = obj
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        obj = Nothing
    End Sub

    ''' <summary>
    ''' Attribute variant setting the double type.
    ''' </summary>
    Private Sub mnuADouble_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuADouble.Click
        Dim obj As XMLObject
        Try
            If Not IsNothing(selectedNode.Tag) Then
                obj = selectedNode.Tag
                obj.DataType = obj.DataTypeEnum.dDouble
                selectedNode.Tag = obj
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        obj = Nothing
    End Sub


    ''' <summary>
    ''' Attribute variant setting the integer type.
    ''' </summary>
    Private Sub mnuAInteger_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAInteger.Click
        Dim obj As XMLObject
        Try
            If Not IsNothing(selectedNode.Tag) Then
                obj = selectedNode.Tag
                obj.DataType = obj.DataTypeEnum.dInteger
                selectedNode.Tag = obj
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        obj = Nothing
    End Sub

    ''' <summary>
    ''' Attribute variant setting the long type.
    ''' </summary>
    Private Sub mnuALong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuALong.Click
        Dim obj As XMLObject
        Try
            If Not IsNothing(selectedNode.Tag) Then
                obj = selectedNode.Tag
                obj.DataType = obj.DataTypeEnum.dLong
                selectedNode.Tag = obj
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        obj = Nothing
    End Sub

    ''' <summary>
    ''' Attribute variant setting the string type.
    ''' </summary>
    Private Sub mnuAString_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAString.Click
        Dim obj As XMLObject
        Try
            If Not IsNothing(selectedNode.Tag) Then
                obj = selectedNode.Tag
                obj.DataType = obj.DataTypeEnum.dString
                selectedNode.Tag = obj
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        obj = Nothing
    End Sub

    ''' <summary>
    ''' Attribute variant setting the decimal type. It also calls CheckMenuItem, which updates the
    ''' element menu's check marks.
    ''' </summary>
    Private Sub mnuADecimal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuADecimal.Click
        Dim obj As XMLObject
        Try
            If Not IsNothing(selectedNode.Tag) Then
                obj = selectedNode.Tag
                obj.DataType = obj.DataTypeEnum.dDecimal
                selectedNode.Tag = obj
            End If
            CheckMenuItem("mnuADecimal")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        obj = Nothing
    End Sub

    ''' <summary>
    ''' Attribute variant setting the date type, with the same CheckMenuItem call as the decimal
    ''' handler.
    ''' </summary>
    Private Sub mnuADate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuADate.Click
        Dim obj As XMLObject
        Try
            If Not IsNothing(selectedNode.Tag) Then
                obj = selectedNode.Tag
                obj.DataType = obj.DataTypeEnum.dDate
                selectedNode.Tag = obj
            End If
            CheckMenuItem("mnuADate")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        obj = Nothing
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Loads an XML or XSD file chosen by the user. It replaces the tree, the schema text and the
    ''' metadata with what XMLObject derives from that file.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click

        Dim xmlDoc As New System.Xml.XmlDocument()
        Dim strMessage As String = ""

        Try

            FileDialog.Filter = "XML, XSD files|*.xml;*.xsd;"

            ' compare dialogue return with cancel.  cancel returns a value of 2.
            If Not FileDialog.ShowDialog = DialogResult.Cancel And Not Trim(FileDialog.FileName) = "" Then

                ' The inner Try keeps a load failure from skipping the cursor reset. The outer
                ' Catch also resets both cursors before showing its message.
                Try

                    ' begin wait cursor
                    Me.Cursor = Cursors.WaitCursor
                    txtSchema.Cursor = Cursors.WaitCursor

                    Try

                        ' DetermineXSDString reads the file and sets K2XMLSchema and
                        ' K2XMLMetaData, so those properties must be read only after this call.
                        oXMLObject.DetermineXSDString(FileDialog.FileName, "")
                        Dim Schema As String = oXMLObject.K2XMLSchema
                        Dim MetaData As String = oXMLObject.K2XMLMetaData

                        oXMLObject.LoadXSDTree(Schema, DataTree, FileDialog.FileName)
                        ' The schema text is rebuilt from the freshly loaded tree, so the text box
                        ' matches what OK would later save.
                        txtSchema.Text = Trim(oXMLObject.BuildXSDSchema(DataTree))
                        txtMetaData.Text = MetaData.Trim()

                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
                    End Try

                    ' reset wait cursor
                    Me.Cursor = Cursors.Default
                    txtSchema.Cursor = Cursors.Default

                Catch ex As Exception

                    Me.Cursor = Cursors.Default
                    txtSchema.Cursor = Cursors.Default
                    MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")

                End Try

            End If

        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")

        End Try

    End Sub

    ''' <summary>
    ''' Clearing the nodes before LoadMainTree leaves exactly one "Root" node, because LoadMainTree
    ''' only appends.
    ''' </summary>
    Private Sub cmdClearSchema_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearSchema.Click
        txtSchema.Text = ""
        DataTree.Nodes.Clear()
        LoadMainTree()
    End Sub

    Private Sub cmdClearDefinition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearDefinition.Click
        txtXSLTDefinition.Text = ""
    End Sub

    ''' <summary>
    ''' Loads an XSLT file and places its serialized XML into the definition box.
    ''' </summary>
    Private Sub cmdBrowseXSLT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseXSLT.Click
        Dim xmlDoc As New System.Xml.XmlDocument()

        Try
            FileDialog.Filter = "XSLT files|*.xsl;*.xslt;"

            ' compare dialogue return with cancel.  cancel returns a value of 2.
            If Not FileDialog.ShowDialog = DialogResult.Cancel And Not Trim(FileDialog.FileName) = "" Then

                Try

                    ' begin wait cursor
                    Me.Cursor = Cursors.WaitCursor
                    txtXSLTDefinition.Cursor = Cursors.WaitCursor

                    Try
                        ' Setting XmlResolver to Nothing stops XmlDocument from fetching external
                        ' resources the file refers to, such as DTDs or entities.
                        xmlDoc.XmlResolver = Nothing
                        xmlDoc.Load(FileDialog.FileName)
                        ' OuterXml re-serializes the parsed document, so whitespace and formatting
                        ' can differ from the file on disk.
                        txtXSLTDefinition.Text = xmlDoc.OuterXml
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
                    End Try

                    ' reset wait cursor
                    Me.Cursor = Cursors.Default
                    txtXSLTDefinition.Cursor = Cursors.Default

                Catch ex As Exception

                    Me.Cursor = Cursors.Default
                    txtXSLTDefinition.Cursor = Cursors.Default
                    MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")

                End Try

            End If

        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")

        End Try
    End Sub

#Region "Treeview Drag"

    ''' <summary>
    ''' Moves a dragged node under the node beneath the drop point. A drop is ignored when the
    ''' target is missing, has no Tag, is an attribute, or is the dragged node or one of its
    ''' descendants.
    ''' </summary>
    Private Sub DataTree_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DataTree.DragDrop
        ' Get the X and Y coordinates of the base location
        Dim xCoordinates As Integer
        Dim yCoordinates As Integer
        Dim oNode As TreeNode
        Dim oXMLObject As XMLObject
        Dim oDataObject As DataObject
        Dim nSource As TreeNode
        Dim nCopy As TreeNode

        Try

            ' DragEventArgs gives screen coordinates, so they are converted to client coordinates
            ' before GetNodeAt.
            xCoordinates = DataTree.PointToClient(New Point(e.X, e.Y)).X
            yCoordinates = DataTree.PointToClient(New Point(e.X, e.Y)).Y

            oNode = DataTree.GetNodeAt(xCoordinates, yCoordinates)

            If Not IsNothing(oNode) Then
                If IsNothing(oNode.Tag) Then
                Else
                    oXMLObject = oNode.Tag
                    ' Attributes cannot take child nodes, so a drop onto an attribute does
                    ' nothing.
                    If Not oXMLObject.SchemaType = oXMLObject.SchemaTypeEnum.dAttribute Then
                        If Not IsNothing(e.Data) Then
                            oDataObject = e.Data
                            If oDataObject.GetDataPresent(GetType(TreeNode)) Then
                                nSource = oDataObject.GetData(GetType(TreeNode))
                                ' The dragged node is cloned with its subtree and attached under
                                ' the target, and only then is the original removed, so the moved
                                ' branch keeps its children and tags. A drop onto the dragged node
                                ' or one of its descendants is ignored.
                                Dim nWalk As TreeNode = oNode
                                ' Example: with Root, then A, then B under A, then C under B,
                                ' dragging A onto C walks C, B, A and stops at A. nWalk is not
                                ' Nothing, so the drop is skipped and the tree does not form a
                                ' cycle.
                                Do While Not IsNothing(nWalk) AndAlso Not nWalk Is nSource
                                    nWalk = nWalk.Parent
                                Loop
                                If IsNothing(nWalk) Then
                                    nCopy = nSource.Clone
                                    oNode.Nodes.Add(nCopy)
                                    DataTree.Nodes.Remove(nSource)
                                    oNode.Expand()
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Rejects a new label that fails the invalid-character check or contains a space. The edit is
    ''' cancelled and reopened, so the user must fix the name or abandon the edit.
    ''' </summary>
    Private Sub DataTree_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles DataTree.AfterLabelEdit
        Dim m_errormsg As String = ""
        If CheckForK2InvalidChar(e.Label, m_errormsg) Then
            MsgBox(m_errormsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
            e.CancelEdit = True
            e.Node.BeginEdit()
        ElseIf InStr(e.Label, " ") Then
            MsgBox("An Element or Attribute may not contain spaces", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
            e.CancelEdit = True
            e.Node.BeginEdit()
        Else
            e.CancelEdit = False
        End If
    End Sub

    ''' <summary>
    ''' Sets the collapsed icons: 0 for a top-level element, and 1 for a lower element that still
    ''' has descendants. Other nodes keep their current image.
    ''' </summary>
    Private Sub DataTree_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles DataTree.AfterCollapse
        DataTree.SelectedNode = e.Node
        Dim obj As XMLObject = DataTree.SelectedNode.Tag
        Select Case obj.SchemaType
            Case obj.SchemaTypeEnum.dElement
                If DataTree.SelectedNode.Parent Is Nothing Then
                    DataTree.SelectedNode.SelectedImageIndex = 0
                ElseIf DataTree.SelectedNode.GetNodeCount(True) > 0 Then
                    DataTree.SelectedNode.SelectedImageIndex = 1
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Expanded counterparts of the AfterCollapse icons: 4 for a top-level element and 5 for a
    ''' lower element with descendants.
    ''' </summary>
    Private Sub DataTree_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles DataTree.BeforeExpand
        DataTree.SelectedNode = e.Node
        Dim obj As XMLObject = DataTree.SelectedNode.Tag
        Select Case obj.SchemaType
            Case obj.SchemaTypeEnum.dElement
                If DataTree.SelectedNode.Parent Is Nothing Then
                    DataTree.SelectedNode.SelectedImageIndex = 4
                ElseIf DataTree.SelectedNode.GetNodeCount(True) > 0 Then
                    DataTree.SelectedNode.SelectedImageIndex = 5
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Picks the selected icon from the node's kind: 0 for a top-level element, 1 for an element
    ''' with descendants, 2 for a leaf element, and 3 for an attribute.
    ''' </summary>
    Private Sub DataTree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles DataTree.AfterSelect

        ' Selects image
        If Not PrevSelectedNode Is Nothing Then
            ' Copying SelectedImageIndex into ImageIndex makes the node that loses selection keep
            ' the icon chosen for it here.
            PrevSelectedNode.ImageIndex = PrevSelectedNode.SelectedImageIndex
        End If
        DataTree.SelectedNode = e.Node
        Dim obj As XMLObject = DataTree.SelectedNode.Tag
        Select Case obj.SchemaType
            Case obj.SchemaTypeEnum.dElement
                If DataTree.SelectedNode.Parent Is Nothing Then
                    DataTree.SelectedNode.SelectedImageIndex = 0
                ElseIf DataTree.SelectedNode.GetNodeCount(True) > 0 Then
                    DataTree.SelectedNode.SelectedImageIndex = 1
                Else
                    DataTree.SelectedNode.SelectedImageIndex = 2
                End If
            Case obj.SchemaTypeEnum.dAttribute
                DataTree.SelectedNode.SelectedImageIndex = 3
        End Select
        ' Remembered so the next AfterSelect can fix this node's image once the selection moves
        ' away.
        PrevSelectedNode = DataTree.SelectedNode

    End Sub

    Private Sub DataTree_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DataTree.DragEnter
        ' Accepts every drag over the tree; the actual filtering happens in DataTree_DragDrop.
        e.Effect = DragDropEffects.Move Or DragDropEffects.Copy Or DragDropEffects.Scroll
    End Sub

    ''' <summary>
    ''' Only a left-button drag starts drag and drop. The TreeNode itself is the payload, which
    ''' DragDrop reads back with GetData(GetType(TreeNode)).
    ''' </summary>
    Private Sub DataTree_ItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles DataTree.ItemDrag
        Try
            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                If TypeOf e.Item Is TreeNode Then
                    DoDragDrop(e.Item, DragDropEffects.Move Or DragDropEffects.Copy Or DragDropEffects.Scroll)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' The Delete key goes through selectedNode and DeleteNode, so the top-level-node guard applies
    ''' here too; nodes without a Tag are skipped.
    ''' </summary>
    Private Sub DataTree_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataTree.KeyDown
        Try
            If e.KeyCode = Keys.Delete Then
                If Not IsNothing(DataTree.SelectedNode) Then
                    If Not IsNothing(DataTree.SelectedNode.Tag) Then
                        selectedNode = DataTree.SelectedNode
                        DeleteNode()
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' On right-click this selects the node under the pointer and stores it in selectedNode for the
    ''' menu handlers. It then ticks the "Data Type" item whose text matches GetDataString for the
    ''' node's type and shows the attribute or element menu to match.
    ''' </summary>
    Private Sub DataTree_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataTree.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            Try
                ' Right-clicking empty space sets selectedNode to Nothing and shows no menu.
                selectedNode = DataTree.GetNodeAt(e.X, e.Y)
                If Not selectedNode Is Nothing Then
                    selectedNode.TreeView.SelectedNode = selectedNode
                    Dim Checked As Boolean = False
                    Dim j As Integer
                    Dim k As Integer
                    Dim m As Integer
                    Dim l As Integer
                    If IsNothing(selectedNode.Tag) Then
                    Else
                        Dim oXMLObject As XMLObject = selectedNode.Tag
                        Dim oDataType As XMLObject.DataTypeEnum = oXMLObject.DataType

                        If oXMLObject.SchemaType = oXMLObject.SchemaTypeEnum.dAttribute Then
                            For m = 0 To mnuAttributeDropDown.MenuItems.Count - 1
                                If mnuAttributeDropDown.MenuItems(m).Text = "Data Type" Then
                                    For l = 0 To mnuAttributeDropDown.MenuItems(m).MenuItems.Count - 1
                                        ' An item is ticked when its text, trimmed and
                                        ' lower-cased, equals the display string XMLObject returns
                                        ' for this node's DataType and UserDataType.
                                        If mnuAttributeDropDown.MenuItems(m).MenuItems(l).Text.Trim.ToLower = oXMLObject.GetDataString(oDataType, oXMLObject.UserDataType).Trim.ToLower Then
                                            mnuAttributeDropDown.MenuItems(m).MenuItems(l).Checked = True
                                        Else
                                            mnuAttributeDropDown.MenuItems(m).MenuItems(l).Checked = False
                                        End If
                                    Next
                                End If
                            Next
                            mnuAttributeDropDown.Show(DataTree, New Point(e.X, e.Y))
                        Else
                            For j = 0 To mnuDropDown.MenuItems.Count - 1
                                If mnuDropDown.MenuItems(j).Text = "Data Type" Then
                                    For k = 0 To mnuDropDown.MenuItems(j).MenuItems.Count - 1
                                        If mnuDropDown.MenuItems(j).MenuItems(k).Text.Trim.ToLower = oXMLObject.GetDataString(oDataType, oXMLObject.UserDataType).Trim.ToLower Then
                                            mnuDropDown.MenuItems(j).MenuItems(k).Checked = True
                                        Else
                                            mnuDropDown.MenuItems(j).MenuItems(k).Checked = False
                                        End If
                                    Next
                                End If
                            Next
                            mnuDropDown.Show(DataTree, New Point(e.X, e.Y))
                        End If

                    End If
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Writes the current text of txtSchema, trimmed, to an .xsd file chosen by the user. Tree
    ''' edits made since the text was last rebuilt, by OK or Browse, are not included.
    ''' </summary>
    Private Sub cmdCreateFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCreateFile.Click
        Try
            Dim FileEntry As System.IO.FileStream
            Dim FileEntryStream As System.IO.StreamWriter

            SaveFileDialog1.Filter = "XSD files|*.xsd;"

            ' Check to see if a file was selected
            If (SaveFileDialog1.ShowDialog = DialogResult.OK) Then
                ' Does the file exist
                If (SaveFileDialog1.CheckFileExists) Then
                    ' Attempt to delete it
                    Try
                        ' If deleting the existing file fails, the message is shown and nothing is
                        ' written.
                        System.IO.File.Delete(SaveFileDialog1.FileName)
                    Catch t As Exception
                        MsgBox(t.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
                        Exit Sub
                    End Try
                End If
                ' Does not exist, create it
                FileEntry = System.IO.File.Create(SaveFileDialog1.FileName)
                ' Need a StreamWriter for this
                FileEntryStream = New System.IO.StreamWriter(FileEntry)
                ' Write
                FileEntryStream.Write(txtSchema.Text.Trim)
                ' Close Stream
                FileEntryStream.Close()
                ' Closing the file
                FileEntry.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

End Class
