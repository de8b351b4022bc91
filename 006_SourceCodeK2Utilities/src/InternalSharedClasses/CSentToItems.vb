' Holds the recipients of one behaviour, refuses duplicates by name and type, and keeps the list
' and the behaviour's tree node in one grouped, sorted order when a tree exists. Add finds the
' block of nodes with the same type and inserts before the first one with a greater name. For a
' type not yet shown, myNodeSortType gives a fixed rank, and the item goes before the first node
' of equal or higher rank. The index found for the tree is reused for the list, so both stay
' aligned.
Option Compare Text
Option Explicit On
Namespace InternalSharedClasses
Public Class CSentToItems
    Inherits System.Collections.CollectionBase
    Public Parent As CSendToBehaviour
    Private Function Find(ByVal Item As CSendToItem) As CSendToItem
        For Each SendToItemObject As CSendToItem In List
            ' Option Compare Text makes "Bob" and "bob" of the same type one entry. Add then
            ' returns the existing object, not its argument.
            If SendToItemObject.Name = Item.Name And SendToItemObject.Type = Item.Type Then
                Return SendToItemObject
            End If
        Next
        Return Nothing
    End Function

    Public Function Add(ByVal Item As CSendToItem) As CSendToItem
        Dim found As Boolean = False
        Dim matchedInsertPoint As Integer
        Dim itemInsertPoint As Integer
        Dim ExistingItem As CSendToItem
        ExistingItem = Find(Item)
        If Not ExistingItem Is Nothing Then
            Return ExistingItem
        End If
        Item.Parent = Me
        ' With no tree node, itemInsertPoint stays 0, so each new item goes to the front of the
        ' list.
        If Not Parent._TreeObject Is Nothing Then
            Dim NewNode As New System.Windows.Forms.TreeNode(Item.Name)
            Dim imagenum As Integer
            ' The stored Type keeps its own case. The lowered copy is what the comparisons below
            ' use.
            Dim ItemType As Object = Item.Type.ToLower
            Select Case ItemType
                Case "user"
                    imagenum = 0
                Case "group"
                    imagenum = 1
                Case "organizationalunit"
                    imagenum = 2
                Case "destq"
                    imagenum = 6
                Case "datafield"
                    imagenum = 7
                Case "xmlfield"
                    imagenum = 8
                Case "originator"
                    imagenum = 9
                Case Else
                    ' An unknown type gets an index one past the last image. If the view has no
                    ' ImageList, this throws outside the Try below.
                    imagenum = Parent._TreeObject.TreeView.ImageList.Images.Count
            End Select

            NewNode.ImageIndex = imagenum
            NewNode.SelectedImageIndex = imagenum

            Item._TreeObject = NewNode
            NewNode.Tag = Item

            Dim ItemCount As Integer
            Try
                ItemCount = Parent._TreeObject.Nodes.Count
                If ItemCount > 0 Then
                    Dim counter As Integer
                    For counter = 0 To ItemCount - 1
                        ' Tag is read late bound and must expose Type and Name. The first match
                        ' marks where this type's block begins.
                        If Parent._TreeObject.Nodes.Item(counter).Tag.Type = ItemType Then
                            matchedInsertPoint = counter
                            found = True
                            Exit For
                        End If
                    Next
                    If found = True Then
                        Dim FinishedWithImage As Boolean = False
                        ' Example: user nodes "Ann" and "Carl" sit at 2 and 3. Adding "Bob" passes
                        ' "Ann" and stops at 3, because "Bob" < "Carl". A node of another type
                        ' also ends the block.
                        For counter = matchedInsertPoint To ItemCount - 1
                            If Parent._TreeObject.Nodes.Item(counter).Tag.Type = ItemType Then
                                If Item.Name >= Parent._TreeObject.Nodes.Item(counter).Tag.Name Then
                                Else
                                    itemInsertPoint = counter
                                    FinishedWithImage = True
                                    Exit For
                                End If
                            Else
                                itemInsertPoint = counter
                                FinishedWithImage = True
                                Exit For
                            End If
                        Next
                        If FinishedWithImage = False Then
                            ' If the loop ran to the end, For leaves counter at ItemCount, so the
                            ' item is appended.
                            itemInsertPoint = counter
                        End If
                    End If

                    If found = False Then


                        Dim ImageNumberType As myNodeSortType
                        Dim CurrentItemImage As myNodeSortType
                        Dim CurrentItemCount As Integer

                        ' Example: adding a group (rank 2) among originator (0) and user (3) nodes
                        ' stops at the user node, so the group goes before it. With no higher rank
                        ' present, it is placed at the end.
                        ImageNumberType = GetThisKind(CStr(ItemType))
                        itemInsertPoint = ItemCount
                        For CurrentItemCount = 0 To ItemCount - 1
                            CurrentItemImage = GetThisKind(Parent._TreeObject.Nodes.Item(CurrentItemCount).Tag.Type)
                            If CInt(CurrentItemImage) >= CInt(ImageNumberType) Then
                                itemInsertPoint = CurrentItemCount
                                Exit For
                            End If
                        Next
                    End If
                End If
                Parent._TreeObject.Nodes.Insert(itemInsertPoint, Item._TreeObject)
            Catch ex As System.Exception
                ' Any failure while placing the node, such as a Tag without Type, falls back to
                ' appending it. The list index may then differ from the node's position.
                Parent._TreeObject.Nodes.Add(Item._TreeObject)
            End Try
        End If

        Try
            ' An index beyond the list's count throws here, and the item is appended instead.
            List.Insert(itemInsertPoint, Item)
        Catch ex As System.Exception
            List.Add(Item)
        End Try
        Return Item
    End Function


    ''' <summary>
    ''' Fixed order of type groups in the tree. unknown is 7, so unrecognised types sort last.
    ''' </summary>
    Private Enum myNodeSortType
        originator = 0
        organizationalunit = 1
        group = 2
        user = 3
        destq = 4
        datafield = 5
        xmlfield = 6
        unknown = 7
    End Enum

    Private Function GetThisKind(ByVal ThisKind As String) As myNodeSortType
        Select Case ThisKind
            Case "originator"
                Return myNodeSortType.originator
            Case "organizationalunit"
                Return myNodeSortType.organizationalunit
            Case "group"
                Return myNodeSortType.group
            Case "user"
                Return myNodeSortType.user
            Case "destq"
                Return myNodeSortType.destq
            Case "datafield"
                Return myNodeSortType.datafield
            Case "xmlfield"
                Return myNodeSortType.xmlfield
        End Select
        Return myNodeSortType.unknown
    End Function

    Public Sub Remove(ByVal Item As CSendToItem)
        If Not Item._TreeObject Is Nothing Then
            ' The node is taken out of the tree first, then the list entry is removed. Parent is
            ' not cleared.
            Item._TreeObject.Remove()
        End If
        List.Remove(Item)
    End Sub

End Class
End Namespace
