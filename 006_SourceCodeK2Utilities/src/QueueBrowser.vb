' A TreeView with four fixed root lists (send to, managers of, peers of, exclude), each root
' tagged with a QueueBrowserItems dictionary held in Queue, and each child tagged with a
' QueueBrowserItem. RefreshTree rebuilds every node from those dictionaries. Drag and drop adds
' directory entries dragged in as ADBrowser.ADBrowserItem or moves children between roots. The
' Delete key removes a child or clears a root. Drops and deletes update both the dictionary and
' the nodes so the two stay in step.
Imports System
Imports System.Collections
Imports System.Data
Imports System.Drawing
Imports System.Windows.Forms
Imports System.DirectoryServices


Public Class QueueBrowser
	Inherits System.Windows.Forms.TreeView

#Region " Private Variables "

	''' <summary>
	''' The root Tags point at these same dictionary objects, so edits made through the tree show up
	''' here.
	''' </summary>
	Friend Queue As New CQueue()
	Private mbInternalDrag As Boolean = False

#End Region

#Region " Public Methods "

	Public Sub New()
		InitializeComponent()

		'--- Add icons to the large/small images list
		'---
		imglIcons.Images.Add(New Icon(Me.GetType, "user.ico")) '0
		' The order of these adds fixes the image indexes used below: 0 to 2 for user, group and
		' organizational unit children, and 3 to 6 for the roots in CreateQueue order.
		imglIcons.Images.Add(New Icon(Me.GetType, "groups.ico")) '1
		imglIcons.Images.Add(New Icon(Me.GetType, "directory_folder_closed.ico")) '2
		imglIcons.Images.Add(New Icon(Me.GetType, "send-to.ico")) '3
		imglIcons.Images.Add(New Icon(Me.GetType, "send-to-manager.ico")) '4
		imglIcons.Images.Add(New Icon(Me.GetType, "send-to-peers.ico")) '5
		imglIcons.Images.Add(New Icon(Me.GetType, "exclude.ico")) '6
	End Sub

	''' <summary>
	''' Discards all nodes and rebuilds them, so call it after Queue's lists change outside the
	''' tree; child order follows dictionary enumeration, not insertion order.
	''' </summary>
	Public Sub RefreshTree()
		Me.Nodes.Clear()
		Me.Nodes.AddRange(CType(CreateQueue(), TreeNode()))
		For Each root As TreeNode In Me.Nodes
			For Each de As DictionaryEntry In CType(root.Tag, QueueBrowserItems)
				Dim itm As QueueBrowserItem = CType(de.Value, QueueBrowserItem)
				Dim child As TreeNode = root.Nodes.Add(itm.Name)
				' Matches the type case-insensitively: "Group" gives 1, and an unlisted type such
				' as "computer" gives -1, which falls back to the user icon 0.
				Dim idx As Integer = Array.IndexOf(New String() {"user", "group", "organizationalunit"}, itm.Type.ToLower)
				If (idx < 0) Then idx = 0
				child.Tag = itm
				child.ImageIndex = idx
				child.SelectedImageIndex = idx
			Next
		Next
	End Sub

	Public Sub RefreshTree(ByVal XML As String)

	End Sub

#End Region

#Region " Private Methods "

	''' <summary>
	''' Dim arNodes(3) gives four slots, 0 to 3; the array is created as TreeNode(), so
	''' RefreshTree's cast back to TreeNode() succeeds.
	''' </summary>
	Private Function CreateQueue() As Array
		Dim arNodes(3) As TreeNode

		arNodes(0) = New TreeNode("Send To")
		With arNodes(0)
			.Tag = Queue.SendTo
			.ImageIndex = 3
			.SelectedImageIndex = 3
		End With

		arNodes(1) = New TreeNode("Send To Manager Of")
		With arNodes(1)
			.Tag = Queue.ManagersOf
			.ImageIndex = 4
			.SelectedImageIndex = 4
		End With

		arNodes(2) = New TreeNode("Send To Peers Of")
		With arNodes(2)
			.Tag = Queue.PeersOf
			.ImageIndex = 5
			.SelectedImageIndex = 5
		End With

		arNodes(3) = New TreeNode("Exclude")
		With arNodes(3)
			.Tag = Queue.Exclude
			.ImageIndex = 6
			.SelectedImageIndex = 6
		End With

		Return arNodes
	End Function

