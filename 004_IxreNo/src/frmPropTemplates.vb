Imports System.IO
Imports System.Reflection
''' <summary>
''' Edits templates per tree node. Templates sit in m_templateCollection keyed "&lt;node text&gt;
''' &lt;name&gt;" and are filed under each node text in m_TreeTemplateColl.
''' </summary>
Public Class frmPropTemplates

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Dim i_MselectedNode As New System.Windows.Forms.TreeNode
    Dim i_PrevNode As New System.Windows.Forms.TreeNode
    Public m_TreeTemplateColl As New Collection 'Collection to store tree node key & collection
    Dim m_templateCollection As New Collection  'Collection to store template properties
    Dim m_globalTempCollection As New Collection  'Public collection for Templates
    ''' <summary>
    ''' Entries of the shown node as loaded; AddToCollection takes each out the first time its item
    ''' is selected.
    ''' </summary>
    Dim m_Collection As New Collection  'Collection to store the properties of the selected template in the User Control
    Public m_TypeName As String
    ''' <summary>
    ''' Index of the list item whose values are on screen; SelectedIndexChanged saves under it
    ''' before moving on.
    ''' </summary>
    Public m_PrevIndex As Integer
    Dim b_blankAllowed As Boolean = False
    Dim b_collUpdated As Boolean = False
    Dim s_NameChanged As String
    Dim b_busy As Boolean = False   'Boolean to check whether procedure has started/completed 
    Dim b_duplicateOrEmptyText As Boolean = False
    Dim b_expanded As Boolean = False
    Dim b_change As Boolean = True

    Private Sub frmPropTemplates_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim tempColl As New Collection
        cmbType.Sorted = True
        PropTree.ExpandAll()

        Dim rootNode As System.Windows.Forms.TreeNode
        rootNode = PropTree.Nodes.Item(0)
        ' Root first, then its first child: AfterSelect ignores the root and sets i_MselectedNode
        ' from the child, which setParentNodeImage and the loading below rely on.
        PropTree.SelectedNode = rootNode
        Me.m_PrevIndex = 0
        If PropTree.SelectedNode.FirstNode IsNot Nothing Then ' Checks if the 1st node has any child node
            PropTree.SelectedNode = PropTree.SelectedNode.FirstNode ' Sets the 1st child node as selected node  
        End If
        PropTree.ImageList = ImageList1
        Me.setParentNodeImage()

        If m_TreeTemplateColl.Count >= 1 Then
            Try
                ' Entries are filtered below by the node part of their key, because
                ' AddRemoveTemplates files the whole m_templateCollection under each node text.
                tempColl = m_TreeTemplateColl.Item(i_MselectedNode.Text)  'Retrieve the collection related to the first node from the treenode collection
                Dim j As Integer
                For j = 1 To tempColl.Count ' Loop to retrieve coll related to current node from the templates collection -
                    Dim tempColl_Inside As Collection = tempColl.Item(j) ' The temporary collection populated with the templates collection
                    Dim res As String
                    Dim tempText As String = tempColl_Inside.Item(1)
                    ' An entry whose key is a single space is matched by its name instead.
                    If tempText = " " Then
                        tempText = tempColl_Inside.Item(2)
                    End If
                    res = SplitStrings(tempText, i_MselectedNode.Text)  'Get the node part of the key
                    If (res = i_MselectedNode.Text) Then
                        Me.txtName.Text = tempColl_Inside.Item(2)
                        lstTemplates.Items.Add(txtName.Text)
                        txtDataFields.Text = tempColl_Inside.Item(3)
                        ' Set before cmbType so FillTypes has loaded the types the stored type
                        ' name is matched against.
                        txtAssembly.Text = tempColl_Inside.Item(4)
                        cmbType.Text = tempColl_Inside.Item(5)

                        m_Collection.Add(tempColl_Inside)
                    End If
                Next
                ' Throws on an empty list; the empty Catch leaves nothing selected.
                lstTemplates.SelectedIndex = 0
            Catch
            End Try
        End If

        EnableDisableControls()
    End Sub

    Private Sub EnableDisableControls()
        If lstTemplates.Items.Count = 0 Then
            Me.b_blankAllowed = True
            Me.txtName.Text = ""
            Me.txtName.Enabled = False
            Me.txtAssembly.Text = ""
            Me.txtAssembly.Enabled = False
            Me.txtDataFields.Text = ""
            Me.txtDataFields.Enabled = False
            Me.cmbType.Items.Clear()
            Me.cmbType.Text = ""
            Me.cmbType.Enabled = False
            Me.cmdRemove.Enabled = False
            Me.cmdFilter.Enabled = False
        Else
            Me.txtName.Enabled = True
            Me.txtAssembly.Enabled = True
            Me.txtDataFields.Enabled = True
            Me.cmbType.Enabled = True
            Me.cmdRemove.Enabled = True
            Me.cmdFilter.Enabled = True
        End If
        Me.b_blankAllowed = False
    End Sub

    ''' <summary>
    ''' The selected node must have a parent; on the root, Parent is Nothing and this throws.
    ''' </summary>
    Private Sub setParentNodeImage()
        Dim parentNode As System.Windows.Forms.TreeNode
        parentNode = Me.PropTree.SelectedNode.Parent()
        parentNode.ImageIndex = 1
        parentNode.SelectedImageIndex = 1
    End Sub
    Private Sub PropTree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles PropTree.AfterSelect

        Dim tempvalue As New Collection
        Dim selNode As System.Windows.Forms.TreeNode
        selNode = PropTree.SelectedNode()
        ' The root node is a heading only; nothing is loaded for it.
        If selNode.Parent Is Nothing Then ' checks if the selected node has any root node 
            Exit Sub
        End If

        If i_MselectedNode IsNot Nothing Then
            i_MselectedNode.ImageIndex = 0
            i_MselectedNode.SelectedImageIndex = 0
        End If

        i_MselectedNode = selNode
        i_MselectedNode.ImageIndex = 2	' Set current node image
        i_MselectedNode.SelectedImageIndex = 2
    End Sub
    Private Sub PropTree_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles PropTree.BeforeSelect
        Dim ob As Object = New Object
        Dim key As String
        Dim tempColl As New Collection

        If Me.b_duplicateOrEmptyText Then
            e.Cancel = True
            Exit Sub
        End If

        If Not i_MselectedNode Is Nothing Then
            If (i_MselectedNode Is PropTree.SelectedNode) Or b_expanded Then
                DisplayUserControl(e.Node)
                Me.b_expanded = False
            End If
        End If
    End Sub
    Private Sub PropTree_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PropTree.MouseDown
        'Processing for Mousedown
        Dim selNode As System.Windows.Forms.TreeNode
        Dim key As String
        Dim tempColl As New Collection

        ' Keeps the selection on the current node while the name is blank or repeated;
        ' BeforeSelect reads the flag to cancel.
        If IsDuplicate() Or IsEmpty() Then
            Me.b_duplicateOrEmptyText = True
            Exit Sub
        Else
            Me.b_duplicateOrEmptyText = False
        End If

        selNode = PropTree.GetNodeAt(e.X, e.Y) 'Store information about the selected node with respect to x,y coordinates of the mouse.
        If Not selNode Is Nothing Then
            If (selNode.Parent IsNot Nothing) Then

                selNode.ImageIndex = 0
                selNode.SelectedImageIndex = 2
                Try
                    PropTree.SelectedNode = selNode
                Catch
                End Try

            ElseIf i_MselectedNode.Parent.IsExpanded Then
                i_MselectedNode.Parent.Collapse()
            Else
                i_MselectedNode.Parent.Expand()
                ' Lets BeforeSelect reload the list on the next selection after the tree is
                ' expanded.
                b_expanded = True
            End If
        End If

    End Sub
    ''' <summary>
    ''' Runs from BeforeSelect, so i_MselectedNode still names the node being left. UpdateCollection
    ''' and AddToCollection therefore save the on-screen edits under the old node's keys before the
    ''' list is rebuilt for currentNode.
    ''' </summary>
    Private Sub DisplayUserControl(ByVal currentNode As System.Windows.Forms.TreeNode)

        i_PrevNode = currentNode

        Dim i As Integer
        ' The bound is read once, so removing item 1 Count times empties m_Collection whatever its
        ' size.
        For i = 1 To m_Collection.Count
            m_Collection.Remove(1)
        Next

        ' These read the list selection, so they must run before Items.Clear below.
        UpdateCollection()
        AddToCollection(False) 'Save the property values in the Collection for its current node


        Try
            lstTemplates.Items.Clear()
            Dim tempColl As Collection = m_TreeTemplateColl.Item(currentNode.Text)
            Dim j As Integer
            For j = 1 To tempColl.Count ' Loop to retrieve coll related to current node from the templates collection  
                Dim tempColl_Inside As New Collection
                tempColl_Inside = tempColl.Item(j)

                Dim res As String
                Dim tempText As String = tempColl_Inside.Item(1)
                If tempText = " " Then
                    tempText = tempColl_Inside.Item(2)
                End If
                res = SplitStrings(tempText, currentNode.Text)  'Get the node part of the key
                If (res = currentNode.Text) Then
                    Me.txtName.Text = tempColl_Inside.Item(2)
                    lstTemplates.Items.Add(txtName.Text)
                    txtDataFields.Text = tempColl_Inside.Item(3)
                    ' txtAssembly goes before cmbType: its TextChanged refills cmbType through
                    ' FillTypes, so the stored type name can then be matched against the loaded
                    ' items.
                    txtAssembly.Text = tempColl_Inside.Item(4)
                    cmbType.Text = tempColl_Inside.Item(5)

                    m_Collection.Add(tempColl_Inside)
                End If
            Next

            ' Set before SelectedIndex: selecting raises SelectedIndexChanged, which saves under
            ' m_PrevIndex, and that index must already refer to the new list.
            m_PrevIndex = 0
            lstTemplates.SelectedIndex = 0
        Catch ex As Exception
            m_PrevIndex = 0
            Try
                If lstTemplates.Items.Count >= 1 Then
                    lstTemplates.SelectedIndex = 0
                End If
            Catch
            End Try
        End Try
        EnableDisableControls()
    End Sub

    ''' <summary>
    ''' Returns as many leading space-separated words of str as txt has. Example: txt "Dest. Queue
    ''' General" has 3 words, so str "Dest. Queue General Template1" gives "Dest. Queue General".
    ''' When str has fewer words than txt, all of str is returned, which matches no such node.
    ''' </summary>
    Private Function SplitStrings(ByVal str As String, ByVal txt As String) As String
        Dim s_digit As String
        Dim s_final As String
        Dim count As Integer = 0
        Dim j As Integer
        ' Split throws once j passes the last word, which ends the count; the bound only has to
        ' exceed the word count.
        For j = 0 To txt.Length
            Try
                s_digit = txt.Split(" ")(j)
                count = count + 1 ' Count of number of arrays after dividing the string
            Catch
                Exit For
            End Try
        Next

        For j = 0 To Math.Min(count, str.Split(" ").Length) - 1 ' Loop for total no of segments in the node text
            s_final = s_final & " " & str.Split(" ")(j)
        Next
        s_final = s_final.Trim()
        Return s_final    'Return the leading segments of the key
    End Function

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        ' The fields are saved under the shown name first, so a repeated name must not be saved.
        If IsDuplicate() Then Exit Sub
        ' b_change False stops txtName_TextChanged from renaming the list item while fields are
        ' saved.
        Me.b_change = False
        AddToCollection(False)
        Dim i_count As Integer
        Dim index As Integer = 0
        ' Looks for the first gap in the TemplateN numbers, in list order. Example: Template1,
        ' Template2, Template4 stops at 4 with index 2, so Template3 is added; with no gap the
        ' number after the last is used. A number the list already holds, as when a removal left
        ' the list out of order, moves on to the next free one.
        For Each ob As Object In Me.lstTemplates.Items
            Dim str2 As String
            Dim str3 As String
            str2 = ob 'object converted to string
            i_count = str2.IndexOf("Template")
            If i_count <> -1 Then
                ' Mid is 1-based, so IndexOf + Len + 1 starts right after the word. Example:
                ' "Template12" gives IndexOf 0, Mid from 9, "12".
                str3 = Mid(ob.ToString, i_count + Len("Template") + 1) ' Number after "Template"
                Try
                    i_count = CInt(str3)
                    If (i_count - index) <> 1 Then
                        Exit For
                    End If
                Catch
                End Try
                index = i_count
            End If
        Next
        ' While b_busy is set, SelectedIndexChanged only records m_PrevIndex and does not save the
        ' blank fields.
        Me.b_busy = True
        i_count = index + 1
        Do While Me.lstTemplates.Items.Contains("Template" & CStr(i_count))
            i_count = i_count + 1
        Loop
        ' Count before Add is the index the new item gets.
        index = Me.lstTemplates.Items.Count
        Me.lstTemplates.Items.Add("Template" & CStr(i_count))
        txtAssembly.Text = ""
        txtDataFields.Text = ""
        cmbType.Items.Clear()

        EnableDisableControls()

        Me.lstTemplates.SelectedIndex = index
        Me.txtName.Text = CStr(lstTemplates.SelectedItem)
        Me.txtName.Focus()
        Me.b_change = True
        Me.b_busy = False
    End Sub

    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        Dim tempColl As New Collection

        If IsDuplicate() Then Exit Sub
        Me.b_change = False
        AddToCollection(False)
        Me.b_change = True

        Dim result As MsgBoxResult

        ' Specify the button configuration and title.
        result = MsgBox("This item will be removed. Proceed?", MsgBoxStyle.OkCancel, "K2.net Studio")

        If result = MsgBoxResult.Ok Then
            Dim itemRemoved As Object
            itemRemoved = lstTemplates.SelectedItem ' Remember
            Dim indexToRemove As Integer
            indexToRemove = lstTemplates.SelectedIndex ' Remember
            lstTemplates.Items.RemoveAt(indexToRemove)
            EnableDisableControls()

            Dim className As String
            className = i_MselectedNode.Text & " " & itemRemoved.ToString() ' Concatenate treenode key with lisbox key
            Try
                tempColl = m_templateCollection.Item(className)
            Catch
            End Try
            ' With b False every entry keyed className is dropped.
            RemoveTemplate(tempColl, className, False)

            Me.b_busy = True
            ' Cleared so UpdateCollection does not try to move the removed template.
            Me.s_NameChanged = ""
            If lstTemplates.Items.Count >= 1 Then
                If indexToRemove = 0 Then
                    lstTemplates.SelectedIndex = 0
                Else
                    ' Selects the item before the removed one, or the new first item when the
                    ' first was removed.
                    lstTemplates.SelectedIndex = indexToRemove - 1 ' Sets the item right before the deleted item as selected item
                End If

            End If
            If lstTemplates.SelectedIndex > -1 Then
                className = i_MselectedNode.Text & " " & lstTemplates.SelectedItem
                Try
                    Me.b_change = False
                    tempColl = m_templateCollection.Item(className)
                    txtName.Text = tempColl.Item(2)
                    txtDataFields.Text = tempColl.Item(3)
                    txtAssembly.Text = tempColl.Item(4)
                    cmbType.Text = tempColl.Item(5)
                    Me.b_change = True
                Catch
                End Try
            End If
        End If
        Me.b_busy = False
    End Sub

    Private Sub cmdFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFilter.Click
        Dim myStream As System.IO.Stream
        Dim openFileDialog1 As New OpenFileDialog()
        Dim item As New System.Windows.Forms.ListViewItem
        Dim path As String
        Dim buttonclick As String
        Dim index As Integer
        Dim bool As Boolean
        Dim pathname As String

        Me.s_NameChanged = ""
        path = System.IO.Directory.GetCurrentDirectory
        openFileDialog1.InitialDirectory = path
        openFileDialog1.Filter = "Component Files (*.dll)|*.dll"
        openFileDialog1.FilterIndex = 2
        openFileDialog1.RestoreDirectory = True

        If openFileDialog1.ShowDialog() = DialogResult.OK Then
            myStream = openFileDialog1.OpenFile()
            If (myStream IsNot Nothing) Then
                pathname = openFileDialog1.FileName()
                myStream.Close()

                bool = FillTypes(pathname) ' Check whether valid interface is present or not
                If bool = False Then
                    MsgBox("The file you selected is not a valid K2.net Template File", MsgBoxStyle.Information, "K2.net Studio")
                    txtAssembly.Text = ""
                Else
                    ' Setting the text raises TextChanged, which runs FillTypes again on the same
                    ' path.
                    txtAssembly.Text = pathname ' Assign the selected URL to the textbox
                End If
            Else
                myStream.Close()
            End If
        End If
    End Sub

    Public Function FillTypes(ByVal path As String) As Boolean
        Dim assem As [Assembly]
        Dim bl As Boolean = False
        Dim i As Integer
        Dim j As Integer
        Dim str As String
        Dim index As Integer

        ' Relative paths are resolved against the folder of ixreno.dll, matched in lower case:
        ' "C:\Studio\IxreNo.dll" with "x.dll" gives "c:\studio\x.dll". The executing assembly
        ' must have that name, or IndexOf gives -1 and Substring throws outside the Try.
        If Not System.IO.Path.IsPathRooted(path) Then
            str = Assembly.GetExecutingAssembly().Location
            str = str.ToLower()
            index = str.IndexOf("ixreno.dll")
            str = str.Substring(0, index)
            path = str & path
        End If

        cmbType.Items.Clear()
        Try
            assem = [Assembly].LoadFrom(path)
            Dim types As Type() = assem.GetTypes()
            For i = 0 To (types.Length - 1)
                Dim interfaces As Type() = types(i).GetInterfaces()
                Dim intf As Type
                For Each intf In interfaces
                    ' A type qualifies when one of its interfaces is in the namespace checked here
                    ' and its name starts with IPT in any case; bl turns True even if the type was
                    ' already listed.
                    If (intf.Namespace = "SourceCode.K2PTI") And (Microsoft.VisualBasic.Left((intf.Name).ToString().Trim().ToUpper(), 3) = "IPT") Then ' Check the namespace and the beginning letters of the interface
                        If Not ItemFound(types(i).FullName) Then ' Prevent adding the same type twice
                            cmbType.Items.Add(types(i).FullName)
                        End If
                        bl = True
                    End If
                Next intf
            Next i
            Try
                ' cmbType is sorted, so this picks the alphabetically first type; an empty list
                ' throws and is ignored.
                cmbType.SelectedIndex = 0
            Catch
            End Try
        Catch ex As Exception
            cmbType.Items.Clear()
        End Try
        Return bl
    End Function


    Private Function ItemFound(ByVal str As String) As Boolean
        Dim num As Integer
        For num = 0 To Me.cmbType.Items.Count - 1
            If Me.cmbType.Items.Item(num).ToString() = str Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' A blank or repeated name keeps the dialog open, as it keeps the tree on its node.
        If IsDuplicate() Or IsEmpty() Then Exit Sub
        'Save contents of controls before close
        If Me.b_collUpdated = False Then 'Make sure name changes are saved
            UpdateCollection()
        End If
        AddToCollection(False)
        ' Setting DialogResult closes the modal dialog and reports OK to the caller.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub lstTemplates_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTemplates.SelectedIndexChanged
        Dim i_index As Integer = lstTemplates.SelectedIndex
        If i_index = -1 Then 'Prevent extra cycle at end of remove. SelectedIndexChanged is fired twice after last remove, second time with -1
            Exit Sub
        End If
        If Me.b_busy Then
            m_PrevIndex = i_index
        ElseIf IsDuplicate() Or IsEmpty() Then
            ' The item with the blank or repeated name stays selected, so nothing is saved under it.
            Me.b_busy = True
            lstTemplates.SelectedIndex = m_PrevIndex
            Me.b_busy = False
        Else
            ' Saves the fields under the name at m_PrevIndex, then loads the newly selected
            ' template; m_PrevIndex is moved only afterwards for that reason.
            AddToCollection(True, True) 'Retrieves values from the User Control and stores it in the Collection 
            m_PrevIndex = i_index ' variable to track the currently selected item in the listbox
        End If
    End Sub

    ' Function to store the controls value in the m_templateCollection. Insert key is also set here
    Public Sub AddToCollection(ByVal boo As Boolean, Optional ByVal prev As Boolean = False)
        Dim tempColl As New Collection
        Dim templateColl As New Collection
        Dim found As Boolean = False
        Dim dataT As String, assemblyC As String, typeS As String
        ' Read before the loop below, which can overwrite the controls, so the save uses what was
        ' on screen.
        dataT = txtDataFields.Text  'Store property values present on the UserControl
        assemblyC = txtAssembly.Text
        typeS = cmbType.Text

        Dim i_index As Integer = Me.lstTemplates.SelectedIndex

        'As name is concatenated with treeNode text in AddToCollection(), it is checked here if listbox and colltn name is same
        Dim i As Integer
        ' An m_Collection entry matching the selected name is shown once and then dropped, so
        ' later calls save instead of reloading it.
        For i = 1 To Me.m_Collection.Count
            templateColl = m_Collection.Item(i)
            If templateColl.Item(2) = Me.lstTemplates.SelectedItem Then
                Me.b_change = False
                Me.txtName.Text = templateColl.Item(2)
                Me.txtDataFields.Text = templateColl.Item(3)
                Me.txtAssembly.Text = templateColl.Item(4)
                Me.cmbType.Text = templateColl.Item(5)
                Me.m_Collection.Remove(i)
                found = True
                Me.b_change = True
                Exit For
            End If
        Next

        ' Item throws when the index is -1 or out of range, which skips the save.
        Try
            Dim strTemp As String
            If prev Then
                strTemp = lstTemplates.Items.Item(Me.m_PrevIndex).ToString()
            Else
                strTemp = lstTemplates.Items.Item(i_index).ToString()
            End If


            If found = False Or (found = True And txtName.Text <> strTemp) Then
                Dim key As String
                key = i_MselectedNode.Text & " " & strTemp 'Store key for temp collection and to remove templates

                ' Entry layout read by position everywhere: 1 key, 2 name, 3 data fields, 4
                ' assembly path, 5 type name. Example key: node "Line Rule" and name "Template1"
                ' give "Line Rule Template1".
                tempColl.Add(key,,,) 'Store the selected treeNode Key
                tempColl.Add(strTemp,,,)  'Store property values present on the UserControl
                tempColl.Add(dataT,,,)
                tempColl.Add(assemblyC,,,)
                tempColl.Add(typeS,,,)

                'Add to the template collection. If a template by the given key exists it is replaced
                AddRemoveTemplates(tempColl, key)    'Save the current node properties in the Collection
            End If

        Catch ex As Exception
        End Try
        If boo = True Then ' Reads Collection if node changes and updates the usercontrol
            Dim strTemp As String
            strTemp = lstTemplates.Items.Item(i_index).ToString()
            Try
                ' i_PrevNode has empty Text until DisplayUserControl first runs, so the current
                ' node is used instead.
                If Me.i_PrevNode.Text = "" Then Me.i_PrevNode.Text = Me.i_MselectedNode.Text

                Dim key As String
                key = i_PrevNode.Text & " " & strTemp 'Store key for m_templateColl which contains actual templates information

                ' A missing key throws and leaves the fields as they are.
                templateColl = m_templateCollection.Item(key)
                txtName.Text = templateColl.Item(2)
                txtDataFields.Text = templateColl.Item(3)
                txtAssembly.Text = templateColl.Item(4)
                cmbType.Text = templateColl.Item(5)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Adds the entry, or replaces it in place when its key exists, then files m_templateCollection
    ''' under the node text; a Collection has no replace, hence Remove then Add.
    ''' </summary>
    Public Function AddRemoveTemplates(ByVal coll As Collection, ByVal key As String, Optional ByVal text As String = "")
        If valueFound(key, False) = False Then
            Me.m_templateCollection.Add(coll, key)
        Else
            RemoveTemplate(coll, key, True)
        End If
        If i_MselectedNode.Text <> "" Then
            If valueFound(i_MselectedNode.Text, True) = False Then
                Me.m_TreeTemplateColl.Add(Me.m_templateCollection, i_MselectedNode.Text)
            Else
                Me.m_TreeTemplateColl.Remove(i_MselectedNode.Text)
                Me.m_TreeTemplateColl.Add(Me.m_templateCollection, i_MselectedNode.Text)
            End If
        Else
            If valueFound(text, True) = False Then
                Me.m_TreeTemplateColl.Add(Me.m_templateCollection, text)
            Else
                Me.m_TreeTemplateColl.Remove(text)
                Me.m_TreeTemplateColl.Add(Me.m_templateCollection, text)
            End If
        End If

    End Function

    ''' <summary>
    ''' Rebuilds m_templateCollection in its original order. With b True the entry keyed key is
    ''' swapped for coll; with b False it is dropped and coll is unused. Entries are re-added under
    ''' their own item 1, so a renamed entry takes its new key.
    ''' </summary>
    Private Function RemoveTemplate(ByVal coll As Collection, ByVal key As String, ByVal b As Boolean, Optional ByVal bUpdate As Boolean = False)
        Dim i As Integer
        Dim tempColl, tempColl2 As New Collection
        Dim str, str2 As String

        ' The bound is read once and item 1 is removed each pass, which drains the collection.
        For i = 1 To Me.m_templateCollection.Count
            tempColl = New Collection
            str = m_templateCollection.Item(1).Item(1)
            tempColl = m_templateCollection.Item(1)
            Me.m_templateCollection.Remove(1)
            ' str is key of node
            If str = key And b = True Then 'If b is True the template is replaced, otherwise it is removed
                If bUpdate Then 'Case of UpdateCollection(), saving a name change under the new key
                    tempColl2.Add(coll, txtName.Text)
                Else
                    tempColl2.Add(coll, str)
                End If
            ElseIf Not (str = key) Then
                tempColl2.Add(tempColl, str)
            End If
        Next

        For i = 1 To tempColl2.Count
            str2 = tempColl2.Item(i).Item(1)
            Me.m_templateCollection.Add(tempColl2.Item(i), str2)
        Next
    End Function

    ''' <summary>
    ''' The loops only skip the lookup when the collection is empty; the first pass exits either
    ''' way. bool True searches m_TreeTemplateColl, False searches m_templateCollection.
    ''' </summary>
    Public Function valueFound(ByVal str As String, ByVal bool As Boolean) As Boolean
        Dim temp As New Collection
        Dim i As Integer
        Dim bo As Boolean
        If bool = True Then
            For i = 1 To Me.m_TreeTemplateColl.Count
                Try
                    temp = Me.m_TreeTemplateColl.Item(str) 'Look up the key in the tree node collection
                    bo = True
                    Exit For
                Catch
                    bo = False
                    Exit For
                End Try
            Next
        Else
            For i = 1 To Me.m_templateCollection.Count
                Try
                    'Look up the key in the template collection
                    temp = Me.m_templateCollection.Item(str)
                    bo = True
                    Exit For
                Catch
                    bo = False
                    Exit For
                End Try
            Next
        End If
        Return bo
    End Function


    Private Sub txtName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        Dim i_index As Integer
        Dim tempColl As New Collection
        Dim strKey As String
        Dim str As String
        Dim count As Integer = 0

        ' b_change is False while code fills txtName, so those changes are not taken as renames.
        If Me.b_change = False Then Exit Sub
        Me.b_busy = True

        'Check for same name occourance

        i_index = lstTemplates.SelectedIndex
        Try
            str = lstTemplates.Items.Item(i_index)
            strKey = i_MselectedNode.Text & " " & str
            Try
                ' Finds an entry only while the list item still holds a stored name, as on the
                ' first keystroke over a saved template; a partial name like "Template1x" has
                ' none, so s_NameChanged keeps "Template1".
                tempColl = m_templateCollection.Item(strKey)
                Dim tempitem As New Object
                For Each tempitem In lstTemplates.Items
                    If tempitem = str Then
                        count = count + 1
                    End If
                Next
                ' A name listed twice is not recorded as renamed.
                If count = 1 Then
                    Me.s_NameChanged = str
                End If

            Catch
            End Try
            If i_index > -1 Then
                ' The list item follows the text as typed; b_busy keeps any SelectedIndexChanged
                ' raised here from saving.
                lstTemplates.Items.Item(i_index) = Me.txtName.Text
            End If
        Catch
        End Try
        Me.b_busy = False
    End Sub

    Private Sub txtName_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.Leave
        Dim oItem As New Object
        Dim tempColl, tempColl2 As New Collection
        Me.b_busy = True
        Me.b_collUpdated = True
        If IsDuplicate() Or IsEmpty() Then
            Me.b_busy = False
            Exit Sub
        Else
            Me.txtName.Text = CStr(Me.lstTemplates.SelectedItem)
        End If
        If Me.txtName.Text = "" Then
            Exit Sub
        End If
        UpdateCollection()
        Me.s_NameChanged = ""
        Me.b_busy = False
    End Sub

    Private Function IsEmpty() As Boolean
        If Me.txtName.Text = "" And Me.lstTemplates.Items.Count > 1 Then 'Case of last text is deleted in order to add a new one from scratch
            MsgBox("Name cannot be blank", MsgBoxStyle.Information, "K2.net Studio")
            Me.txtName.Focus()
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Compares each name exactly with those before it in the list; the first repeat shows the
    ''' message.
    ''' </summary>
    Private Function IsDuplicate() As Boolean
        Dim oItem As New Object
        Dim tempColl As New Collection
        Dim i As Integer
        For Each oItem In Me.lstTemplates.Items
            For i = 1 To tempColl.Count
                If tempColl.Item(i) = oItem Then
                    MsgBox("Template with this name already exists. Please select another name", MsgBoxStyle.Information, "K2.net Studio")
                    Me.txtName.Focus()
                    Return True
                End If
            Next
            tempColl.Add(oItem)
        Next
        Return False
    End Function

    ''' <summary>
    ''' Moves the entry stored under the old name to a key built from txtName, keeping its data,
    ''' assembly and type. Example: node "Line Rule", old "Template1", new "Approve" turns key "Line
    ''' Rule Template1" into "Line Rule Approve".
    ''' </summary>
    Private Sub UpdateCollection()
        Dim tempColl As New Collection
        Dim tempColl2 As New Collection
        Dim dataT As String, assemblyC As String, typeS As String
        Dim keyT As String, nameT As String
        Dim str_key As String 'Key of the template whose name changed

        If Me.s_NameChanged Is Nothing = True Or Me.s_NameChanged = "" Then
            Exit Sub
        End If

        str_key = i_MselectedNode.Text & " " & Me.s_NameChanged

        Try
            tempColl = Me.m_templateCollection.Item(str_key)
            keyT = tempColl.Item(1)
            nameT = tempColl.Item(2)
            dataT = tempColl.Item(3)
            assemblyC = tempColl.Item(4)
            typeS = tempColl.Item(5)

            tempColl2.Add(i_MselectedNode.Text & " " & txtName.Text,,,)
            tempColl2.Add(txtName.Text,,,) 'Key and name go back to m_templateCollection with the new name
            tempColl2.Add(dataT,,,)
            tempColl2.Add(assemblyC,,,)
            tempColl2.Add(typeS,,,)

            RemoveTemplate(tempColl2, str_key, True, True) 'Replace the template under the new key
            ' Cleared so a second call does nothing until the next rename.
            Me.s_NameChanged = Nothing
        Catch ex As Exception
            ' With no entry under the old name, the current fields are saved under the list item's
            ' name instead.
            AddToCollection(False)
        End Try


    End Sub

    Private Sub txtAssembly_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAssembly.TextChanged
        ' Runs on every keystroke and programmatic set; a path that does not load empties cmbType.
        FillTypes(txtAssembly.Text)
    End Sub

    Private Sub txtName_CausesValidationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.CausesValidationChanged
        Dim str As String
        str = "a"
    End Sub

    Private Sub lstTemplates_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTemplates.SelectedValueChanged

    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim ass As Assembly
        ass = System.Reflection.Assembly.GetExecutingAssembly()

        Dim str As String
        Dim index As Integer
        str = ass.Location

        ' Folder of the running assembly; the help file is looked for in a Help folder one level
        ' up.
        index = str.LastIndexOf("\")
        str = str.Substring(0, index)

        Try
            str = str & "\..\Help\K22003.chm"
            ' Quoted so a path with spaces reaches hh.exe as one argument; launch errors are
            ' ignored.
            Dim psi As New ProcessStartInfo("hh.exe", """" & str & """")
            psi.WindowStyle = ProcessWindowStyle.Maximized
            System.Diagnostics.Process.Start(psi)
        Catch ex As Exception

        End Try
    End Sub
End Class
