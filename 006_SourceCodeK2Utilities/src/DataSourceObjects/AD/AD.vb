' Mirrors a directory hierarchy as objects linked to WinForms TreeNodes. CADRoot owns the top
' collection and tags its own node. CADItems.Add copies parent and root links onto each item and
' its child collection, then creates a tagged node with an icon chosen by Type. Remove goes
' through the parent's collection and takes out both the node and the list entry.
Imports System
Imports System.Windows.Forms

Namespace DataSourceObjects.AD

#Region " CADRoot "

''' <summary>
''' The constructor points its collection's parent and root at itself and tags the given node, so a
''' node's Tag leads back to the model. ImageListNames must be set before items are added under a
''' bound node.
''' </summary>
Public Class CADRoot
    Public Const DUMMY_NODE As String = "{1E93F076-0432-4818-9682-270518EA4166}"

    Public ADItems As New CADItems
    Public ImageListNames As CImageListNames
    Public _TreeObject As System.Windows.Forms.TreeNode

    Public Sub New(ByVal TreeObject As System.Windows.Forms.TreeNode)
        Me.ADItems._Parent = Me
        Me.ADItems._Root = Me

        Me._TreeObject = TreeObject
        Me._TreeObject.Tag = Me
    End Sub

End Class

#End Region

#Region " CADItem "

Public Class CADItem
    Dim mName As String
    Public Type As String
    Public Path As String
    Public _TreeObject As System.Windows.Forms.TreeNode
    ''' <summary>
    ''' This is an Object used late-bound (_TreeObject, ADItems), so it can hold either a CADRoot or
    ''' a CADItem.
    ''' </summary>
    Friend _Parent As Object
    Public ADItems As New CADItems

    ''' <summary>
    ''' Once the item is bound to a node, the setter keeps the node's text in step with the name.
    ''' </summary>
    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal Value As String)
            If Not Me._TreeObject Is Nothing Then
                Me._TreeObject.Text = Value
            End If

            mName = Value
        End Set
    End Property

    ''' <summary>
    ''' Only the child collection's parent is set here. Its root, and this item's parent and node,
    ''' are filled in by CADItems.Add.
    ''' </summary>
    Public Sub New(ByVal Name As String, ByVal Type As String, ByVal Path As String)
        Me.ADItems._Parent = Me
        Me.mName = Name
        Me.Path = Path
        Me.Type = Type
    End Sub

    ''' <summary>
    ''' Hands removal to the parent's collection. Does nothing if the item was never added.
    ''' </summary>
    Public Sub Remove()
        If Me._Parent Is Nothing Then Exit Sub
        Me._Parent.ADItems.Remove(Me)
    End Sub
End Class
#End Region

#Region " CADItems "

Public Class CADItems
    Inherits System.Collections.CollectionBase
    Friend _Parent As Object
    Friend _Root As CADRoot

    ''' <summary>
    ''' Links the item to this collection's owner and root. A node is created only if the owner
    ''' already has one, so add an item to a bound parent before adding its children, or none of
    ''' them get nodes. Type is matched ignoring case; an unknown type keeps image index 0, and an
    ''' unregistered icon name gives -1.
    ''' </summary>
    Public Function Add(ByVal ADItem As CADItem) As CADItem
        ADItem._Parent = Me._Parent
        ADItem.ADItems._Root = Me._Root

        Dim liImage As Integer

        If Not Me._Parent._TreeObject Is Nothing Then
            Dim lTreeNode As TreeNode
            lTreeNode = New TreeNode(ADItem.Name)
            lTreeNode.Tag = ADItem

            Select Case ADItem.Type.ToLower
                Case "user"
                    liImage = Me._Root.ImageListNames.IndexOf("user.ico")
                Case "group"
                    liImage = Me._Root.ImageListNames.IndexOf("groups.ico")
                Case "organizationalunit"
                    liImage = Me._Root.ImageListNames.IndexOf("directory_folder_closed.ico")
                Case "domain"
                    liImage = Me._Root.ImageListNames.IndexOf("domain.ico")
            End Select

            lTreeNode.ImageIndex = liImage
            lTreeNode.SelectedImageIndex = liImage

            Me._Parent._TreeObject.Nodes.Add(lTreeNode)
            ADItem._TreeObject = lTreeNode
        End If

        MyBase.List.Add(ADItem)
        Return ADItem
    End Function

    ''' <summary>
    ''' Expects the item to have a tree node, meaning it was added under a bound parent. The node is
    ''' removed before the list entry.
    ''' </summary>
    Public Sub Remove(ByVal ADItem As CADItem)
        ADItem._TreeObject.Remove()
        MyBase.List.Remove(ADItem)
    End Sub

End Class

#End Region

End Namespace