#Region " Nested Types "

	Friend Class CQueue
		Public Name As String
		Public SendTo As New QueueBrowserItems
		Public ManagersOf As New QueueBrowserItems
		Public PeersOf As New QueueBrowserItems
		Public Exclude As New QueueBrowserItems

		Public Property XML() As String
			Get
				Return Nothing
			End Get
			Set(ByVal Value As String)

			End Set
		End Property
	End Class

	''' <summary>
	''' One entry in a root list; Name is its dictionary key and Type is a directory schema class
	''' name used only to pick an icon.
	''' </summary>
	Public Class QueueBrowserItem
		Public Name As String = ""
		Public Path As String = ""
		Public Type As String = ""
		Public Draggable As Boolean = False

		Public Sub New()

		End Sub

		Public Sub New(ByVal Name As String, ByVal Path As String, ByVal Type As String, Optional ByVal Draggable As Boolean = False)
			Me.Name = Name
			Me.Path = Path
			Me.Type = Type
			Me.Draggable = Draggable
		End Sub

		Public Property XML() As String
			Get
				Return Nothing
			End Get
			Set(ByVal Value As String)

			End Set
		End Property
	End Class

	''' <summary>
	''' Keyed by item Name, so within one root list each name can appear once.
	''' </summary>
	Friend Class QueueBrowserItems
		Inherits DictionaryBase

		Public Sub New()
			'--- Constructor
		End Sub

		''' <summary>
		''' Dictionary.Add throws on a duplicate Name, and DragDrop relies on that throw to detect
		''' and report duplicates.
		''' </summary>
		Public Overloads Function Add(ByVal Item As QueueBrowserItem) As QueueBrowserItem
			Dictionary.Add(Item.Name, Item)
			Return CType(Dictionary(Item.Name), QueueBrowserItem)
		End Function

		''' <summary>
		''' Reading a missing key yields Nothing, while assigning to a missing key adds it.
		''' </summary>
		Default Public Property Item(ByVal Key As String) As QueueBrowserItem
			Get
				Return CType(Dictionary(Key), QueueBrowserItem)
			End Get
			Set(ByVal Value As QueueBrowserItem)
				Dictionary(Key) = Value
			End Set
		End Property

		Public Sub Remove(ByVal Key As String)
			Dictionary.Remove(Key)
		End Sub

		Public Function ItemExist(ByVal Key As String) As Boolean
			Return Dictionary.Contains(Key)
		End Function
	End Class

#End Region

#End Region

