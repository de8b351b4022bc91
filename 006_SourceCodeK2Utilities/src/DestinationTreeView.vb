''' <summary>
''' A Windows Forms tree control for editing destinations. Each root node holds a
''' DestinationResolver.Destination and has four fixed container children: Send To, Manager Of,
''' Peers Of and Exclude. Those containers hold DestinationItem nodes, which arrive by dragging from
''' an AD tree view or by dragging within this control. The container an item lands in sets its
''' "behaviour" property, and that value equals the container's position under the root.
''' LoadDestinations builds nodes from XML through CreateNodeFromDestination, and ReturnDestinations
''' and GetDestinations read the tree back into Destination objects and XML. MouseMove records
''' mouseOverItem, which MouseUp and both popup menu handlers later act on.
''' </summary>
Public Class DestinationTreeView

    ''' <summary>
    ''' Raised by the root menu's Modify Rules entry, passing the Tag of the node last under the
    ''' pointer.
    ''' </summary>
    Public Event ClickDestination(ByRef Destination As DestinationResolver.Destination)

    '<RESOLVEDEPTH_MENU_Enum.<item> , this is the function> handler
    Private Enum RESOLVEDEPTH_MENU_Enum
        ''' <summary>
        ''' Values must equal the MenuItems indexes that InitPopups creates for Menu_ResolveDepth:
        ''' Copy 0, Paste 1, separator 2, Delete 3, separator 4, ResolveDepth 5.
        ''' </summary>
        Copy
        Paste
        Delete = 3
        ResolveDepth = 5
    End Enum

#Region "Menu Enums"
    '<ROOT_MENU_Enum.<item> , this is the function> handler
    Private Enum ROOT_MENU_Enum
        ''' <summary>
        ''' Values must equal the Menu_Root indexes from InitPopups: Copy 0, Paste 1, separator 2,
        ''' Rename 3, Delete 4 (implicitly Rename + 1), separator 5, Modify_Rules 6.
        ''' </summary>
        Copy
        Paste
        Rename = 3
        Delete
        Modify_Rules = 6
    End Enum


#End Region

#Region "Private VARS"


    Private Const CONTAINER_MANAGER As String = "{C9E1E147-2D45-4445-9D54-7D9386AA5D9D}"
    Private Const CONTAINER_PEERS As String = "{F3F9C97B-5314-46b2-86F5-FBC2859BC69A}"
    Private Const CONTAINER_EXCLUDE As String = "{0AA4530A-433E-4742-9640-D6BF36863A95}"
    Private Const CONTAINER_ROOT As String = "{C0108BF9-C53E-4fe5-B52A-5525801ACB94}"
    Private Const CONTAINER_NONE As String = "{16B53072-6698-4d9e-94AE-6A5656F9799E}"

    Private Const IMG_CONTAINER As Integer = 10

    Private moveItem As System.Windows.Forms.ListViewItem
    Private itemToMove As System.Windows.Forms.ListViewItem
    Private blnInternalItem As Boolean

    ''' <summary>
    ''' Node last found under the pointer by MouseMove, or Nothing over empty space; the context
    ''' menus and their handlers act on this node rather than on SelectedNode.
    ''' </summary>
    Private mouseOverItem As TreeNode

