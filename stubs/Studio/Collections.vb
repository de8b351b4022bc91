' Stand-in for the workflow designer studio's object model (namespace K2Studio): the studio is a host
' program that is not rebuilt here. These plain in-memory classes carry only the members the
' plug-ins call. This file: the named collections.
Namespace K2Studio

    ' What every object kept in a studio collection has: a name.
    Public Class NamedObject
        Public Property Name As String = ""
        ' The object that holds this one (a Process for an Activity, an Activity for an Event, ...).
        Public Property Parent As Object
    End Class

    ' A studio collection: 0-based Item(index), Item(name) giving Nothing when the name is absent.
    Public Class StudioCollection(Of T As NamedObject)
        Implements IEnumerable

        Private ReadOnly m_Items As New List(Of T)

        Public Property Parent As Object
        Public Property PropertyTemplate As PropertyTemplate
            Get
                Return m_Template
            End Get
            Set(ByVal Value As PropertyTemplate)
                m_Template = PropertyTemplate.CopyOf(Value)
            End Set
        End Property
        Private m_Template As New PropertyTemplate

        Public ReadOnly Property Count As Integer
            Get
                Return m_Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As T
            Get
                Return m_Items(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal name As String) As T
            Get
                For Each oItem As T In m_Items
                    If String.Compare(oItem.Name, name, True) = 0 Then Return oItem
                Next
                Return Nothing
            End Get
        End Property

        Public Sub Remove(ByVal index As Integer)
            m_Items.RemoveAt(index)
        End Sub

        Public Sub Remove(ByVal name As String)
            Dim oItem As T = Item(name)
            If oItem IsNot Nothing Then m_Items.Remove(oItem)
        End Sub

        ' Adds an item, owned by this collection's parent.
        Public Function AddItem(ByVal oItem As T) As T
            oItem.Parent = Parent
            m_Items.Add(oItem)
            Return oItem
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Items.GetEnumerator()
        End Function
    End Class

    Public Class Projects
        Inherits StudioCollection(Of Project)
        Public Function Add(ByVal name As String) As Project
            Dim oProject As Project = AddItem(New Project With {.Name = name})
            oProject.Solution = CType(Parent, Solution)
            Return oProject
        End Function
    End Class

    Public Class ProcessFolders
        Inherits StudioCollection(Of ProcessFolder)
        Public Function Add(ByVal name As String) As ProcessFolder
            Dim oOwner As ProcessFolder = CType(Parent, ProcessFolder)
            Return AddItem(New ProcessFolder(oOwner.Project) With {.Name = name})
        End Function
    End Class

    Public Class Processes
        Inherits StudioCollection(Of Process)
        Public Function Add(ByVal name As String) As Process
            Return AddItem(New Process(CType(Parent, ProcessFolder)) With {.Name = name})
        End Function
    End Class

    Public Class Activities
        Inherits StudioCollection(Of Activity)
        Public Function Add(ByVal name As String) As Activity
            Return AddItem(New Activity(CType(Parent, Process)) With {.Name = name})
        End Function
    End Class

    Public Class Events
        Inherits StudioCollection(Of [Event])
        Public Function Add(ByVal name As String) As [Event]
            Return AddItem(New [Event](CType(Parent, Activity)) With {.Name = name})
        End Function
        Public Function AddClientEvent(ByVal name As String) As [Event]
            Dim oEvent As [Event] = Add(name)
            oEvent.Type = EnumEvent.Client
            Return oEvent
        End Function
    End Class

    Public Class Escalations
        Inherits StudioCollection(Of Escalation)
        Public Function Add(ByVal name As String) As Escalation
            Return AddItem(New Escalation(CType(Parent, Activity)) With {.Name = name})
        End Function
    End Class

    Public Class Templates
        Inherits StudioCollection(Of Template)
        Public Function Add(ByVal name As String, ByVal type As String) As Template
            Return AddItem(New Template With {.Name = name, .Type = type})
        End Function
    End Class

    Public Class References
        Inherits StudioCollection(Of Reference)
        ' The folder the project keeps its referenced files in.
        Public Property ReferenceFolder As String = ""
        Public Function Add(ByVal name As String, ByVal fullName As String, ByVal gac As Boolean) As Reference
            Return AddItem(New Reference With {.Name = name, .FullName = fullName, .GlobalAssemblyCache = gac})
        End Function
    End Class

    Public Class PropertyTemplates
        Inherits StudioCollection(Of PropertyTemplate)
        Implements IPropertyTemplates
        Public Function Add(ByVal name As String) As PropertyTemplate
            Return AddItem(New PropertyTemplate With {.Name = name})
        End Function
        Private ReadOnly Property ICount As Integer Implements IPropertyTemplates.Count
            Get
                Return Count
            End Get
        End Property
        Private ReadOnly Property IItem(ByVal index As Integer) As PropertyTemplate Implements IPropertyTemplates.Item
            Get
                Return Item(index)
            End Get
        End Property
    End Class

    Public Class DataFields
        Inherits StudioCollection(Of DataField)
        Implements IDataFields
        Public Function Add(ByVal name As String) As DataField Implements IDataFields.Add
            Return AddItem(New DataField With {.Name = name})
        End Function
        Private ReadOnly Property ICount As Integer Implements IDataFields.Count
            Get
                Return Count
            End Get
        End Property
        Private ReadOnly Property IItem(ByVal index As Integer) As DataField Implements IDataFields.Item
            Get
                Return Item(index)
            End Get
        End Property
        Private Sub IRemove(ByVal index As Integer) Implements IDataFields.Remove
            Remove(index)
        End Sub
        Private Sub IRemove(ByVal name As String) Implements IDataFields.Remove
            Remove(name)
        End Sub
        Private ReadOnly Property IParent As Object Implements IDataFields.Parent
            Get
                Return Parent
            End Get
        End Property
        Private Property ITemplate As PropertyTemplate Implements IDataFields.PropertyTemplate
            Get
                Return PropertyTemplate
            End Get
            Set(ByVal Value As PropertyTemplate)
                PropertyTemplate = Value
            End Set
        End Property
    End Class

    Public Class XmlFields
        Inherits StudioCollection(Of XmlField)
        Implements IXmlFields
        Public Function Add(ByVal name As String) As XmlField
            Return AddItem(New XmlField With {.Name = name})
        End Function
        Private Sub IRemove(ByVal name As String) Implements IXmlFields.Remove
            Remove(name)
        End Sub
        Private Property ITemplate As PropertyTemplate Implements IXmlFields.PropertyTemplate
            Get
                Return PropertyTemplate
            End Get
            Set(ByVal Value As PropertyTemplate)
                PropertyTemplate = Value
            End Set
        End Property
    End Class

    Public Class ExportServers
        Inherits StudioCollection(Of ExportServer)
        Implements IExportServers
        Public Function Add(ByVal name As String) As ExportServer
            Return AddItem(New ExportServer With {.Name = name})
        End Function
        Private ReadOnly Property ICount As Integer Implements IExportServers.Count
            Get
                Return Count
            End Get
        End Property
        Private ReadOnly Property IItem(ByVal index As Integer) As ExportServer Implements IExportServers.Item
            Get
                Return Item(index)
            End Get
        End Property
        Private ReadOnly Property IItem(ByVal name As String) As ExportServer Implements IExportServers.Item
            Get
                Return Item(name)
            End Get
        End Property
    End Class

    Public Class StringTable
        Inherits StudioCollection(Of StringTableEntry)
        Implements IStringTable
        Public Function Add(ByVal name As String, ByVal value As String) As StringTableEntry
            Return AddItem(New StringTableEntry With {.Name = name, .Value = value})
        End Function
        Private ReadOnly Property IItem(ByVal name As String) As StringTableEntry Implements IStringTable.Item
            Get
                Return Item(name)
            End Get
        End Property
        Private Sub IRemove(ByVal name As String) Implements IStringTable.Remove
            Remove(name)
        End Sub
    End Class

End Namespace