#Region " Drag/Drop Support "

	''' <summary>
	''' Set in DragEnter and read in DragDrop; holds either an ADBrowserItem or a dragged TreeNode.
	''' </summary>
	Private DroppedItem As Object

	''' <summary>
	''' Any other data leaves Effect at None, so no drop happens.
	''' </summary>
	Private Sub QueueBrowser_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles Me.DragEnter
		If (e.Data.GetDataPresent(GetType(ADBrowser.ADBrowserItem))) Then
			DroppedItem = e.Data.GetData(GetType(ADBrowser.ADBrowserItem))
			e.Effect = DragDropEffects.Copy
		ElseIf (e.Data.GetDataPresent(GetType(TreeNode))) Then
			DroppedItem = e.Data.GetData(GetType(TreeNode))
			e.Effect = DragDropEffects.Move
		End If
	End Sub

	Private Sub QueueBrowser_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles Me.DragDrop
		' e.X and e.Y are screen coordinates, so they are converted before hit testing.
		Dim x As Integer = Me.PointToClient(New Point(e.X, e.Y)).X
		Dim y As Integer = Me.PointToClient(New Point(e.X, e.Y)).Y
		Dim node As TreeNode = GetNodeAt(x, y)
		Dim nodeNew As TreeNode
		Dim items As QueueBrowserItems
		Dim item As QueueBrowserItem = New QueueBrowserItem

		If (node Is Nothing) Then Exit Sub
		If (node.Tag Is Nothing) Then Exit Sub
		' A drop on a child goes to its root, so node is a root tagged with QueueBrowserItems from
		' here on.
		If (TypeOf (node.Tag) Is QueueBrowserItem) Then node = node.Parent

		If (TypeOf (DroppedItem) Is ADBrowser.ADBrowserItem) Then
			Dim adItem As ADBrowser.ADBrowserItem = CType(DroppedItem, ADBrowser.ADBrowserItem)
			With item
				.Name = adItem.Name
				.Path = adItem.Path
				.Type = adItem.SchemaClassName
			End With
		ElseIf (TypeOf (DroppedItem) Is TreeNode) Then
			Dim droppedNode As TreeNode = CType(DroppedItem, TreeNode)
			Dim destnRootItems As QueueBrowserItems = CType(node.Tag, QueueBrowserItems)
			Dim sourceRootItems As QueueBrowserItems = CType(droppedNode.Parent.Tag, QueueBrowserItems)
			Dim sourceItem As QueueBrowserItem = CType(droppedNode.Tag, QueueBrowserItem)

			' Dropping back onto the source root does nothing; the four root texts are distinct,
			' so comparing text identifies the root.
			If (droppedNode.Parent.Text = node.Text) Then Exit Sub
			item = sourceItem
			' When the name already exists in the destination, the source stays put and the Add
			' below throws, so the item is not lost.
			If (Not destnRootItems.ItemExist(sourceItem.Name)) Then
				sourceRootItems.Remove(sourceItem.Name)
				droppedNode.Parent.Nodes(droppedNode.Index).Remove()
			End If
		Else
			Exit Sub
		End If
		nodeNew = New TreeNode(item.Name)
		nodeNew.Tag = item
		Dim ImageIndex As Integer
		' An unlisted type leaves ImageIndex at 0, the same fallback as RefreshTree.
		Select Case item.Type.ToLower
			Case "user"
				ImageIndex = 0
			Case "group"
				ImageIndex = 1
			Case "organizationalunit"
				ImageIndex = 2
		End Select
		nodeNew.ImageIndex = ImageIndex
		nodeNew.SelectedImageIndex = ImageIndex

		items = CType(node.Tag, QueueBrowserItems)
		' The dictionary Add runs before the node is inserted, so a duplicate throws before the
		' tree changes.
		Try
			items.Add(item)
			node.Nodes.Add(nodeNew)
			nodeNew.EnsureVisible()

		Catch
			MsgBox("The Destination Item already exist.", , "K2.net Studio")
		End Try
	End Sub

	''' <summary>
	''' Only children can be dragged; the TreeNode itself is the drag data, which DragEnter
	''' recognises as a move.
	''' </summary>
	Private Sub QueueBrowser_ItemDrag(ByVal sender As Object, ByVal e As ItemDragEventArgs) Handles Me.ItemDrag
		If (TypeOf (e.Item.tag) Is QueueBrowserItem) Then
			Me.DoDragDrop(e.Item, DragDropEffects.Move)
		End If
	End Sub

	Private Sub QueueBrowser_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyUp
		If (e.KeyCode = Keys.Delete) Then
			If SelectedNode Is Nothing Then
				Exit Sub
			End If
			' A child is removed from its root's dictionary and from the tree after confirmation.
			If (TypeOf (SelectedNode.Tag) Is QueueBrowserItem) Then
				If (MsgBox("Are you sure you want to delete '" & SelectedNode.Text & "'", MsgBoxStyle.YesNo, "K2.net Studio") = MsgBoxResult.No) Then
					Exit Sub
				End If
				Dim item As QueueBrowserItems = CType(SelectedNode.Parent.Tag, QueueBrowserItems)
				Dim itm As QueueBrowserItem = CType(SelectedNode.Tag, QueueBrowserItem)
				item.Remove(itm.Name)
				SelectedNode.Remove()
			ElseIf (TypeOf (SelectedNode.Tag) Is QueueBrowserItems) Then
				If (MsgBox("Are you sure you clear all items from '" & SelectedNode.Text & "'", MsgBoxStyle.YesNo, "K2.net Studio") = MsgBoxResult.No) Then
					Exit Sub
				End If
				Dim items As QueueBrowserItems = CType(SelectedNode.Tag, QueueBrowserItems)
				items.Clear()
				SelectedNode.Nodes.Clear()
			End If
		End If
	End Sub

#End Region

End Class