#End Region

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        InitPopups()

        ' The order of these Add calls fixes the image indexes that GetImageIndex returns (user 0
        ' through exclude 9), so the two lists must change together.
        Dim objImgManager As New MyImgManager
        With ImgList.Images
            .Add(objImgManager.GetIcon(MyImgManager.MyImgManagerEnum.user))
            .Add(objImgManager.GetIcon(MyImgManager.MyImgManagerEnum.group))
            .Add(objImgManager.GetIcon(MyImgManager.MyImgManagerEnum.org_unit))
            .Add(objImgManager.GetIcon(MyImgManager.MyImgManagerEnum.domain))
            .Add(objImgManager.GetIcon(MyImgManager.MyImgManagerEnum.directory))
            .Add(objImgManager.GetIcon(MyImgManager.MyImgManagerEnum.destination))
            .Add(objImgManager.GetIcon(MyImgManager.MyImgManagerEnum.send_to))
            .Add(objImgManager.GetIcon(MyImgManager.MyImgManagerEnum.send_to_manager))
            .Add(objImgManager.GetIcon(MyImgManager.MyImgManagerEnum.send_to_peers))
            .Add(objImgManager.GetIcon(MyImgManager.MyImgManagerEnum.exclude))
        End With
        objImgManager = Nothing
    End Sub

    ''' <summary>
    ''' Case-insensitive lookup, so "OrganizationalUnit" lowers to "organizationalunit" and returns
    ''' 2; "computer" gives -1, meaning no image, and any unmatched name falls through and returns
    ''' the Integer default 0, the user icon.
    ''' </summary>
    Private Function GetImageIndex(ByVal psSchemaClassName As String) As Integer
        Select Case psSchemaClassName.ToLower
            Case "user"
                Return 0
            Case "computer"
                Return -1
            Case "group"
                Return 1
            Case "organizationalunit"
                Return 2
            Case "domaindns"
                Return 3
            Case "directory"
                Return 4
            Case "destination"
                Return 5
            Case "send_to"
                Return 6
            Case "send_to_manager"
                Return 7
            Case "send_to_peers"
                Return 8
            Case "exclude"
                Return 9
        End Select
    End Function

#Region "Overloaded Methods"
    ''' <summary>
    ''' Asks for confirmation and detaches the node from the tree only; the function returns True
    ''' only when the user answers Yes.
    ''' </summary>
    Private Function RemoveNode(ByVal obj As TreeNode) As Boolean
        If MsgBox("Are you sure you want to delete item with name: " & obj.Text, MsgBoxStyle.YesNo + MsgBoxStyle.Question, "K2.net Studio") = MsgBoxResult.Yes Then
            obj.Remove()
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Builds a single item node; a missing or non-numeric "imageindex" property makes the
    ''' conversion throw, and the icon then falls back to 0.
    ''' </summary>
    Private Function CreateNodeFromDestinationItem(ByVal obj As DestinationResolver.DestinationItem) As TreeNode
        Dim nodeReturn As New TreeNode

        nodeReturn.Tag = obj
        nodeReturn.Text = obj.name
        Try
            nodeReturn.ImageIndex = CType(obj.Properties.Item("imageindex"), Integer)
        Catch
            nodeReturn.ImageIndex = 0
        End Try
        nodeReturn.SelectedImageIndex = nodeReturn.ImageIndex

        Return nodeReturn
    End Function

    ''' <summary>
    ''' Type objects used as drag-data format keys; typeADBrowser identifies the payload that the AD
    ''' tree view places on the clipboard during a drag.
    ''' </summary>
    Private typeTreeNode As Type = New TreeNode().GetType
    Private typeADBrowser As Type = New ADTreeView.ADDragItem().GetType

    ''' <summary>
    ''' Builds a root node, its four containers, and one child node for each item in the
    ''' destination's DestinationItemCollection, placing each item by its behaviour number.
    ''' </summary>
    Private Function CreateNodeFromDestination(ByVal obj As DestinationResolver.Destination) As TreeNode

        Dim nodeReturn As New TreeNode
        Dim childNode As TreeNode

        Dim objDestItem As DestinationResolver.DestinationItem

        With nodeReturn
            .Text = obj.name
            .Tag = obj
            .SelectedImageIndex = GetImageIndex("destination")
            .ImageIndex = GetImageIndex("destination")
        End With

        Dim sendToNode As TreeNode
        Dim sendToManagerNode As TreeNode
        Dim sendToPeersNode As TreeNode
        Dim excludedNode As TreeNode

        ' These four containers must be added in this order, because items are placed by stepping
        ' to the container at index "behaviour", and the drop handlers assign behaviour 0 to 3 by
        ' this same order.
        sendToNode = nodeReturn.Nodes.Add("Send To")
        With sendToNode
            .Tag = CONTAINER_NONE
            .SelectedImageIndex = GetImageIndex("send_to")
            .ImageIndex = GetImageIndex("send_to")
        End With

        sendToManagerNode = nodeReturn.Nodes.Add("Send To Manager Of")
        With sendToManagerNode
            .Tag = CONTAINER_MANAGER
            .SelectedImageIndex = GetImageIndex("send_to_manager")
            .ImageIndex = GetImageIndex("send_to_manager")
        End With

        sendToPeersNode = nodeReturn.Nodes.Add("Send To Peers Of")
        With sendToPeersNode
            .Tag = CONTAINER_PEERS
            .SelectedImageIndex = GetImageIndex("send_to_peers")
            .ImageIndex = GetImageIndex("send_to_peers")
        End With

        excludedNode = nodeReturn.Nodes.Add("Exclude")
        With excludedNode
            .Tag = CONTAINER_EXCLUDE
            .SelectedImageIndex = GetImageIndex("exclude")
            .ImageIndex = GetImageIndex("exclude")
        End With

        Dim i, intBehaviour As Integer

        For Each objDestItem In obj.DestinationItemCollection
            childNode = New TreeNode(objDestItem.name)
            childNode.Tag = objDestItem

            'determine the parent [what holds the children i.e. send to, sendto peers of, etc]
            Dim parentNode As TreeNode
            parentNode = nodeReturn.FirstNode
            ' behaviour selects the container by position: 0 Send To, 1 Manager Of, 2 Peers Of, 3
            ' Exclude. For example, 2 steps from FirstNode through NextNode twice and reaches Send
            ' To Peers Of, so the value must lie between 0 and 3.
            intBehaviour = CInt(objDestItem.Properties.Item("behaviour"))

            For i = 1 To intBehaviour
                parentNode = parentNode.NextNode
            Next

            Try
                ' The icon comes from schemaclassname rather than the stored imageindex property;
                ' a missing property throws, and the icon then falls back to 0.
                childNode.ImageIndex = GetImageIndex(CStr(objDestItem.Properties.Item("schemaclassname")))
            Catch
                childNode.ImageIndex = 0
            End Try
            childNode.SelectedImageIndex = childNode.ImageIndex

            'now that we have the parentNode add the child node
            parentNode.Nodes.Add(childNode)
        Next

        Return nodeReturn
    End Function


    ''' <summary>
    ''' Clones a node and, for an item node, replaces the Tag with a new DestinationItem carrying
    ''' the same name and properties, so edits to the copy's property set leave the original
    ''' untouched. A Destination Tag stays shared with the source node.
    ''' </summary>
    Private Function CloneTreeNode(ByVal nodeToClone As TreeNode) As TreeNode

        Dim node As TreeNode
        node = CType(nodeToClone.Clone, TreeNode)

        '1. Deep copy of object
        '2. New unique DestinationItem Created

        If TypeOf node.Tag Is DestinationResolver.DestinationItem Then
            Dim objCopy As DestinationResolver.DestinationItem
            Dim objOriginal As DestinationResolver.DestinationItem = CType(node.Tag, DestinationResolver.DestinationItem)

            objCopy = New DestinationResolver.DestinationItem(objOriginal.name)
            Dim item As String

            ' Copies each property by name into the new item's own property set.
            For Each item In objOriginal.Properties.PropertyNamesList
                objCopy.Properties.Add(item, objOriginal.Properties(item))
            Next
            node.Tag = objCopy

        ElseIf TypeOf node.Tag Is DestinationResolver.Destination Then


        End If

        Return node
    End Function

