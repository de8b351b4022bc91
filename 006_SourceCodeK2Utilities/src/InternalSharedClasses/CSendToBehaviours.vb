' Keeps the behaviours of one owner and, when that owner has a tree node, adds a child node per
' behaviour with an icon chosen by type. Option Strict is off here, so Parent is an untyped
' Object, and Parent._TreeObject works by late binding with any owner exposing that member.
Option Compare Text
Option Explicit On
Namespace InternalSharedClasses
Public Class CSendToBehaviours
    Inherits System.Collections.CollectionBase
    Public Parent
    Public Function Add(ByVal Item As CSendToBehaviour) As CSendToBehaviour
        Item.Parent = Me
        ' Parent must be assigned before the first Add, or this late-bound access throws.
        If Not Parent._TreeObject Is Nothing Then
            Dim NewNode As New System.Windows.Forms.TreeNode(Item.Name)
            Item._TreeObject = NewNode

            Dim imagenum As Integer
            ' Matching is case-insensitive under Option Compare Text. Any other type leaves
            ' imagenum at 0.
            Select Case Item.Type
                Case "sendto"
                    imagenum = 3
                Case "sendtomanager"
                    imagenum = 4
                Case "sendtopeers"
                    imagenum = 7
                Case "exclude"
                    imagenum = 8
            End Select

            NewNode.SelectedImageIndex = imagenum
            NewNode.ImageIndex = imagenum
            NewNode.Tag = Item

            Parent._TreeObject.Nodes.Add(Item._TreeObject)
        End If
        List.Add(Item)
        Return Item
    End Function
    Public Sub Remove(ByVal Item As CSendToBehaviour)
        If Not Item._TreeObject Is Nothing Then
            Item._TreeObject.Remove()
        End If
        List.Remove(Item)
    End Sub
    Default Public Property Item(ByVal Index As Integer) As CSendToBehaviour
        Get
            Return CType(List.Item(Index), CSendToBehaviour)
        End Get
        Set(ByVal value As CSendToBehaviour)
            List.Item(Index) = value
        End Set
    End Property
End Class
End Namespace
