' Mirrors destination queues as objects linked to WinForms TreeNodes, with the same parent and
' root linking as the directory tree. CDQItems.Add creates a tagged node under the owner's node,
' always with the "destination_Q.ico" image. Remove takes out both the node and the list entry.
Imports System
Imports System.Windows.Forms

Namespace DataSourceObjects.DestQueues

#Region " CDQRoot "

Public Class CDQRoot
    Public DQItems As New CDQItems
    Public ImageListNames As CImageListNames
    Public _TreeObject As System.Windows.Forms.TreeNode

    Public Sub New(ByVal TreeObject As System.Windows.Forms.TreeNode)
        Me.DQItems._Parent = Me
        Me.DQItems._Root = Me

        Me._TreeObject = TreeObject
        Me._TreeObject.Tag = Me
    End Sub

End Class

#End Region

#Region " DestQItem "

''' <summary>
''' The constructor points the child collection back at this item. Its parent, root and node are set
''' by CDQItems.Add.
''' </summary>
Public Class CDQItem
    Dim mName As String
    Public Type As String
    Public Path As String

    Public _TreeObject As System.Windows.Forms.TreeNode
    Friend _Parent As Object
    Public DQItems As New CDQItems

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


    Public Sub New(ByVal Name As String, ByVal Type As String, ByVal Path As String)
        Me.DQItems._Parent = Me
        Me.mName = Name
        Me.Path = Path
        Me.Type = Type
    End Sub

    ''' <summary>
    ''' Hands removal to the parent's collection. Does nothing if the item was never added.
    ''' </summary>
    Public Sub Remove()
        If Me._Parent Is Nothing Then Exit Sub

        Me._Parent.DQItems.Remove(Me)
    End Sub

End Class

#End Region

#Region " DestQItems "

Public Class CDQItems
    Inherits System.Collections.CollectionBase
    Friend _Parent As Object
    Friend _Root As CDQRoot

    ''' <summary>
    ''' Creates a node only when the owner already has one, using the same icon for every Type. A
    ''' missing icon name gives index -1.
    ''' </summary>
    Public Function Add(ByVal DQItem As CDQItem) As CDQItem
        DQItem._Parent = Me._Parent
        DQItem.DQItems._Root = Me._Root

        If Not Me._Parent._TreeObject Is Nothing Then
            Dim lTreeNode As TreeNode
            Dim liImage As Integer
            lTreeNode = New TreeNode(DQItem.Name)
            lTreeNode.Tag = DQItem
            liImage = Me._Root.ImageListNames.IndexOf("destination_Q.ico")
            lTreeNode.ImageIndex = liImage
            lTreeNode.SelectedImageIndex = liImage
            Me._Parent._TreeObject.Nodes.Add(lTreeNode)
            DQItem._TreeObject = lTreeNode
        End If

        MyBase.List.Add(DQItem)
        Return DQItem
    End Function

    ''' <summary>
    ''' Expects the item to have a tree node, meaning it was added under a bound parent.
    ''' </summary>
    Public Sub Remove(ByVal DQItem As CDQItem)
        DQItem._TreeObject.Remove()
        MyBase.List.Remove(DQItem)
    End Sub

    ''' <summary>
    ''' The setter replaces only the list entry. Tree nodes and parent links stay as they were.
    ''' </summary>
    Default Public Property Item(ByVal Index As Integer) As CDQItem
        Get
            Return CType(List.Item(Index), CDQItem)
        End Get
        Set(ByVal Value As CDQItem)
            MyBase.List.Item(Index) = Value
        End Set
    End Property
End Class

#End Region

End Namespace
