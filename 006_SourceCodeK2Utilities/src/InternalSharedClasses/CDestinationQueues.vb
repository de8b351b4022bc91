' Keeps an ordered list of destination queues, each holding send-to behaviours and their items,
' and can mirror them into a TreeView. The XML getter writes the whole structure as a
' DestinationQueues document. The setter clears the list and the tree, then rebuilds both through
' Add, so nodes and Parent links are made the same way as for manual additions. The K2Context
' given at construction goes to every item rebuilt from XML, and that context shapes how user,
' group and unit names are resolved.
Option Compare Text
Option Explicit On
Option Strict On
Imports System.Xml
Namespace InternalSharedClasses
Public Class CDestinationQueues
    Inherits System.Collections.CollectionBase
    Public _TreeObject As System.Windows.Forms.TreeView
    Private m_K2Context As K2Utilities.DSHelper.K2Context

    Public Sub New(ByVal K2Context As K2Utilities.DSHelper.K2Context)
        m_K2Context = K2Context
    End Sub

    Default Public Property Item(ByVal Index As Integer) As CDestinationQueue
        Get
            Return CType(List.Item(Index), CDestinationQueue)
        End Get
        Set(ByVal value As CDestinationQueue)
            List.Item(Index) = value
        End Set
    End Property

    Public Function Add(ByVal Item As CDestinationQueue) As CDestinationQueue
        Item.Parent = Me
        ' With no TreeView attached, only the list changes. Otherwise a node tagged with the queue
        ' and using image 6 is added, and the view's Tag is pointed back at this collection.
        If Not _TreeObject Is Nothing Then
            Dim NewNode As New System.Windows.Forms.TreeNode(Item.Name)
            NewNode.Tag = Item
            NewNode.ImageIndex = 6
            NewNode.SelectedImageIndex = 6

            ' The queue keeps its node because CSendToBehaviours.Add reads its parent's
            ' _TreeObject to place child nodes.
            Item._TreeObject = NewNode
            _TreeObject.Nodes.Add(NewNode)
            _TreeObject.Tag = Me
        End If
        List.Add(Item)
        Return Item
    End Function

    ''' <summary>
    ''' Queues carry no attributes. Each DestinationQueue element holds SendToBehaviour elements
    ''' with Name and Type, and each of those holds SendToItem elements with Name, Type and Path.
    ''' </summary>
    Public Property XML() As String
        Get
            Dim sXML As String = ""

            Dim CurrentXML As New XmlDocument
                CurrentXML.LoadXml("<DestinationQueues></DestinationQueues>")

                Dim SendToBehaviourNode As XmlNode
                Dim SendToBehaviourObject As CSendToBehaviour
                Dim SendToItemNode As XmlNode
                Dim SendToItemObject As CSendToItem
                ' Output order follows list order. On reload, CSentToItems.Add drops items whose
                ' Name and Type repeat within a behaviour, and it may reorder them when a tree is
                ' attached.
                For Each QueueObject As CDestinationQueue In Me
                    Dim QueueNode As XmlNode = CurrentXML.CreateNode(XmlNodeType.Element, "DestinationQueue", "")
                    '20050313 - made SendToBehaviour a sub node of DestinationQueue
                    For Each SendToBehaviourObject In QueueObject.SendToBehaviours
                        SendToBehaviourNode = CurrentXML.CreateNode(XmlNodeType.Element, "SendToBehaviour", "")
                        SendToBehaviourNode.Attributes.Append(CType(CurrentXML.CreateNode(XmlNodeType.Attribute, "Name", ""), XmlAttribute))
                        SendToBehaviourNode.Attributes("Name").Value = SendToBehaviourObject.Name
                        SendToBehaviourNode.Attributes.Append(CType(CurrentXML.CreateNode(XmlNodeType.Attribute, "Type", ""), XmlAttribute))
                        SendToBehaviourNode.Attributes("Type").Value = SendToBehaviourObject.Type
                        For Each SendToItemObject In SendToBehaviourObject.SendToItems
                            SendToItemNode = CurrentXML.CreateNode(XmlNodeType.Element, "SendToItem", "")
                            SendToItemNode.Attributes.Append(CType(CurrentXML.CreateNode(XmlNodeType.Attribute, "Name", ""), XmlAttribute))
                            SendToItemNode.Attributes("Name").Value = SendToItemObject.Name
                            SendToItemNode.Attributes.Append(CType(CurrentXML.CreateNode(XmlNodeType.Attribute, "Type", ""), XmlAttribute))
                            SendToItemNode.Attributes("Type").Value = SendToItemObject.Type
                            SendToItemNode.Attributes.Append(CType(CurrentXML.CreateNode(XmlNodeType.Attribute, "Path", ""), XmlAttribute))
                            SendToItemNode.Attributes("Path").Value = SendToItemObject.Path
                            SendToBehaviourNode.AppendChild(SendToItemNode)
                        Next
                        QueueNode.AppendChild(SendToBehaviourNode)
                    Next
                    CurrentXML.DocumentElement.AppendChild(QueueNode)
                Next
                Return CurrentXML.OuterXml
        End Get
        Set(ByVal sXML As String) 'received xml
            Dim CurrentXML As New XmlDocument
            ' LoadXml runs before the list or tree is cleared, so malformed input throws and
            ' leaves the current contents in place.
            CurrentXML.LoadXml(sXML)
            Dim DestinationQueueNode As XmlNode
            List.Clear()
            If Not _TreeObject Is Nothing Then
                _TreeObject.Nodes.Clear()
            End If
            Dim SendToBehaviourNode, SendToItemNode As XmlNode
            Dim sName, sPath, sType As String
            Dim DestinationQueueObject As CDestinationQueue
            Dim SendToBehaviour As CSendToBehaviour
            ' The input must start directly with the root element, because FirstChild is treated
            ' as the container of the queue elements.
            With CurrentXML.FirstChild
                For Each DestinationQueueNode In .ChildNodes
                    ' Add runs before any children are attached, so the queue already has its
                    ' Parent link and tree node when behaviours are added beneath it.
                    DestinationQueueObject = Add(New CDestinationQueue)
                    For Each SendToBehaviourNode In DestinationQueueNode.ChildNodes
                        ' A missing Name or Type attribute makes the lookup return Nothing and
                        ' throws. The list is left partly rebuilt, since it was already cleared.
                        sName = SendToBehaviourNode.Attributes("Name").InnerText
                        sType = SendToBehaviourNode.Attributes("Type").InnerText
                        SendToBehaviour = DestinationQueueObject.SendToBehaviours.Add(New CSendToBehaviour(sName, sType))
                        For Each SendToItemNode In SendToBehaviourNode.ChildNodes
                            sName = SendToItemNode.Attributes("Name").InnerText
                            sPath = SendToItemNode.Attributes("Path").InnerText
                            sType = SendToItemNode.Attributes("Type").InnerText
                            '20050207 - pass value for K2Context to items
                            SendToBehaviour.SendToItems.Add(New CSendToItem(sName, sPath, sType, Me.m_K2Context))
                        Next
                    Next
                Next
            End With
        End Set
    End Property

End Class
End Namespace
