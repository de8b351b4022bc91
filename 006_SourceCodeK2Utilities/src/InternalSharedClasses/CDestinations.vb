' Owns the destinations and an optional TreeView. Each added destination gets a unique "New
' DestinationN" name unless it is being loaded from XML. The XML getter writes Destination
' elements with name and rules attributes, their SendToBehaviour children and, below those, one
' element per item. The setter clears everything and rebuilds through Add with bIsLoading set, so
' stored names are kept rather than renumbered. Items rebuilt here always use the Studio context.
Option Compare Text
Option Explicit On
Option Strict On
Imports System.Xml
Namespace InternalSharedClasses
Public Class CDestinations
    Inherits System.Collections.CollectionBase
    ''' <summary>
    ''' While True, Add keeps the incoming name instead of calling AssignName. It is True only while
    ''' the XML setter runs.
    ''' </summary>
    Private bIsLoading As Boolean = False
    Const NEW_NAME As String = "New Destination"
    Private m_TreeObject As System.Windows.Forms.TreeView
    Default Public Property Item(ByVal Index As Integer) As CDestination
        Get
            Return CType(List.Item(Index), CDestination)
        End Get
        Set(ByVal value As CDestination)
            List.Item(Index) = value
        End Set
    End Property
    ''' <summary>
    ''' Setting the view also tags it with this collection, so UI code that holds the TreeView can
    ''' get back here. Assigning Nothing throws at the Tag assignment.
    ''' </summary>
    Public Property _TreeObject() As System.Windows.Forms.TreeView
        Get
            Return m_TreeObject
        End Get
        Set(ByVal value As System.Windows.Forms.TreeView)
            m_TreeObject = value
            m_TreeObject.Tag = Me
        End Set
    End Property
    Public Property XML() As String
        Get
            Dim sXML As String = ""
            Dim CurrentXML As New XmlDocument
            CurrentXML.LoadXml("<Destinations></Destinations>")

            Dim DestinationNode, SendToBehaviourNode As XmlNode
            Dim SendToBehaviourObject As CSendToBehaviour
            Dim SendToItemNode As XmlNode
            Dim SendToItemObject As CSendToItem
            For Each DestinationObject As CDestination In Me
                DestinationNode = CurrentXML.CreateNode(XmlNodeType.Element, "Destination", "")
                DestinationNode.Attributes.Append(CType(CurrentXML.CreateNode(XmlNodeType.Attribute, "Name", ""), XmlAttribute))
                DestinationNode.Attributes("Name").Value = DestinationObject.Name
                DestinationNode.Attributes.Append(CType(CurrentXML.CreateNode(XmlNodeType.Attribute, "RulesXML", ""), XmlAttribute))
                DestinationNode.Attributes("RulesXML").Value = DestinationObject.RulesXML
                DestinationNode.Attributes.Append(CType(CurrentXML.CreateNode(XmlNodeType.Attribute, "RulesCODE", ""), XmlAttribute))
                DestinationNode.Attributes("RulesCODE").Value = DestinationObject.RulesCODE
                For Each SendToBehaviourObject In DestinationObject.SendToBehaviours
                    SendToBehaviourNode = CurrentXML.CreateNode(XmlNodeType.Element, "SendToBehaviour", "")
                    SendToBehaviourNode.Attributes.Append(CType(CurrentXML.CreateNode(XmlNodeType.Attribute, "Name", ""), XmlAttribute))
                    SendToBehaviourNode.Attributes("Name").Value = SendToBehaviourObject.Name
                    SendToBehaviourNode.Attributes.Append(CType(CurrentXML.CreateNode(XmlNodeType.Attribute, "Type", ""), XmlAttribute))
                    SendToBehaviourNode.Attributes("Type").Value = SendToBehaviourObject.Type
                    For Each SendToItemObject In SendToBehaviourObject.SendToItems
                        ' Items are written as elements named Destination, not SendToItem. The
                        ' setter reads children by position without checking element names.
                        SendToItemNode = CurrentXML.CreateNode(XmlNodeType.Element, "Destination", "")
                        SendToItemNode.Attributes.Append(CType(CurrentXML.CreateNode(XmlNodeType.Attribute, "Name", ""), XmlAttribute))
                        SendToItemNode.Attributes("Name").Value = SendToItemObject.Name
                        SendToItemNode.Attributes.Append(CType(CurrentXML.CreateNode(XmlNodeType.Attribute, "Type", ""), XmlAttribute))
                        SendToItemNode.Attributes("Type").Value = SendToItemObject.Type
                        SendToItemNode.Attributes.Append(CType(CurrentXML.CreateNode(XmlNodeType.Attribute, "Path", ""), XmlAttribute))
                        SendToItemNode.Attributes("Path").Value = SendToItemObject.Path
                        SendToBehaviourNode.AppendChild(SendToItemNode)
                    Next
                    DestinationNode.AppendChild(SendToBehaviourNode)
                Next
                CurrentXML.DocumentElement.AppendChild(DestinationNode)
            Next
            Return CurrentXML.OuterXml
        End Get
        Set(ByVal sXML As String)
            ' Must be set before parsing, because every destination below passes through Add.
            bIsLoading = True
            Try
                Dim oDoc As New XmlDocument
                oDoc.LoadXml(sXML)
                Dim nDestination, nSendToBehaviour, nDestinationItem As XmlNode
                Dim Destination As CDestination
                Dim SendToBehaviour As CSendToBehaviour
                Dim sName, sRulesCODE, sRulesXML As String
                sName = ""
                sRulesCODE = ""
                sRulesXML = ""
                List.Clear()
                If Not m_TreeObject Is Nothing Then
                    m_TreeObject.Nodes.Clear()
                End If
                ' FirstChild is taken as the root, so the input must begin with the root element
                ' itself.
                With oDoc.FirstChild
                    For Each nDestination In .ChildNodes
                        sName = nDestination.Attributes("Name").InnerText
                        sRulesCODE = nDestination.Attributes("RulesCODE").InnerText
                        sRulesXML = nDestination.Attributes("RulesXML").InnerText
                        ' The constructor sets the name before Parent is linked, so no clash check
                        ' runs. Add then skips AssignName, so duplicate names in the XML are kept
                        ' as they are.
                        Destination = Add(New CDestination(sName))
                        Destination.RulesCODE = sRulesCODE
                        Destination.RulesXML = sRulesXML
                        For Each nSendToBehaviour In nDestination.ChildNodes
                            sName = nSendToBehaviour.Attributes("Name").InnerText
                            Dim sType As String
                            sType = nSendToBehaviour.Attributes("Type").InnerText

                            SendToBehaviour = Destination.SendToBehaviours.Add(New CSendToBehaviour(sName, sType))
                            For Each nDestinationItem In nSendToBehaviour.ChildNodes
                                sName = nDestinationItem.Attributes("Name").InnerText
                                Dim sPath As String
                                sPath = nDestinationItem.Attributes("Path").InnerText
                                sType = nDestinationItem.Attributes("Type").InnerText

                                ' Always the Studio context here, whereas CDestinationQueues
                                ' passes the context it was built with.
                                SendToBehaviour.SendToItems.Add(New CSendToItem(sName, sPath, sType, K2Utilities.DSHelper.K2Context.Studio))
                            Next
                        Next
                    Next
                End With
            Catch ex As System.Exception
                ' Clears the flag before rethrowing, so later manual Adds go back to receiving
                ' generated names.
                bIsLoading = False
                Throw ex
            End Try
            bIsLoading = False
        End Set
    End Property
    ''' <summary>
    ''' Returns "New Destination" plus the lowest free number. Only names that StartsWith the prefix
    ''' and have a whole-number suffix count; "New Destination" alone fails conversion and is
    ''' skipped. Example: suffixes 1, 2, 4 give Result 2, then 3, then a gap at 4 gives "New
    ''' Destination3". Suffixes 2, 3 hit the gap at once and give 1. A non-empty list with no
    ''' matching names leaves Result at 0, giving "New Destination0".
    ''' </summary>
    Private Function AssignName(ByVal Item As CDestination) As String
        Dim Result As Integer
        Dim aryValues As New ArrayList
        ' The item is not in the list yet, so the first destination keeps whatever name it arrived
        ' with, such as "New Destination1" from the default constructor.
        If List.Count = 0 Then
            Return Item.Name
        End If
        Dim Value As Integer
        Dim Previous As Integer
        For Each DestinationObject As CDestination In Me
            If DestinationObject.Name.StartsWith(NEW_NAME) Then
                Try
                    Value = CType(DestinationObject.Name.Substring(NEW_NAME.Length), Integer)
                    aryValues.Add(Value)
                Catch
                End Try
            End If
        Next
        aryValues.Sort(Nothing)
        Previous = 0
        For Each Value In aryValues
            If Value - Previous > 1 Then
                Result = Previous + 1
                Exit For
            Else
                If Value >= Result Then
                    Result = Value + 1
                End If
                Previous = Value
            End If
        Next
        AssignName = NEW_NAME & Result.ToString
    End Function
    ''' <summary>
    ''' Parent is set first so the Name setter can check the new name against the existing entries.
    ''' Outside loading, any name passed in is replaced unless the list is empty.
    ''' </summary>
    Public Function Add(ByVal Item As CDestination) As CDestination
        Item.Parent = Me
        If Not bIsLoading Then
            Item.Name = AssignName(Item)
        End If
        If Not _TreeObject Is Nothing Then
            ' Nodes.Add(String) returns the created node, which is stored on the item and tagged
            ' with it so tree selections lead back to the destination.
            Item._TreeObject = _TreeObject.Nodes.Add(Item.Name)
            Item._TreeObject.Tag = Item
            Item._TreeObject.ImageIndex = 5
            Item._TreeObject.SelectedImageIndex = 5
        End If
        List.Add(Item)
        Return Item
    End Function
    ''' <summary>
    ''' The tree node is removed before the list entry, and the item's Parent link is left as it
    ''' was.
    ''' </summary>
    Public Sub Remove(ByVal Item As CDestination)
        If Not Item._TreeObject Is Nothing Then
            Item._TreeObject.Remove()
        End If
        List.Remove(Item)
    End Sub
End Class
End Namespace
