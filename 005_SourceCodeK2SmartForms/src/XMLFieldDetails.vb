''' <summary>
''' A modal dialog that creates a new XML field or edits an existing one in the field collection of
''' an activity or a process. The field's schema is designed as a tree in DataTree. Each node's Tag
''' holds an XMLObject that records its data type and whether it is an element or an attribute. The
''' tree is filled from the field's stored schema, from a browsed XML/XSD file, or as a single Root
''' node. On OK, cmdOK_Click turns the tree back into XSD text, validates the inputs and writes them
''' onto the field. Right-click and the Delete key set selectedNode, and the context-menu handlers
''' then act on that node.
''' </summary>
Public Class XMLFieldDetails
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Builds the dialog for a field owned by an activity. InitializeComponent must run before
    ''' PopulateForm, because PopulateForm writes into the controls. When bAdd is False, FieldName
    ''' names the field to edit. Any exception from the lookup or from populating is shown in a
    ''' message box, and the form still opens.
    ''' </summary>
    Public Sub New(ByVal oActivity As K2Studio.Activity, ByVal bAdd As Boolean, Optional ByVal FieldName As String = "")
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call


        Try
            Me.bAdd = bAdd
            ' The collection is kept for two later uses: the duplicate-name scan in ValidateData
            ' and the Add call on OK.
            oXMLFields = oActivity.XmlFields

            If bAdd = False Then
                oXMLField = oXMLFields.Item(FieldName)
                ' CurrentName lets ValidateData accept the field's own name while editing, so
                ' keeping the name unchanged is not reported as a duplicate.
                CurrentName = FieldName
            End If

            'default binding
            PopulateForm()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the activity constructor, except that the field collection comes from a
    ''' process.
    ''' </summary>
    Public Sub New(ByVal oProcess As K2Studio.Process, ByVal bAdd As Boolean, Optional ByVal FieldName As String = "")
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
        Try
            Me.bAdd = bAdd
            oXMLFields = oProcess.XmlFields

            If bAdd = False Then
                oXMLField = oXMLFields.Item(FieldName)
                CurrentName = FieldName
            End If


            PopulateForm()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' A form-level helper that loads schema text into DataTree and builds XSD from it. It is
    ''' separate from the per-node XMLObject instances held in each node's Tag. Several handlers
    ''' declare a local with the same name, which hides this field inside them.
    ''' </summary>
    Private oXMLObject As New SourceCode.K2Utilities.XMLObject
    ''' <summary>
    ''' The node the context-menu commands and DeleteNode act on. DataTree_MouseDown sets it on
    ''' right-click and DataTree_KeyDown sets it on Delete. It starts as a new TreeNode that is not
    ''' part of the tree.
    ''' </summary>
    Private selectedNode As New System.Windows.Forms.TreeNode
    ''' <summary>
    ''' DataTree_AfterSelect uses this to give the previously selected node its selected-state icon
    ''' as its normal icon once another node is selected.
    ''' </summary>
    Private PrevSelectedNode As New System.Windows.Forms.TreeNode
    ''' <summary>
    ''' Public so the caller can read the new or edited field after the dialog closes with OK.
    ''' </summary>
    Public oXMLField As K2Studio.XmlField
    Private oXMLFields As K2Studio.XmlFields
    Private CurrentName As String = ""
    ''' <summary>
    ''' True takes the Add path in cmdOK_Click. False updates the field that was looked up by name
    ''' in the constructor.
    ''' </summary>
    Public bAdd As Boolean

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Cancel writes nothing to the field. Changes already made to the tree or text boxes are
        ' simply dropped with the form.
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            ' The schema text is regenerated from the tree before validation. The empty-schema
            ' check and the stored Schema therefore reflect the tree, not whatever was last typed
            ' into txtSchema.
            txtSchema.Text = Me.oXMLObject.BuildXSDSchema(DataTree)


            ' The trimmed name is what gets stored. ValidateData checks txtName.Text itself.
            Dim strName As String = Trim(txtName.Text)

            ' ValidateData shows its own message when it returns False, and the dialog stays open
            ' so the user can correct the input.
            If ValidateData(Me.Name) = True Then
                If bAdd = True Then
                    ' Add creates the field under the new name, then the remaining settings are
                    ' copied from the controls. Only the XSL text is trimmed; schema and metadata
                    ' are stored as they are.
                    oXMLField = oXMLFields.Add(strName)
                    oXMLField.Schema = txtSchema.Text
                    oXMLField.MetaData = txtMetaData.Text
                    oXMLField.Hidden = chkHiddenField.Checked
                    oXMLField.Audit = chkAuditTrail.Checked
                    oXMLField.OnDemand = chkDataOnDemand.Checked
                    oXMLField.Xsl = txtXSLTDefinition.Text.Trim
                Else
                    ' Edit mode renames the existing field in place and copies the same settings
                    ' as the add path.
                    oXMLField.Name = strName
                    oXMLField.Schema = txtSchema.Text
                    oXMLField.MetaData = txtMetaData.Text
                    oXMLField.Hidden = chkHiddenField.Checked
                    oXMLField.Audit = chkAuditTrail.Checked
                    oXMLField.OnDemand = chkDataOnDemand.Checked
                    oXMLField.Xsl = txtXSLTDefinition.Text.Trim
                End If
                ' OK is reported only after every setter has run. If one throws, the setters
                ' before it have already been applied, the message is shown, and the dialog stays
                ' open.
                DialogResult = DialogResult.OK
                Me.Close()
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' Checks run in this order, and the first failure stops: empty name, empty schema, invalid
    ''' characters in the name, then a name already used by another field in the collection.
    ''' </summary>
    Private Function ValidateData(ByVal strName As String) As Boolean
        Try

            Dim i As Integer
            If txtName.Text.Length = 0 Then
                MsgBox("Please enter a name", MsgBoxStyle.OkOnly, "K2.net Studio")
                txtName.Focus()
                Return False
            ElseIf txtSchema.Text.Length = 0 Then
                MsgBox("Please enter a Schema", MsgBoxStyle.OkOnly, "K2.net Studio")
                txtSchema.Focus()
                Return False
            Else
                Dim ErrMsg As String = ""
                ' CheckForK2InvalidChar returns True when the name is rejected and fills ErrMsg
                ' with the text to show.
                If SourceCode.K2Utilities.GeneralMod.CheckForK2InvalidChar(txtName.Text, ErrMsg) = True Then
                    MsgBox(ErrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
                    Return False
                End If

                Dim oXMLField As K2Studio.XmlField
                ' The comparison is trimmed and case-insensitive. Example: while adding,
                ' CurrentName is "", so typing "order" when "Order" exists is rejected. While
                ' editing "Order", typing "ORDER " matches CurrentName and passes.
                For i = 0 To oXMLFields.Count - 1
                    oXMLField = oXMLFields.Item(i)

                    'No need to check Editing on itself
                    If oXMLField.Name.Trim.ToUpper = txtName.Text.Trim.ToUpper And Not txtName.Text.Trim.ToUpper = CurrentName.Trim.ToUpper Then
                        MsgBox("An XML Field with this name already exists. Please select a new name", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
                        Return False
                    End If

                Next
            End If
            Return True
        Catch ex As Exception
            ' After a caught exception the function ends without a Return. A Boolean function then
            ' yields False, so cmdOK_Click does not save.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Function

    ''' <summary>
    ''' In edit mode, copies the field's stored settings into the controls and rebuilds the tree
    ''' from the stored schema. In add mode, sets the defaults and creates a single Root node.
    ''' </summary>
    Public Sub PopulateForm()
        Try
            If (Not IsNothing(oXMLField)) Then
                'The XMLField must have been passed in
                txtSchema.Text = oXMLField.Schema
                txtName.Text = oXMLField.Name
                chkAuditTrail.Checked = oXMLField.Audit
                chkHiddenField.Checked = oXMLField.Hidden
                chkDataOnDemand.Checked = oXMLField.OnDemand
                txtXSLTDefinition.Text = oXMLField.Xsl.Trim
                txtMetaData.Text = oXMLField.MetaData

                ' The tree is built from the schema text just placed in txtSchema, so tree and
                ' text start out describing the same schema.
                oXMLObject.LoadXSDTree(txtSchema.Text, DataTree)
            Else

                ' New fields start with the audit trail option checked.
                chkAuditTrail.Checked = True
                LoadMainTree()

            End If

            ' The tree is made visible on both paths, even when loading ended in the exception
            ' handler.
            DataTree.Visible = True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try

    End Sub

    ''' <summary>
    ''' Adds one "Root" node to whatever DataTree already holds. Its XMLObject has DataType String,
    ''' and SchemaType is left at XMLObject's default. cmdClearSchema_Click clears the tree before
    ''' calling this, so the tree then holds only Root.
    ''' </summary>
    Public Sub LoadMainTree()
        Dim NewNode As System.Windows.Forms.TreeNode
        Dim ParentNode As System.Windows.Forms.TreeNode
        Dim ChildNode As System.Windows.Forms.TreeNode
        Dim ChildNodeValues As System.Windows.Forms.TreeNode
        Dim oDoc As New Xml.XmlDocument
        Dim oXMLElement As Xml.XmlNode
        Try
            'Add the Root Node
            NewNode = Me.DataTree.Nodes.Add("Root")
            Dim oXMObject As New SourceCode.K2Utilities.XMLObject
            oXMObject.DataType = SourceCode.K2Utilities.XMLObject.DataTypeEnum.String
            NewNode.Tag = oXMObject
            ' Image 0 is the same image DataTree_AfterSelect gives a parentless element.
            NewNode.ImageIndex = 0
            Me.DataTree.Refresh()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try

        '*** B1604 - Release memory used in function 
        NewNode = Nothing
        ParentNode = Nothing
        ChildNode = Nothing
        ChildNodeValues = Nothing
        oDoc = Nothing
        oXMLElement = Nothing
        '*** End B1604
    End Sub

    ''' <summary>
    ''' Marks one item in the "Data Type" submenu of the element context menu as checked and clears
    ''' the rest. Only a top-level item whose text is exactly "Data Type" is searched. Sub-item text
    ''' is compared trimmed and lower-cased, so an argument of " String " would match "string".
    ''' </summary>
    Private Function CheckMenuItem(ByVal strMenuItemName As String)
        Dim i As Integer
        Dim j As Integer
        For i = 0 To Me.mnuDropDown.MenuItems.Count - 1
            If Me.mnuDropDown.MenuItems(i).Text = "Data Type" Then
                For j = 0 To Me.mnuDropDown.MenuItems(i).MenuItems.Count - 1
                    If (Me.mnuDropDown.MenuItems(i).MenuItems(j).Text.Trim.ToLower = strMenuItemName.Trim.ToLower) Then
                        Me.mnuDropDown.MenuItems(i).MenuItems(j).Checked = True
                    Else
                        Me.mnuDropDown.MenuItems(i).MenuItems(j).Checked = False
                    End If
                Next
            End If

        Next
    End Function

    ''' <summary>
    ''' Same radio-style checking as CheckMenuItem, applied to the attribute context menu.
    ''' </summary>
    Private Function CheckAMenuItem(ByVal strMenuItemName As String)
        Dim i As Integer
        Dim j As Integer
        For i = 0 To Me.mnuAttributeDropDown.MenuItems.Count - 1
            If Me.mnuAttributeDropDown.MenuItems(i).Text = "Data Type" Then
                For j = 0 To Me.mnuAttributeDropDown.MenuItems(i).MenuItems.Count - 1
                    If (Me.mnuAttributeDropDown.MenuItems(i).MenuItems(j).Text.Trim.ToLower = strMenuItemName.Trim.ToLower) Then
                        Me.mnuAttributeDropDown.MenuItems(i).MenuItems(j).Checked = True
                    Else
                        Me.mnuAttributeDropDown.MenuItems(i).MenuItems(j).Checked = False
                    End If
                Next
            End If

        Next
    End Function

    ''' <summary>
    ''' Adds a child element named "NewElement", typed as String, under selectedNode. The label is
    ''' opened for editing straight away, so the user names it and DataTree_AfterLabelEdit validates
    ''' that name.
    ''' </summary>
    Public Function AddNode() As Boolean
        Dim newNode As System.Windows.Forms.TreeNode
        If Not selectedNode Is Nothing Then
            Try
                'create a new node
                newNode = selectedNode.Nodes.Add("NewElement")
                Dim oXMObject As New SourceCode.K2Utilities.XMLObject
                oXMObject.DataType = SourceCode.K2Utilities.XMLObject.DataTypeEnum.String
                newNode.Tag = oXMObject

                Me.DataTree.Refresh()
                selectedNode.Expand()
                ' Expanding the parent first makes the new child visible before its label goes
                ' into edit mode.
                newNode.BeginEdit()

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
            End Try

        End If
        '*** B1604 - Release memory used in function 
        newNode = Nothing
        '*** End B1604
    End Function

    ''' <summary>
    ''' Opens the label editor on selectedNode. The new label is checked in DataTree_AfterLabelEdit.
    ''' </summary>
    Public Function EditNode() As Boolean
        If Not selectedNode Is Nothing Then
            selectedNode.BeginEdit()
        End If
    End Function

    ''' <summary>
    ''' A node with no parent is treated as the root and is not deleted. Any other node is removed
    ''' from the tree together with its child nodes.
    ''' </summary>
    Public Function DeleteNode()
        If Not IsNothing(selectedNode.Parent) Then
            selectedNode.Remove()
        Else
            MsgBox("This is the root Node and cannot be deleted", MsgBoxStyle.Information)
        End If
    End Function

    Private Sub mnuAddNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddNode.Click
        AddNode()
    End Sub

    Private Sub mnuRenameNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRenameNode.Click
        EditNode()
    End Sub

    ''' <summary>
    ''' Element and attribute deletion both go through DeleteNode on selectedNode.
    ''' </summary>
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
    ''' Each element data-type handler follows this pattern: cast the node's Tag to its XMLObject
    ''' and set DataType. The object is a reference, so the change already applies to the tagged
    ''' object before Tag is reassigned. A node without a Tag is left unchanged.
    ''' </summary>
    Private Sub mnuBoolean_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBoolean.Click
        Dim oXMLObject As SourceCode.K2Utilities.XMLObject
        Try
            If (Not IsNothing(Me.selectedNode.Tag)) Then
                oXMLObject = CType(Me.selectedNode.Tag, SourceCode.K2Utilities.XMLObject)
                oXMLObject.DataType = SourceCode.K2Utilities.XMLObject.DataTypeEnum.Boolean
                Me.selectedNode.Tag = oXMLObject
            End If
            ' DataTree_MouseDown recomputes every check mark from the node's data type each time a
            ' menu opens, so the marks shown always come from the tag.
            CheckMenuItem("mnuBoolean")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        '*** B1604 - Release memory used in function 
        oXMLObject = Nothing
        '*** End B1604
    End Sub

    ''' <summary>
    ''' Same pattern as mnuBoolean_Click, setting Date.
    ''' </summary>
    Private Sub mnuDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDate.Click
        Dim oXMLObject As SourceCode.K2Utilities.XMLObject
        Try
            If (Not IsNothing(Me.selectedNode.Tag)) Then
                oXMLObject = CType(Me.selectedNode.Tag, SourceCode.K2Utilities.XMLObject)
                oXMLObject.DataType = SourceCode.K2Utilities.XMLObject.DataTypeEnum.Date
                Me.selectedNode.Tag = oXMLObject
            End If
            CheckMenuItem("mnuDate")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        '*** B1604 - Release memory used in function 
        oXMLObject = Nothing
        '*** End B1604
    End Sub

    ''' <summary>
    ''' Same pattern, setting Decimal.
    ''' </summary>
    Private Sub mnuDecimal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDecimal.Click
        Dim oXMLObject As SourceCode.K2Utilities.XMLObject
        Try
            If (Not IsNothing(Me.selectedNode.Tag)) Then
                oXMLObject = CType(Me.selectedNode.Tag, SourceCode.K2Utilities.XMLObject)
                oXMLObject.DataType = SourceCode.K2Utilities.XMLObject.DataTypeEnum.Decimal
                Me.selectedNode.Tag = oXMLObject
            End If
            CheckMenuItem("mnuDecimal")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        '*** B1604 - Release memory used in function 
        oXMLObject = Nothing
        '*** End B1604
    End Sub

    ''' <summary>
    ''' Same pattern, setting Double.
    ''' </summary>
    Private Sub mnuDouble_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDouble.Click
        Dim oXMLObject As SourceCode.K2Utilities.XMLObject
        Try
            If (Not IsNothing(Me.selectedNode.Tag)) Then
                oXMLObject = CType(Me.selectedNode.Tag, SourceCode.K2Utilities.XMLObject)
                oXMLObject.DataType = SourceCode.K2Utilities.XMLObject.DataTypeEnum.Double
                Me.selectedNode.Tag = oXMLObject
            End If
            CheckMenuItem("mnuDouble")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        '*** B1604 - Release memory used in function 
        oXMLObject = Nothing
        '*** End B1604
    End Sub

    ''' <summary>
    ''' Same pattern, setting Integer.
    ''' </summary>
    Private Sub mnuInteger_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInteger.Click
        Dim oXMLObject As SourceCode.K2Utilities.XMLObject
        Try
            If (Not IsNothing(Me.selectedNode.Tag)) Then
                oXMLObject = CType(Me.selectedNode.Tag, SourceCode.K2Utilities.XMLObject)
                oXMLObject.DataType = SourceCode.K2Utilities.XMLObject.DataTypeEnum.Integer
                Me.selectedNode.Tag = oXMLObject
            End If
            CheckMenuItem("mnuInteger")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        '*** B1604 - Release memory used in function 
        oXMLObject = Nothing
        '*** End B1604
    End Sub

    ''' <summary>
    ''' Same pattern, setting Long.
    ''' </summary>
    Private Sub mnuLong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLong.Click
        Dim oXMLObject As SourceCode.K2Utilities.XMLObject
        Try
            If (Not IsNothing(Me.selectedNode.Tag)) Then
                oXMLObject = CType(Me.selectedNode.Tag, SourceCode.K2Utilities.XMLObject)
                oXMLObject.DataType = SourceCode.K2Utilities.XMLObject.DataTypeEnum.Long
                Me.selectedNode.Tag = oXMLObject
            End If
            CheckMenuItem("mnuLong")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        '*** B1604 - Release memory used in function 
        oXMLObject = Nothing
        '*** End B1604
    End Sub

    ''' <summary>
    ''' Same pattern, setting String, which is the type every new node starts with.
    ''' </summary>
    Private Sub mnuString_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuString.Click
        Dim oXMLObject As SourceCode.K2Utilities.XMLObject
        Try
            If (Not IsNothing(Me.selectedNode.Tag)) Then
                oXMLObject = CType(Me.selectedNode.Tag, SourceCode.K2Utilities.XMLObject)
                oXMLObject.DataType = SourceCode.K2Utilities.XMLObject.DataTypeEnum.String
                Me.selectedNode.Tag = oXMLObject
            End If
            CheckMenuItem("mnuString")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        '*** B1604 - Release memory used in function 
        oXMLObject = Nothing
        '*** End B1604
    End Sub

    ''' <summary>
    ''' Adds a child attribute named "NewAttribute" under selectedNode, using image 3 and SchemaType
    ''' Attribute. Being marked as an attribute makes the node refuse drops in DataTree_DragDrop and
    ''' show the attribute menu on right-click.
    ''' </summary>
    Private Sub mnuNewAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewAttribute.Click
        Dim newNode As System.Windows.Forms.TreeNode
        If Not selectedNode Is Nothing Then
            Try
                'create a new node
                newNode = selectedNode.Nodes.Add("NewAttribute")
                ' Both image indexes are set to 3, so the attribute icon is the same whether or
                ' not the node is selected.
                newNode.SelectedImageIndex = 3
                newNode.ImageIndex = 3
                Dim oXMObject As New SourceCode.K2Utilities.XMLObject
                oXMObject.DataType = SourceCode.K2Utilities.XMLObject.DataTypeEnum.String
                oXMObject.SchemaType = SourceCode.K2Utilities.XMLObject.SchemaTypeEnum.Attribute
                newNode.Tag = oXMObject
                Me.DataTree.Refresh()
                selectedNode.Expand()
                newNode.BeginEdit()

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
            End Try

        End If
        '*** B1604 - Release memory used in function 
        newNode = Nothing


        '*** End B1604

    End Sub

    ''' <summary>
    ''' The attribute data-type handlers set DataType on the tagged XMLObject in the same way as the
    ''' element handlers. The attribute menu's check marks are rebuilt from the tag when
    ''' DataTree_MouseDown next opens it.
    ''' </summary>
    Private Sub mnuABoolean_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuABoolean.Click
        Dim oXMLObject As SourceCode.K2Utilities.XMLObject
        Try
            If (Not IsNothing(Me.selectedNode.Tag)) Then
                oXMLObject = CType(Me.selectedNode.Tag, SourceCode.K2Utilities.XMLObject)
                oXMLObject.DataType = SourceCode.K2Utilities.XMLObject.DataTypeEnum.Boolean
                Me.selectedNode.Tag = oXMLObject
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        '*** B1604 - Release memory used in function 
        oXMLObject = Nothing
        '*** End B1604
    End Sub

    ''' <summary>
    ''' Same pattern for attributes, setting Double.
    ''' </summary>
    Private Sub mnuADouble_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuADouble.Click
        Dim oXMLObject As SourceCode.K2Utilities.XMLObject
        Try
            If (Not IsNothing(Me.selectedNode.Tag)) Then
                oXMLObject = CType(Me.selectedNode.Tag, SourceCode.K2Utilities.XMLObject)
                oXMLObject.DataType = SourceCode.K2Utilities.XMLObject.DataTypeEnum.Double
                Me.selectedNode.Tag = oXMLObject
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        '*** B1604 - Release memory used in function 
        oXMLObject = Nothing
        '*** End B1604
    End Sub

    ''' <summary>
    ''' Same pattern for attributes, setting Integer.
    ''' </summary>
    Private Sub mnuAInteger_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAInteger.Click
        Dim oXMLObject As SourceCode.K2Utilities.XMLObject
        Try
            If (Not IsNothing(Me.selectedNode.Tag)) Then
                oXMLObject = CType(Me.selectedNode.Tag, SourceCode.K2Utilities.XMLObject)
                oXMLObject.DataType = SourceCode.K2Utilities.XMLObject.DataTypeEnum.Integer
                Me.selectedNode.Tag = oXMLObject
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        '*** B1604 - Release memory used in function 
        oXMLObject = Nothing
        '*** End B1604
    End Sub

    ''' <summary>
    ''' Same pattern for attributes, setting Long.
    ''' </summary>
    Private Sub mnuALong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuALong.Click
        Dim oXMLObject As SourceCode.K2Utilities.XMLObject
        Try
            If (Not IsNothing(Me.selectedNode.Tag)) Then
                oXMLObject = CType(Me.selectedNode.Tag, SourceCode.K2Utilities.XMLObject)
                oXMLObject.DataType = SourceCode.K2Utilities.XMLObject.DataTypeEnum.Long
                Me.selectedNode.Tag = oXMLObject
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        '*** B1604 - Release memory used in function 
        oXMLObject = Nothing
        '*** End B1604
    End Sub

    ''' <summary>
    ''' Same pattern for attributes, setting String.
    ''' </summary>
    Private Sub mnuAString_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAString.Click
        Dim oXMLObject As SourceCode.K2Utilities.XMLObject
        Try
            If (Not IsNothing(Me.selectedNode.Tag)) Then
                oXMLObject = CType(Me.selectedNode.Tag, SourceCode.K2Utilities.XMLObject)
                oXMLObject.DataType = SourceCode.K2Utilities.XMLObject.DataTypeEnum.String
                Me.selectedNode.Tag = oXMLObject
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        '*** B1604 - Release memory used in function 
        oXMLObject = Nothing
        '*** End B1604
    End Sub

    ''' <summary>
    ''' Same pattern for attributes, setting Decimal.
    ''' </summary>
    Private Sub mnuADecimal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuADecimal.Click
        Dim oXMLObject As SourceCode.K2Utilities.XMLObject
        Try
            If (Not IsNothing(Me.selectedNode.Tag)) Then
                oXMLObject = CType(Me.selectedNode.Tag, SourceCode.K2Utilities.XMLObject)
                oXMLObject.DataType = SourceCode.K2Utilities.XMLObject.DataTypeEnum.Decimal
                Me.selectedNode.Tag = oXMLObject
            End If
            CheckMenuItem("mnuADecimal")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        '*** B1604 - Release memory used in function 
        oXMLObject = Nothing
        '*** End B1604
    End Sub

    ''' <summary>
    ''' Same pattern for attributes, setting Date.
    ''' </summary>
    Private Sub mnuADate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuADate.Click
        Dim oXMLObject As SourceCode.K2Utilities.XMLObject
        Try
            If (Not IsNothing(Me.selectedNode.Tag)) Then
                oXMLObject = CType(Me.selectedNode.Tag, SourceCode.K2Utilities.XMLObject)
                oXMLObject.DataType = SourceCode.K2Utilities.XMLObject.DataTypeEnum.Date
                Me.selectedNode.Tag = oXMLObject
            End If
            CheckMenuItem("mnuADate")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        '*** B1604 - Release memory used in function 
        oXMLObject = Nothing
        '*** End B1604
    End Sub

    ''' <summary>
    ''' Loads a schema from an XML or XSD file. DetermineXSDString reads the file and exposes the
    ''' schema and metadata text through K2XMLSchema and K2XMLMetaData. The schema is loaded into
    ''' the tree, and the metadata replaces txtMetaData.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Dim oXMLDoc As System.Xml.XmlDocument = New Xml.XmlDocument
        Dim strFileContent As String = ""

        Try
            Me.FileDialog.Filter = "XML, XSD files|*.xml;*.xsd;"
            ' The body runs only when the dialog was not cancelled and a non-blank file name was
            ' chosen. "And" evaluates both sides.
            If Not Me.FileDialog.ShowDialog = System.Windows.Forms.DialogResult.Cancel And Not Trim(FileDialog.FileName) = "" Then

                Try
                    Me.Cursor = Cursors.WaitCursor
                    txtSchema.Cursor = System.Windows.Forms.Cursors.WaitCursor

                    Dim strXSDSchema, strXSDMetadata As String
                    Try
                        oXMLObject.DetermineXSDString(FileDialog.FileName, "")
                        strXSDSchema = oXMLObject.K2XMLSchema
                        strXSDMetadata = oXMLObject.K2XMLMetaData

                        oXMLObject.LoadXSDTree(strXSDSchema, DataTree)

                        ' The schema text shown is rebuilt from the freshly loaded tree rather
                        ' than copied from the file, so it matches what cmdOK_Click will later
                        ' build from the same tree.
                        txtSchema.Text = Trim(Me.oXMLObject.BuildXSDSchema(DataTree))
                        txtMetaData.Text = strXSDMetadata.Trim()
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")

                    End Try

                    ' The wait cursors are restored after the inner handler has reported any load
                    ' error. The outer handler restores them again if anything else throws.
                    Me.Cursor = Cursors.Default
                    txtSchema.Cursor = System.Windows.Forms.Cursors.Default
                Catch ex As Exception
                    Me.Cursor = Cursors.Default
                    txtSchema.Cursor = System.Windows.Forms.Cursors.Default
                    MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
                End Try
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' The schema text is blanked and the tree is reset to a lone Root node. On OK, cmdOK_Click
    ''' rebuilds txtSchema from that tree before the empty-schema check runs.
    ''' </summary>
    Private Sub cmdClearSchema_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearSchema.Click
        txtSchema.Text = ""
        Me.DataTree.Nodes.Clear()
        LoadMainTree()

    End Sub

    Private Sub cmdClearDefinition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearDefinition.Click
        txtXSLTDefinition.Text = ""
    End Sub

    ''' <summary>
    ''' Loads an XSLT file into the definition box. The text stored is the document as re-serialized
    ''' by XmlDocument, not the raw file contents, so a file that is not well-formed XML is reported
    ''' and not loaded.
    ''' </summary>
    Private Sub cmdBrowseXSLT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseXSLT.Click
        Dim oXMLDoc As New Xml.XmlDocument
        ' With no resolver, external resources such as DTDs or entities referenced by the file are
        ' not fetched while it loads.
        oXMLDoc.XmlResolver = Nothing
        Try
            Me.FileDialog.Filter = "XSLT files|*.xsl;"
            If Not Me.FileDialog.ShowDialog = System.Windows.Forms.DialogResult.Cancel And Not Trim(FileDialog.FileName) = "" Then

                Try
                    Me.Cursor = Cursors.WaitCursor
                    txtXSLTDefinition.Cursor = System.Windows.Forms.Cursors.WaitCursor

                    Try
                        oXMLDoc.Load(FileDialog.FileName)
                        txtXSLTDefinition.Text = oXMLDoc.OuterXml
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
                    End Try

                    Me.Cursor = Cursors.Default
                    txtXSLTDefinition.Cursor = System.Windows.Forms.Cursors.Default
                Catch ex As Exception
                    Me.Cursor = Cursors.Default
                    txtXSLTDefinition.Cursor = System.Windows.Forms.Cursors.Default
                    MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
                End Try
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' Moves a dragged node under the node it is dropped on. Only element nodes that carry a tag
    ''' accept drops; dropping on an attribute, on an untagged node or on empty space does nothing.
    ''' </summary>
    Private Sub DataTree_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DataTree.DragDrop

        Dim iX As Integer
        Dim iY As Integer
        Dim DropTarget As System.Windows.Forms.TreeNode
        Dim oXMLObject As SourceCode.K2Utilities.XMLObject

        Try

            ' DragEventArgs coordinates are in screen space, so they are converted to the tree's
            ' client space before GetNodeAt.
            iX = DataTree.PointToClient(New Point(e.X, e.Y)).X
            iY = DataTree.PointToClient(New Point(e.X, e.Y)).Y
            DropTarget = DataTree.GetNodeAt(New Point(iX, iY))

            If Not IsNothing(DropTarget) Then
                If IsNothing(DropTarget.Tag) Then
                    Exit Sub
                End If

                oXMLObject = CType(DropTarget.Tag, SourceCode.K2Utilities.XMLObject)

                If oXMLObject.SchemaType = SourceCode.K2Utilities.XMLObject.SchemaTypeEnum.Attribute Then
                    Exit Sub
                End If

                If Not IsNothing(e.Data) Then
                    Dim dPaste As DataObject = CType(e.Data, DataObject)
                    If dPaste.GetDataPresent(GetType(System.Windows.Forms.TreeNode)) Then
                        Dim oTreeNode As TreeNode = CType(dPaste.GetData(GetType(System.Windows.Forms.TreeNode)), TreeNode)
                        ' A node cannot be moved onto itself or under one of its own descendants.
                        Dim oWalk As TreeNode = DropTarget
                        ' Walks from the drop target up to the root. Example: dragging A onto
                        ' A/B/C visits C, B and then A, finds the dragged node and stops, so
                        ' nothing moves.
                        Do While Not IsNothing(oWalk)
                            If oWalk Is oTreeNode Then
                                Exit Sub
                            End If
                            oWalk = oWalk.Parent
                        Loop
                        ' The clone carries the node's child nodes with it. Adding the clone and
                        ' then removing the original gives the effect of a move.
                        Dim fNode As TreeNode = CType(oTreeNode.Clone, TreeNode)

                        DropTarget.Nodes.Add(fNode)
                        DataTree.Nodes.Remove(oTreeNode)
                        DropTarget.Expand()
                    End If

                End If


            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")

        End Try
    End Sub

    ''' <summary>
    ''' A label with invalid characters or containing a space is refused. Its edit box is reopened
    ''' so the user must correct it before leaving.
    ''' </summary>
    Private Sub DataTree_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles DataTree.AfterLabelEdit
        Dim ErrMsg As String = ""
        If SourceCode.K2Utilities.GeneralMod.CheckForK2InvalidChar(e.Label, ErrMsg) = True Then
            MsgBox(ErrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
            e.CancelEdit = True
            e.Node.BeginEdit()
            Exit Sub
        End If

        ' InStr returns the 1-based position of the first space, or 0 if there is none. Example:
        ' "Order Id" gives 6, which counts as True, so the label is rejected.
        If InStr(e.Label, " ") Then
            MsgBox("An Element or Attribute may not contain spaces", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
            e.CancelEdit = True
            e.Node.BeginEdit()
        Else
            e.CancelEdit = False
        End If


    End Sub

    ''' <summary>
    ''' Selects the collapsed node and sets its selected-state icon to the collapsed form: 0 for the
    ''' root, 1 for an element that has descendants. GetNodeCount(True) counts all levels below the
    ''' node.
    ''' </summary>
    Private Sub DataTree_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles DataTree.AfterCollapse
        Dim oXMLObject As SourceCode.K2Utilities.XMLObject
        DataTree.SelectedNode = e.Node
        oXMLObject = CType(DataTree.SelectedNode.Tag, SourceCode.K2Utilities.XMLObject)
        Select Case oXMLObject.SchemaType
            Case SourceCode.K2Utilities.XMLObject.SchemaTypeEnum.Element
                'Set the Image bazzed on the Level
                If DataTree.SelectedNode.Parent Is Nothing Then
                    DataTree.SelectedNode.SelectedImageIndex = 0
                ElseIf DataTree.SelectedNode.GetNodeCount(True) > 0 Then
                    'Set it to a different image
                    DataTree.SelectedNode.SelectedImageIndex = 1
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Selects the node about to expand and sets its selected-state icon to the expanded form: 4
    ''' for the root, 5 for an element that has descendants.
    ''' </summary>
    Private Sub DataTree_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles DataTree.BeforeExpand
        Dim oXMLObject As SourceCode.K2Utilities.XMLObject
        DataTree.SelectedNode = e.Node
        oXMLObject = CType(DataTree.SelectedNode.Tag, SourceCode.K2Utilities.XMLObject)
        Select Case oXMLObject.SchemaType
            Case SourceCode.K2Utilities.XMLObject.SchemaTypeEnum.Element
                'Set the Image bazzed on the Level
                If DataTree.SelectedNode.Parent Is Nothing Then
                    Me.DataTree.SelectedNode.SelectedImageIndex = 4
                ElseIf DataTree.SelectedNode.GetNodeCount(True) > 0 Then
                    'Set it to a different image
                    Me.DataTree.SelectedNode.SelectedImageIndex = 5
                End If
        End Select
    End Sub

    ''' <summary>
    ''' The previous node first gets its selected icon as its normal icon, so the icon it had while
    ''' selected stays after it loses selection. The new node then gets an icon by kind: 0 for the
    ''' root, 1 for an element with children, 2 for a leaf element, 3 for an attribute.
    ''' </summary>
    Private Sub DataTree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles DataTree.AfterSelect
        Dim oXMLObject As SourceCode.K2Utilities.XMLObject
        If Not PrevSelectedNode Is Nothing Then
            PrevSelectedNode.ImageIndex = PrevSelectedNode.SelectedImageIndex
        End If

        DataTree.SelectedNode = e.Node
        oXMLObject = CType(DataTree.SelectedNode.Tag, SourceCode.K2Utilities.XMLObject)
        Select Case oXMLObject.SchemaType
            Case SourceCode.K2Utilities.XMLObject.SchemaTypeEnum.Element
                'Set the Image bazzed on the Level
                If DataTree.SelectedNode.Parent Is Nothing Then
                    DataTree.SelectedNode.SelectedImageIndex = 0
                ElseIf DataTree.SelectedNode.GetNodeCount(True) > 0 Then
                    'Set it to a different image
                    DataTree.SelectedNode.SelectedImageIndex = 1
                Else
                    DataTree.SelectedNode.SelectedImageIndex = 2
                End If

            Case SourceCode.K2Utilities.XMLObject.SchemaTypeEnum.Attribute
                DataTree.SelectedNode.SelectedImageIndex = 3
        End Select
        ' Remembered so the next selection can carry this node's icon into its normal state.
        PrevSelectedNode = DataTree.SelectedNode
    End Sub

    ''' <summary>
    ''' Every drag over the tree is accepted here. DataTree_DragDrop decides whether the drop
    ''' actually does anything.
    ''' </summary>
    Private Sub DataTree_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DataTree.DragEnter
        e.Effect = DragDropEffects.All
    End Sub

    ''' <summary>
    ''' Only left-button drags of tree nodes start a drag. The node itself is the payload that
    ''' DataTree_DragDrop reads back as a TreeNode.
    ''' </summary>
    Private Sub DataTree_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles DataTree.ItemDrag
        Try
            If e.Button = Windows.Forms.MouseButtons.Left AndAlso TypeOf e.Item Is System.Windows.Forms.TreeNode Then
                DoDragDrop(e.Item, DragDropEffects.All)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try

    End Sub

    ''' <summary>
    ''' DeleteNode acts on selectedNode, not on the tree's selection, so the field is synced to the
    ''' highlighted node first. Nodes without a Tag are ignored.
    ''' </summary>
    Private Sub DataTree_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataTree.KeyDown
        Try
            If e.KeyCode = Windows.Forms.Keys.Delete AndAlso Not IsNothing(DataTree.SelectedNode) AndAlso Not IsNothing(DataTree.SelectedNode.Tag) Then
                Me.selectedNode = DataTree.SelectedNode
                DeleteNode()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' A right-click hit-tests the node under the cursor, selects it, and opens either the
    ''' attribute menu or the element menu depending on its SchemaType. Clicks on empty space or on
    ''' an untagged node open no menu.
    ''' </summary>
    Private Sub DataTree_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataTree.MouseDown

        If e.Button = MouseButtons.Right Then 'Display the context menu for the cursor position
            Dim i As Integer
            Dim j As Integer
            Dim DataTypeEnum As SourceCode.K2Utilities.XMLObject.DataTypeEnum
            Dim blnFound As Boolean
            Dim oXMLObject As SourceCode.K2Utilities.XMLObject

            Try
                ' MouseEventArgs are already in client coordinates, so no conversion is needed
                ' here, unlike in DataTree_DragDrop.
                Me.selectedNode = DataTree.GetNodeAt(New Point(e.X, e.Y))
                If (Not Me.selectedNode Is Nothing) Then

                    'Make sure that node is selected in the treeview
                    Me.selectedNode.TreeView.SelectedNode = Me.selectedNode


                    blnFound = False

                    If (IsNothing(Me.selectedNode.Tag)) Then
                        Exit Sub
                    End If
                    oXMLObject = CType(Me.selectedNode.Tag, SourceCode.K2Utilities.XMLObject)
                    DataTypeEnum = oXMLObject.DataType

                    If (oXMLObject.SchemaType = SourceCode.K2Utilities.XMLObject.SchemaTypeEnum.Attribute) Then

                        For i = 0 To Me.mnuAttributeDropDown.MenuItems.Count - 1
                            If Me.mnuAttributeDropDown.MenuItems(i).Text = "Data Type" Then
                                For j = 0 To Me.mnuAttributeDropDown.MenuItems(i).MenuItems.Count - 1
                                    ' The submenu item whose text matches GetDataString for the
                                    ' node's DataType and UserDataType is checked and all others
                                    ' are cleared, so the menu opens showing the node's current
                                    ' type.
                                    If (Me.mnuAttributeDropDown.MenuItems(i).MenuItems(j).Text.Trim.ToLower = oXMLObject.GetDataString(DataTypeEnum, oXMLObject.UserDataType).Trim.ToLower) Then
                                        Me.mnuAttributeDropDown.MenuItems(i).MenuItems(j).Checked = True
                                    Else
                                        Me.mnuAttributeDropDown.MenuItems(i).MenuItems(j).Checked = False
                                    End If
                                Next
                            End If

                        Next

                        Me.mnuAttributeDropDown.Show(Me.DataTree, New Point(e.X, e.Y))
                    Else
                        For i = 0 To Me.mnuDropDown.MenuItems.Count - 1
                            If Me.mnuDropDown.MenuItems(i).Text = "Data Type" Then
                                For j = 0 To Me.mnuDropDown.MenuItems(i).MenuItems.Count - 1
                                    If (Me.mnuDropDown.MenuItems(i).MenuItems(j).Text.Trim.ToLower = oXMLObject.GetDataString(DataTypeEnum, oXMLObject.UserDataType).Trim.ToLower) Then
                                        Me.mnuDropDown.MenuItems(i).MenuItems(j).Checked = True
                                    Else
                                        Me.mnuDropDown.MenuItems(i).MenuItems(j).Checked = False
                                    End If
                                Next
                            End If

                        Next

                        Me.mnuDropDown.Show(Me.DataTree, New Point(e.X, e.Y))

                    End If
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
            End Try


        End If
    End Sub

End Class