#End Region
#Region "TreeView Drag Drop Code"
    ''' <summary>
    ''' Wrapper classes whose type serves as the drag-data format, letting the drop handler tell a
    ''' dragged destination from a dragged item; obj holds the dragged TreeNode set in ItemDrag.
    ''' </summary>
    Private Class CInternalDest
        Public obj As Object
    End Class
    Private Class CInternalDestItem
        Public obj As Object
    End Class
    ''' <summary>
    ''' Drags from the AD tree always get Copy, and internal drags get Copy or Move depending on the
    ''' key state. Any other data leaves Effect at None, so Windows refuses the drop and DragDrop
    ''' never runs for it.
    ''' </summary>
    Private Sub DestinationTreeView_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        blnInternalItem = False
        Dim blnResult As Boolean = False

        If e.Data.GetDataPresent(GetType(ADTreeView.ADDragItem)) Then
            blnInternalItem = True
            e.Effect = DragDropEffects.Copy
            blnInternalItem = False
            Exit Sub

        End If

        If e.Data.GetDataPresent(GetType(DestinationTreeView.CInternalDest)) Then
            blnResult = True
        End If


        If e.Data.GetDataPresent(GetType(DestinationTreeView.CInternalDestItem)) Then
            blnResult = True
        End If

        If blnResult = False Then
            Exit Sub
        End If

        blnInternalItem = True

        ' KeyState bit value 4 is the Shift key flag in the WinForms key-state mask; when it is
        ' set the effect becomes Copy, otherwise Move.
        Dim blnTest = (CInt(e.KeyState) And 4) = 4
        If blnTest Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.Move
        End If

    End Sub

    Private Sub DestinationTreeView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop

        ' Same bit-4 key-state test as in DragEnter; when it is set, a dragged internal item is
        ' left where it is instead of being moved.
        Dim blnKeyCTRLPressed = (CInt(e.KeyState) And 4) = 4


        'Local Variable Definition
        Dim intDragEventArgsX, intDragEventArgsY As Integer
        Dim nodeTarget As TreeNode

        Dim nodeReturn As TreeNode
        Dim objDestination As DestinationResolver.Destination

        ' e.X and e.Y are screen coordinates, so they are converted to client coordinates before
        ' the hit test.
        intDragEventArgsX = Me.PointToClient(New Point(e.X, e.Y)).X
        intDragEventArgsY = Me.PointToClient(New Point(e.X, e.Y)).Y
        nodeTarget = GetNodeAt(intDragEventArgsX, intDragEventArgsY)


        ' A drop on empty space offers to create a new destination, unless a whole destination is
        ' being dragged; in that case nothing is added.
        If nodeTarget Is Nothing AndAlso Not e.Data.GetDataPresent(GetType(CInternalDest)) Then
            If MsgBox("Do you want to create a new destination?", MsgBoxStyle.YesNo, "New Destination") = MsgBoxResult.No Then Exit Sub
            'for now we will just return a empty destination
            nodeReturn = New TreeNode
            objDestination = New DestinationResolver.Destination
            objDestination.name = "New Destination"

            With nodeReturn
                .Text = objDestination.name
                .Tag = objDestination
                .SelectedImageIndex = GetImageIndex("destination")
                .ImageIndex = GetImageIndex("destination")
            End With

            Dim sendToNode As TreeNode
            Dim sendToManagerNode As TreeNode
            Dim sendToPeersNode As TreeNode
            Dim excludedNode As TreeNode

            sendToNode = nodeReturn.Nodes.Add("Send To")
            With sendToNode
                .Tag = CONTAINER_NONE
                .SelectedImageIndex = GetImageIndex("send_to")
                .ImageIndex = GetImageIndex("send_to")
            End With
            ' The dropped item will go into the new destination's Send To container, and so gets
            ' behaviour 0.
            nodeTarget = sendToNode

            sendToManagerNode = nodeReturn.Nodes.Add("Send To Manager Of")
            With sendToManagerNode
                .Tag = CONTAINER_MANAGER
                .SelectedImageIndex = GetImageIndex("send_to_manager")
                .ImageIndex = GetImageIndex("send_to_manager")
            End With

            sendToPeersNode = nodeReturn.Nodes.Add("Send To Peers Of")
            With sendToPeersNode
                .Tag = CONTAINER_PEERS
                .SelectedImageIndex = GetImageIndex("send_to_peers")
                .ImageIndex = GetImageIndex("send_to_peers")
            End With

            excludedNode = nodeReturn.Nodes.Add("Exclude")
            With excludedNode
                .Tag = CONTAINER_EXCLUDE
                .SelectedImageIndex = GetImageIndex("exclude")
                .ImageIndex = GetImageIndex("exclude")
            End With

            ' The new root is added to the tree before the item is attached below it, so
            ' EnsureVisible can scroll to the item.
            Nodes.Add(nodeReturn)

        End If

        If Not nodeTarget Is Nothing Then
            Dim blnResult As Boolean = True

            ' Select Case True idiom: the first Case whose expression is True runs, so AD data is
            ' checked before an internal item.
            Select Case blnResult
                Case e.Data.GetDataPresent(typeADBrowser)
                    'From  AD Browser
                    Dim item As ADTreeView.ADDragItem = CType(e.Data.GetData(typeADBrowser), ADTreeView.ADDragItem)

                    ' New item from the AD entry. resolveDepth starts at 0, and behaviour 0 is a
                    ' placeholder overwritten below from the target container.
                    Dim objItem As New DestinationResolver.DestinationItem(item.name)
                    With objItem
                        .Properties.Add("path", item.path)
                        .Properties.Add("schemaclassname", item.schemaClassName)
                        .Properties.Add("imageindex", GetImageIndex(item.schemaClassName))
                        .Properties.Add("resolveDepth", 0)
                        .Properties.Add("behaviour", 0)
                    End With

                    nodeReturn = CreateNodeFromDestinationItem(objItem)

                    Dim blnResult2 As Boolean = True
                    ' Normalises the target to a container: a drop on a root goes into its first
                    ' container (Send To), a drop on an item goes into that item's parent
                    ' container, and a container target is kept.
                    Select Case blnResult2
                        Case TypeOf nodeTarget.Tag Is DestinationResolver.Destination
                            nodeTarget = nodeTarget.FirstNode
                        Case TypeOf nodeTarget.Tag Is DestinationResolver.DestinationItem
                            nodeTarget = nodeTarget.Parent
                    End Select

                    Try

                        ' Maps the container's marker to its behaviour number. For example,
                        ' dropping onto an item inside Send To Peers Of resolves to that
                        ' container, matches CONTAINER_PEERS and sets behaviour 2; any exception
                        ' here is shown in a message box.
                        Select Case nodeTarget.Tag.ToString
                            Case CONTAINER_PEERS
                                objItem.Properties("behaviour") = 2
                            Case CONTAINER_EXCLUDE
                                objItem.Properties("behaviour") = 3
                            Case CONTAINER_NONE
                                objItem.Properties("behaviour") = 0
                            Case CONTAINER_MANAGER
                                objItem.Properties("behaviour") = 1
                        End Select


                        nodeTarget.Nodes.Add(nodeReturn)
                        nodeReturn.EnsureVisible()

                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try


                Case e.Data.GetDataPresent(GetType(CInternalDestItem))

                    Dim objclassItem As CInternalDestItem = CType(e.Data.GetData(GetType(CInternalDestItem)), CInternalDestItem)

                    ' A root's Tag.ToString is not a container marker, so it is replaced with
                    ' CONTAINER_ROOT to keep it out of the container case below.
                    Dim strType As String = nodeTarget.Tag.ToString
                    If TypeOf nodeTarget.Tag Is DestinationResolver.Destination Then
                        strType = CONTAINER_ROOT
                    End If

                    Dim blnResult2 As Boolean = True
                    ' Picks the receiving container the same way as the AD branch: root goes to
                    ' Send To, a container is itself, and an item goes to its parent.
                    Select Case blnResult2
                        Case TypeOf nodeTarget.Tag Is DestinationResolver.Destination
                            nodeReturn = nodeTarget.FirstNode
                        Case strType = CONTAINER_PEERS, strType = CONTAINER_MANAGER, strType = CONTAINER_EXCLUDE, strType = CONTAINER_NONE
                            nodeReturn = nodeTarget
                        Case Else
                            nodeReturn = nodeTarget.Parent
                    End Select

                    Dim objNode As TreeNode = CType(objclassItem.obj, System.Windows.Forms.TreeNode)
                    ' A TreeNode can have only one parent, so it is detached before being added to
                    ' the new container; with the key bit set the node stays where it is.
                    If Not blnKeyCTRLPressed Then
                        Try
                            objNode.Remove()
                        Catch
                        End Try

                        nodeReturn.Nodes.Add(objNode)
                        objNode.EnsureVisible()
                    End If

                    ' behaviour is recomputed from the node's current parent, so it always matches
                    ' the container the node ends up in. For example, moving from Exclude (3) into
                    ' Send To Manager Of sets 1.
                    Dim objDestItem As DestinationResolver.DestinationItem = CType(objNode.Tag, DestinationResolver.DestinationItem)

                    Select Case objNode.Parent.Tag.ToString
                        Case CONTAINER_PEERS
                            objDestItem.Properties("behaviour") = 2
                        Case CONTAINER_MANAGER
                            objDestItem.Properties("behaviour") = 1
                        Case CONTAINER_EXCLUDE
                            objDestItem.Properties("behaviour") = 3
                        Case CONTAINER_NONE
                            objDestItem.Properties("behaviour") = 0
                    End Select


            End Select

            If e.Data.GetDataPresent(typeTreeNode) Then
            End If
        End If


        ' Expands whichever node was assigned last: the new item node for an AD drop, or the
        ' receiving container for an internal move.
        If Not nodeReturn Is Nothing Then nodeReturn.Expand()

    End Sub

    ''' <summary>
    ''' Records mouseOverItem for later menu use. e.X and e.Y are already client coordinates here,
    ''' so GetNodeAt uses them directly; off any node, the tooltip is cleared and the default cursor
    ''' is restored.
    ''' </summary>
    Private Sub DestinationTreeView_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove


        Dim intXCoord, intYCoord As Integer
        intXCoord = PointToClient(New Point(e.X, e.Y)).X
        intYCoord = PointToClient(New Point(e.X, e.Y)).Y


        mouseOverItem = GetNodeAt(e.X, e.Y)

        If Not mouseOverItem Is Nothing Then


            ' Root nodes return early unless the current cursor is the Hand cursor.
            If mouseOverItem.Parent Is Nothing And Not Cursor.Current Is System.Windows.Forms.Cursors.Hand Then
                Return
            End If

            ' For item nodes, builds a text with the name and behaviour, writing "None Specified"
            ' when the behaviour property is missing.
            Dim strMessage As String = ""
            If TypeOf mouseOverItem.Tag Is DestinationResolver.DestinationItem Then
                Dim objDestItem As DestinationResolver.DestinationItem = CType(mouseOverItem.Tag, DestinationResolver.DestinationItem)
                strMessage = "Name: " & objDestItem.name
                strMessage += vbNewLine & "Behaviour: "
                Try
                    strMessage += objDestItem.Properties("behaviour").ToString
                Catch
                    strMessage += "None Specified"
                End Try

            End If

        Else
            ttHint.SetToolTip(Me, "")
            If Not Cursor.Current Is System.Windows.Forms.Cursors.Default Then
                Cursor.Current = System.Windows.Forms.Cursors.Default
            End If
        End If
    End Sub

    ''' <summary>
    ''' A right click over an item shows the resolve-depth menu, and over a root shows the root
    ''' menu; container nodes and empty space get no menu.
    ''' </summary>
    Private Sub DestinationTreeView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        ' When the right mouse button is clicked, display a context menu

        If e.Button = Windows.Forms.MouseButtons.Right Then
            'This is Root
            If mouseOverItem Is Nothing Then Exit Sub

            If TypeOf mouseOverItem.Tag Is DestinationResolver.DestinationItem Then
                Dim objClass As DestinationResolver.DestinationItem
                objClass = CType(mouseOverItem.Tag, DestinationResolver.DestinationItem)
                ' The menu label offers the opposite of the item's current depth: an item at
                ' OneLevel is offered SubTree, and any other value is offered OneLevel.
                If objClass.Properties("resolveDepth") = DestinationResolver.ResolveDepthEnum.OneLevel Then
                    Menu_ResolveDepth.MenuItems(RESOLVEDEPTH_MENU_Enum.ResolveDepth).Text = "Set ResolveDepth to [SubTree]"
                Else
                    Menu_ResolveDepth.MenuItems(RESOLVEDEPTH_MENU_Enum.ResolveDepth).Text = "Set ResolveDepth to [OneLevel]"
                End If
                Menu_ResolveDepth.Show(Me, New Point(e.X, e.Y))
            ElseIf TypeOf mouseOverItem.Tag Is DestinationResolver.Destination Then
                Menu_Root.Show(Me, New Point(e.X, e.Y))
            End If

        ElseIf e.Button = Windows.Forms.MouseButtons.Left Then

            'This is Root
            If mouseOverItem Is Nothing Then Exit Sub

            If TypeOf mouseOverItem.Tag Is DestinationResolver.Destination Then

            End If

        End If

    End Sub

    ''' <summary>
    ''' Only roots reach here, because LabelEdit is switched on just before a root edit. A blank or
    ''' cancelled label (Trim of Nothing gives an empty string) cancels the edit; otherwise the new
    ''' text becomes the Destination's name. LabelEdit is then switched off so a click cannot start
    ''' editing other nodes.
    ''' </summary>
    Private Sub DestinationTreeView_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles Me.AfterLabelEdit
        If Trim(e.Label).Length = 0 Then
            e.CancelEdit = True
        Else
            Try
                Dim objDest As DestinationResolver.Destination = CType(e.Node.Tag, DestinationResolver.Destination)
                objDest.name = e.Label
            Catch
            End Try
        End If
        Me.LabelEdit = False
    End Sub

    ''' <summary>
    ''' Wraps the dragged node in the wrapper class matching its Tag type; container nodes, whose
    ''' Tag is a marker string, cannot be dragged.
    ''' </summary>
    Private Sub DestinationTreeView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles Me.ItemDrag
        Dim objTarget As TreeNode = CType(e.Item, System.Windows.Forms.TreeNode)

        Dim objclass As Object

        If TypeOf objTarget.Tag Is DestinationResolver.Destination Then
            objclass = New CInternalDest
        ElseIf TypeOf objTarget.Tag Is DestinationResolver.DestinationItem Then
            objclass = New CInternalDestItem
        Else
            Exit Sub
        End If

        ' Late-bound assignment through Object; both wrapper classes expose a public field named
        ' obj.
        objclass.obj = e.Item

        Me.DoDragDrop(objclass, DragDropEffects.All)

    End Sub


