' Models a destination as a name, a property bag and a list of DestinationItems, each with its own
' name and properties. Both types convert to and from XML through XMLHelper. Destination adds its
' items' XML inside a DestinationItemCollection element and reads them back from it. Properties
' and the item list are created on first read. Clone copies references only.
Imports System
Imports System.Collections
Imports System.DirectoryServices
Imports System.Xml
Imports System.Text
Imports sc = SourceCode.K2Utilities.DirectoryServices

Namespace DestinationResolver

''' <summary>
''' One member of a destination. The resolver reads its "path", "behaviour" and "resolveDepth"
''' properties.
''' </summary>
Public Class DestinationItem
    Implements ICloneable

    Private m_name As String
    Private m_Properties As PropertyCollection


#Region " Constructors"
    Public Sub New()

    End Sub

    Public Sub New(ByVal name As String)
        Me.name = name
    End Sub

#End Region

#Region " Properties"
    Public Property name() As String
        Get
            Return m_name
        End Get
        Set(ByVal Value As String)
            m_name = Value
        End Set
    End Property

    ''' <summary>
    ''' Created on first read. Setting it to Nothing makes the next read create a fresh, empty
    ''' collection.
    ''' </summary>
    Public Property Properties() As PropertyCollection
        Get
            If m_Properties Is Nothing Then
                m_Properties = New PropertyCollection
            End If
            Return m_Properties
        End Get
        Set(ByVal Value As PropertyCollection)
            m_Properties = Value
        End Set
    End Property

    ''' <summary>
    ''' Converts both ways through XMLHelper, using the element name "DestinationItem".
    ''' Destination.XML embeds this output.
    ''' </summary>
    Public Property XML() As String
        Get
            Dim loXMLHelper As XMLHelper

            loXMLHelper = New XMLHelper
            Return loXMLHelper.XMLFromClass(Me, "DestinationItem")
        End Get
        Set(ByVal Value As String)
            Dim loXMLHelper As XMLHelper

            loXMLHelper = New XMLHelper

            loXMLHelper.ClassFromXML(Me, Value)

            loXMLHelper = Nothing
        End Set
    End Property
#End Region

#Region " Methods"

#End Region

    ''' <summary>
    ''' Reading Properties first makes sure a collection exists, so the clone and the original share
    ''' that same instance.
    ''' </summary>
    Function Clone() As Object Implements System.ICloneable.Clone
        Dim loItem As New DestinationItem
        loItem.name = name
        loItem.Properties = Properties
        Return loItem
    End Function

End Class

Public Class Destination
    Implements ICloneable

    Private m_Properties As PropertyCollection
    Private m_DestinationItemCollection As DestinationItemCollection
    Private m_name As String


#Region " Constructors"
    Public Sub New()

    End Sub

    Public Sub New(ByVal name As String)
        Me.name = name
    End Sub

#End Region

#Region " Properties"
    Public Property name() As String
        Get
            Return m_name
        End Get
        Set(ByVal Value As String)
            m_name = Value
        End Set
    End Property

    Public Property Properties() As PropertyCollection
        Get
            If m_Properties Is Nothing Then
                m_Properties = New PropertyCollection
            End If
            Return m_Properties
        End Get
        Set(ByVal Value As PropertyCollection)
            m_Properties = Value
        End Set
    End Property

    Public Property DestinationItemCollection() As DestinationItemCollection
        Get
            If m_DestinationItemCollection Is Nothing Then
                m_DestinationItemCollection = New DestinationItemCollection
            End If
            Return m_DestinationItemCollection
        End Get
        Set(ByVal Value As DestinationItemCollection)
            m_DestinationItemCollection = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts from XMLHelper's output for Destination's own fields. It then appends one
    ''' DestinationItemCollection element whose inner XML is the items' XML joined together.
    ''' </summary>
    Public Property XML() As String
        Get
            Dim loItem As DestinationItem
            Dim loXMLDocument As XmlDocument
            Dim loElement As XmlElement
            Dim loXMLHelper As New XMLHelper
            Dim loBuilder As StringBuilder
            Dim lsXML As String = loXMLHelper.XMLFromClass(Me, "Destination")

            loXMLDocument = New XmlDocument
            loXMLDocument.LoadXml(lsXML)
            loElement = CType(loXMLDocument.CreateNode(XmlNodeType.Element, "DestinationItemCollection", ""), XmlElement)
            loBuilder = New StringBuilder("")

            For Each loItem In Me.DestinationItemCollection
                loBuilder.Append(loItem.XML)
            Next

            loXMLHelper = Nothing
            loElement.InnerXml = loBuilder.ToString
            loXMLDocument.DocumentElement.AppendChild(loElement)
            Return loXMLDocument.OuterXml.ToString
        End Get
        Set(ByVal Value As String)
            Dim loNode As XmlNode
            Dim loXMLDocument As XmlDocument
            Dim loXMLHelper As New XMLHelper
            Dim loNodeList As XmlNodeList
            Dim loItem As DestinationItem

            ' Fills this object's fields, then adds one new item for each DestinationItem element
            ' found anywhere in the text. Items are appended to the existing list, so assigning
            ' the same XML twice doubles them.
            loXMLHelper.ClassFromXML(Me, Value)

            loXMLDocument = New XmlDocument
            ' With no resolver, LoadXml does not fetch external DTDs or entities.
            loXMLDocument.XmlResolver = Nothing
            loXMLDocument.LoadXml(Value)
            loNodeList = loXMLDocument.GetElementsByTagName("DestinationItem")

            For Each loNode In loNodeList
                loItem = New DestinationItem
                loXMLHelper.ClassFromXML(loItem, loNode.OuterXml)
                Me.DestinationItemCollection.Add(loItem)
            Next

            loXMLDocument = Nothing
            loXMLHelper = Nothing
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Copies field references, including Nothing. An existing property bag or item list is shared,
    ''' while a missing one is later created separately by each object's getter.
    ''' </summary>
    Function Clone() As Object Implements System.ICloneable.Clone
        Dim loDestination As New Destination
        loDestination.name = m_name
        loDestination.Properties = m_Properties
        loDestination.DestinationItemCollection = m_DestinationItemCollection
        Return loDestination
    End Function

End Class

''' <summary>
''' Add returns the stored item, read back at the index that List.Add gives.
''' </summary>
Public Class DestinationItemCollection
    Inherits CollectionBase

    Public Function Add(ByVal item As DestinationItem) As DestinationItem
        Return CType(MyBase.List(MyBase.List.Add(item)), DestinationItem)
    End Function

    Default Public Property Item(ByVal index As Integer) As DestinationItem
        Get
            Return CType(MyBase.List(index), DestinationItem)
        End Get
        Set(ByVal Value As DestinationItem)
            MyBase.List(index) = Value
        End Set
    End Property

End Class

' Who an item routes to: the value is the position of its container under the destination.
Public Enum ItemBehaviourEnum
    ''' <summary>
    ''' The resolver casts each item's "behaviour" property to this enum. Exclude results are
    ''' applied only after every send is collected.
    ''' </summary>
    SendTo = 0
    SendToManagerOf = 1
    SendToPeersOf = 2
    Exclude = 3
End Enum

' How far a container item is searched; the values are those of System.DirectoryServices.SearchScope.
Public Enum ResolveDepthEnum
    ''' <summary>
    ''' The resolver tests only for OneLevel; any other resolveDepth value searches the whole
    ''' subtree.
    ''' </summary>
    OneLevel = 1
    SubTree = 2
End Enum

End Namespace