#End Region


    ''' <summary>
    ''' Select Case True dispatch. Delete removes the selected node after confirmation unless it is
    ''' a container, which the empty cases ignore; F2 starts a rename only on root nodes.
    ''' </summary>
    Private Sub DestinationTreeView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Dim blnTest = True
        Select Case blnTest

            Case e.KeyCode = Keys.Delete 'Delete
                If Me.SelectedNode Is Nothing Then Exit Sub

                ' Every node created by this control carries a Tag, and containers carry their
                ' marker string, which the empty cases here match.
                Dim strValue As String = SelectedNode.Tag.ToString
                Select Case strValue
                    Case CONTAINER_MANAGER
                    Case CONTAINER_PEERS
                    Case CONTAINER_EXCLUDE
                    Case CONTAINER_NONE
                    Case Else
                        RemoveNode(SelectedNode)
                End Select

            Case e.KeyCode = Keys.F2 'F2
                If Not Me.SelectedNode Is Nothing Then
                    If TypeOf SelectedNode.Tag Is DestinationResolver.Destination Then
                        Me.LabelEdit = True
                        Me.SelectedNode.BeginEdit()
                    End If

                    Exit Sub
                End If
        End Select
    End Sub

#Region "Popup menu code"

    ''' <summary>
    ''' The order of the Add calls, including the "-" separators that take up indexes, defines the
    ''' indexes the menu enums rely on. Copy and Paste start disabled in both menus.
    ''' </summary>
    Private Function InitPopups() As Object

        Dim DM As Menu.MenuItemCollection

        DM = Menu_ResolveDepth.MenuItems
        DM.Add("Copy", New EventHandler(AddressOf Menu_ResolveDepth_Handler))
        DM.Add("Paste", New EventHandler(AddressOf Menu_ResolveDepth_Handler))
        DM.Add("-")
        DM.Add("Delete", New EventHandler(AddressOf Menu_ResolveDepth_Handler))
        DM.Add("-")
        DM.Add("Set ResolveDepth to [SubTree]", New EventHandler(AddressOf Menu_ResolveDepth_Handler))
        'set the disabled state to disabled
        DM.Item(RESOLVEDEPTH_MENU_Enum.Copy).Enabled = False
        DM.Item(RESOLVEDEPTH_MENU_Enum.Paste).Enabled = False
        DM = Nothing

        DM = Menu_Root.MenuItems

        DM.Add("Copy", New EventHandler(AddressOf Menu_Root_Handler))
        DM.Add("Paste", New EventHandler(AddressOf Menu_Root_Handler))
        DM.Add("-")
        DM.Add("Rename", New EventHandler(AddressOf Menu_Root_Handler))
        DM.Add("Delete", New EventHandler(AddressOf Menu_Root_Handler))
        DM.Add("-")
        DM.Add("Modify Rules", New EventHandler(AddressOf Menu_Root_Handler))
        'set the disabled state to disabled
        DM.Item(ROOT_MENU_Enum.Copy).Enabled = False
        DM.Item(ROOT_MENU_Enum.Paste).Enabled = False
        DM = Nothing

    End Function

    ''' <summary>
    ''' Dispatches on the clicked item's index and acts on mouseOverItem, which still holds the node
    ''' that was right-clicked.
    ''' </summary>
    Private Sub Menu_ResolveDepth_Handler(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim MI As MenuItem = CType(sender, MenuItem)



        Select Case MI.Index
            Case RESOLVEDEPTH_MENU_Enum.ResolveDepth
                Dim mouseOverItemObject As DestinationResolver.DestinationItem = CType(mouseOverItem.Tag, DestinationResolver.DestinationItem)

                If mouseOverItemObject.Properties.Item("resolveDepth") = DestinationResolver.ResolveDepthEnum.SubTree Then
                    ' Switching from SubTree to OneLevel moves the icon down one index, and the
                    ' opposite switch moves it up one, so two toggles bring back the starting
                    ' image.
                    mouseOverItem.ImageIndex -= 1
                    mouseOverItem.SelectedImageIndex = mouseOverItem.ImageIndex
                    mouseOverItemObject.Properties("resolveDepth") = DestinationResolver.ResolveDepthEnum.OneLevel
                Else
                    mouseOverItem.ImageIndex += 1
                    mouseOverItem.SelectedImageIndex = mouseOverItem.ImageIndex
                    mouseOverItemObject.Properties("resolveDepth") = DestinationResolver.ResolveDepthEnum.SubTree
                End If
            Case RESOLVEDEPTH_MENU_Enum.Copy
                MsgBox("copy")
            Case RESOLVEDEPTH_MENU_Enum.Delete
                RemoveNode(mouseOverItem)
            Case RESOLVEDEPTH_MENU_Enum.Paste
                MsgBox("paste")
        End Select
    End Sub


    ''' <summary>
    ''' Rename switches LabelEdit on and starts the edit, and AfterLabelEdit switches it off again;
    ''' Modify Rules raises ClickDestination with the root's Destination.
    ''' </summary>
    Private Sub Menu_Root_Handler(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim MI As MenuItem = CType(sender, MenuItem)

        Select Case MI.Index
            Case ROOT_MENU_Enum.Rename
                Me.LabelEdit = True
                mouseOverItem.BeginEdit()
            Case ROOT_MENU_Enum.Modify_Rules
                RaiseEvent ClickDestination(mouseOverItem.Tag)
            Case ROOT_MENU_Enum.Copy
                MsgBox("copy")
            Case ROOT_MENU_Enum.Delete
                RemoveNode(mouseOverItem)
            Case ROOT_MENU_Enum.Paste
                MsgBox("paste")
        End Select
    End Sub
#End Region

#Region "XML"

    ''' <summary>
    ''' Builds a Destinations element in a scratch document whose inner XML is the concatenated XML
    ''' of each destination from ReturnDestinations. The element is never appended, but it stays
    ''' owned by the scratch document, so inserting it into another document needs ImportNode.
    ''' </summary>
    Public Function GetDestinations() As System.Xml.XmlElement

        'get the outer XML here
        Dim xmlNode As System.Xml.XmlNode
        Dim xmlDoc As New System.Xml.XmlDocument()
        Dim xmlDestinations As System.Xml.XmlElement
        Dim strDestinations As String
        Dim destinations As Collection

        xmlDoc.LoadXml("<tempdoc></tempdoc>")
        xmlNode = xmlDoc.CreateNode(System.Xml.XmlNodeType.Element, "Destinations", "")
        xmlDestinations = xmlNode
        destinations = New Collection
        destinations = Me.ReturnDestinations
        strDestinations = ""

        Dim item As DestinationResolver.Destination
        For Each item In destinations
            strDestinations += item.XML
        Next

        ' Assigning InnerXml parses the concatenated text, so each destination's XML must be
        ' well-formed on its own.
        xmlDestinations.InnerXml = strDestinations
        xmlDoc = Nothing
        Return xmlDestinations
    End Function

    ''' <summary>
    ''' Invalid XML returns silently and leaves the tree unchanged. Each child element named
    ''' "destination" (any case) becomes a Destination by assigning its outer XML, then gets a root
    ''' node; other children are skipped. Existing nodes are not cleared, so a load appends to the
    ''' tree.
    ''' </summary>
    Public Sub LoadDestinations(ByVal sXML As String)
        Dim xmlhelper As New XMLHelper
        Dim xmlDoc As New System.Xml.XmlDocument()
        Dim xmlNode As System.Xml.XmlNode

        Try
            xmlDoc.LoadXml(sXML)
        Catch
            Exit Sub
        End Try

        For Each xmlNode In xmlDoc.DocumentElement.ChildNodes
            If xmlNode.Name.ToLower = "destination" Then

                Dim nodeChild As System.Windows.Forms.TreeNode
                Dim objDestination As New DestinationResolver.Destination
                objDestination.XML = xmlNode.OuterXml

                nodeChild = CreateNodeFromDestination(objDestination)

                Me.Nodes.Add(nodeChild)


            End If
        Next

        xmlDoc = Nothing
        xmlhelper = Nothing

    End Sub
#End Region

#Region "DESTINATIONS"

    ''' <summary>
    ''' For each top-level node, takes its Destination Tag and rebuilds its item collection from the
    ''' container children in tree order: Send To, Manager Of, Peers Of, then Exclude. The
    ''' Destination objects held in the Tags are changed in place.
    ''' </summary>
    Public Function ReturnDestinations() As Collection
        Dim node As TreeNode
        Dim destinations As Collection

        destinations = New Collection
        Dim i As Integer
        ' GetNodeCount(False) counts only the root nodes, so each pass handles one destination.
        For i = 0 To GetNodeCount(False) - 1
            node = Me.Nodes.Item(i)

            '''''''''''''''''''''''''''''''''
            '''destination semantics here'''
            '''''''''''''''''''''''''''''''''

            Dim obj As DestinationResolver.Destination = CType(node.Tag, DestinationResolver.Destination)
            obj.DestinationItemCollection = Nothing


            Dim destParentItem As TreeNode
            destParentItem = node.FirstNode
            Dim c, j As Integer
            With node
                ' c only counts the children; destParentItem walks them through NextNode, starting
                ' from FirstNode.
                For c = 0 To .GetNodeCount(False) - 1
                    Dim destItem As DestinationResolver.DestinationItem

                    'if nodes
                    Select Case destParentItem.Tag.ToString
                        Case CONTAINER_MANAGER, CONTAINER_PEERS, CONTAINER_EXCLUDE, CONTAINER_NONE

                            For j = 0 To destParentItem.GetNodeCount(False) - 1
                                destItem = CType(destParentItem.Nodes.Item(j).Tag, DestinationResolver.DestinationItem)
                                obj.DestinationItemCollection.Add(destItem)
                            Next

                        Case Else
                            destItem = CType(destParentItem.Nodes.Item(j).Tag, DestinationResolver.DestinationItem)
                            obj.DestinationItemCollection.Add(destItem)

                    End Select

                    ' Moves to the next container, in the same order in which
                    ' CreateNodeFromDestination added them.
                    destParentItem = destParentItem.NextNode

                Next
            End With

            destinations.Add(obj)
        Next

        Return destinations
    End Function
#End Region


End Class
