' Stand-in for the workflow designer studio's object model (namespace K2Studio): the studio is a host
' program that is not rebuilt here. These plain in-memory classes carry only the members the
' plug-ins call. This file: the application, the solution tree and the objects of a process.
Namespace K2Studio

    Public Class Application
        Implements IApplication
        Public Property Solution As Solution Implements IApplication.Solution
            Get
                Return m_Solution
            End Get
            Set(ByVal Value As Solution)
                m_Solution = Value
                Value.OwnerApplication = Me
            End Set
        End Property
        Private m_Solution As Solution
        Public Property PropertyTemplates As New ApplicationPropertyTemplates
        Public Property Templates As New ApplicationTemplates
    End Class

    ' The template registries by kind of object; each names the template classes of that kind.
    Public Class ApplicationTemplates
        Public Property Activity As New Templates
        Public Property [Event] As New Templates
        Public Property Process As New Templates
        Public Property Escalation As New Templates
    End Class

    ' The property-template registries, one for each of the 23 kinds of object with property pages.
    Public Class ApplicationPropertyTemplates
        Public Property Project As New PropertyTemplates
        Public Property Process As New PropertyTemplates
        Public Property Activity As New PropertyTemplates
        Public Property [Event] As New PropertyTemplates
        Public Property Line As New PropertyTemplates
        Public Property CodeModule As New PropertyTemplates
        Public Property DestinationQueue As New PropertyTemplates
        Public Property WorkingHours As New PropertyTemplates
        Public Property DataFields As New PropertyTemplates
        Public Property ExportServers As New PropertyTemplates
        Public Property References As New PropertyTemplates
        Public Property Exception As New PropertyTemplates
        Public Property StartRule As New PropertyTemplates
        Public Property PrecRule As New PropertyTemplates
        Public Property DestRule As New PropertyTemplates
        Public Property EscRule As New PropertyTemplates
        Public Property SucRule As New PropertyTemplates
        Public Property EventCodeItem As New PropertyTemplates
        Public Property LineRule As New PropertyTemplates
        Public Property XmlFields As New PropertyTemplates
        Public Property Escalation As New PropertyTemplates
        Public Property EscAction As New PropertyTemplates
        Public Property [Imports] As New PropertyTemplates
    End Class

    ' Names the page class (Type) in an assembly (AssemblyPath) and keeps the data the page saves.
    Public Class PropertyTemplate
        Inherits NamedObject
        Implements IPropertyTemplate
        Public Property Data As String = "" Implements IPropertyTemplate.Data
        Public Property AssemblyPath As String = "" Implements IPropertyTemplate.AssemblyPath
        Public Property Type As String = "" Implements IPropertyTemplate.Type
        Private Property IName As String Implements IPropertyTemplate.Name
            Get
                Return Name
            End Get
            Set(ByVal Value As String)
                Name = Value
            End Set
        End Property

        ' An object keeps its own copy of the template it is given, so its data stays its own.
        Public Shared Function CopyOf(ByVal oTemplate As PropertyTemplate) As PropertyTemplate
            If oTemplate Is Nothing Then Return New PropertyTemplate
            Return New PropertyTemplate With {.Name = oTemplate.Name, .Data = oTemplate.Data, .AssemblyPath = oTemplate.AssemblyPath, .Type = oTemplate.Type}
        End Function
    End Class

    ' Names the template class (Type) that creates and edits an object.
    Public Class Template
        Inherits NamedObject
        Public Property Type As String = ""
        Public Property Data As String = ""
    End Class

    ' What every object with property pages has.
    Public Class StudioObject
        Inherits NamedObject
        Public Property PropertyTemplate As PropertyTemplate
            Get
                Return m_Template
            End Get
            Set(ByVal Value As PropertyTemplate)
                m_Template = PropertyTemplate.CopyOf(Value)
            End Set
        End Property
        Private m_Template As New PropertyTemplate

        Public Overridable ReadOnly Property Application As Application
            Get
                Return Project.Application
            End Get
        End Property

        Public Overridable ReadOnly Property Project As Project
            Get
                Return CType(Parent, StudioObject).Project
            End Get
        End Property

        ' The studio writes the object to its project file; here it is kept in memory.
        Public Sub Save()
        End Sub

        ' A new code item of this object.
        Protected Function NewCodeItem() As CodeItem
            Return New CodeItem With {.Parent = Me}
        End Function
    End Class

    Public Class Solution
        Inherits StudioObject
        Public Sub New()
            Projects.Parent = Me
        End Sub
        Public Property OwnerApplication As Application
        Public ReadOnly Property Projects As New Projects
        Public Overrides ReadOnly Property Application As Application
            Get
                Return OwnerApplication
            End Get
        End Property
    End Class

    Public Class Project
        Inherits StudioObject
        Implements IProject
        Public Sub New()
            ProcessFolder = New ProcessFolder(Me)
            ProcessDataFields.Parent = Me
            ExportServers.Parent = Me
            References.Parent = Me
            WorkingHours.Parent = Me
            [Imports].Parent = Me
        End Sub
        Public Property Solution As Solution
        Public Property Language As EnumLanguage = EnumLanguage.VB
        Public ReadOnly Property ProcessFolder As ProcessFolder
        Public ReadOnly Property References As New References
        Public ReadOnly Property ExportServers As New ExportServers Implements IProject.ExportServers
        Public ReadOnly Property [Imports] As New [Imports]
        Public ReadOnly Property WorkingHours As New WorkingHours
        Public ReadOnly Property ProcessDataFields As New DataFields
        Public Overrides ReadOnly Property Project As Project
            Get
                Return Me
            End Get
        End Property
        Public Overrides ReadOnly Property Application As Application
            Get
                Return Solution.Application
            End Get
        End Property
    End Class

    Public Class ProcessFolder
        Inherits StudioObject
        Private ReadOnly m_Project As Project
        Public Sub New(ByVal oProject As Project)
            m_Project = oProject
            ProcessFolders.Parent = Me
            Processes.Parent = Me
        End Sub
        Public ReadOnly Property ProcessFolders As New ProcessFolders
        Public ReadOnly Property Processes As New Processes
        Public Overrides ReadOnly Property Project As Project
            Get
                Return m_Project
            End Get
        End Property
    End Class

    Public Class Process
        Inherits StudioObject
        Implements IProcess
        Public Sub New(ByVal oFolder As ProcessFolder)
            Parent = oFolder
            Activities.Parent = Me
            DataFields.Parent = Me
            XmlFields.Parent = Me
            WorkingHours.Parent = Me
            Exception = NewCodeItem()
        End Sub
        Public ReadOnly Property ProcessFolder As ProcessFolder
            Get
                Return CType(Parent, ProcessFolder)
            End Get
        End Property
        Public ReadOnly Property Activities As New Activities
        Public ReadOnly Property DataFields As New DataFields Implements IProcess.DataFields
        Public ReadOnly Property XmlFields As New XmlFields Implements IProcess.XmlFields
        Public ReadOnly Property WorkingHours As New WorkingHours
        Public ReadOnly Property Exception As CodeItem
        Public Property Template As New Template
        Private ReadOnly Property IProject As Project Implements IProcess.Project
            Get
                Return Project
            End Get
        End Property
    End Class

    Public Class Activity
        Inherits StudioObject
        Implements IActivity
        Public Sub New(ByVal oProcess As Process)
            Parent = oProcess
            DataFields.Parent = Me
            XmlFields.Parent = Me
            Events.Parent = Me
            Escalations.Parent = Me
            WorkingHours.Parent = Me
            Exception = NewCodeItem()
            StartRule = NewCodeItem()
            PrecRule = NewCodeItem()
            SucRule = NewCodeItem()
            DestRule = NewCodeItem()
        End Sub
        Public ReadOnly Property Process As Process Implements IActivity.Process
            Get
                Return CType(Parent, Process)
            End Get
        End Property
        Public ReadOnly Property DataFields As New DataFields Implements IActivity.DataFields
        Public ReadOnly Property XmlFields As New XmlFields Implements IActivity.XmlFields
        Public ReadOnly Property Events As New Events
        Public ReadOnly Property Escalations As New Escalations
        Public ReadOnly Property WorkingHours As New WorkingHours Implements IActivity.WorkingHours
        Public ReadOnly Property Exception As CodeItem Implements IActivity.Exception
        Public ReadOnly Property StartRule As CodeItem Implements IActivity.StartRule
        Public ReadOnly Property PrecRule As CodeItem Implements IActivity.PrecRule
        Public ReadOnly Property SucRule As CodeItem Implements IActivity.SucRule
        Public ReadOnly Property DestRule As CodeItem Implements IActivity.DestRule
        Private ReadOnly Property IName As String Implements IActivity.Name
            Get
                Return Name
            End Get
        End Property
        Private ReadOnly Property ITemplate As PropertyTemplate Implements IActivity.PropertyTemplate
            Get
                Return PropertyTemplate
            End Get
        End Property
    End Class

    Public Class [Event]
        Inherits StudioObject
        Implements IEvent
        Public Sub New(ByVal oActivity As Activity)
            Parent = oActivity
            CodeItem = NewCodeItem()
            Exception = NewCodeItem()
        End Sub
        Public ReadOnly Property Activity As Activity Implements IEvent.Activity
            Get
                Return CType(Parent, Activity)
            End Get
        End Property
        Public Property Type As EnumEvent = EnumEvent.Server
        Public Property Template As New Template
        Public ReadOnly Property CodeItem As CodeItem
        Public ReadOnly Property Exception As CodeItem
        Private ReadOnly Property IApplication As Application Implements IEvent.Application
            Get
                Return Application
            End Get
        End Property
    End Class

    Public Class Escalation
        Inherits StudioObject
        Public Sub New(ByVal oActivity As Activity)
            Parent = oActivity
            Rule = NewCodeItem()
            Action = NewCodeItem()
        End Sub
        Public ReadOnly Property Activity As Activity
            Get
                Return CType(Parent, Activity)
            End Get
        End Property
        Public Property Description As String = ""
        Public Property Template As New Template
        Public ReadOnly Property Rule As CodeItem
        Public ReadOnly Property Action As CodeItem
    End Class

    ' A piece of code of an object (an event's code, an escalation's rule or action, ...) with the
    ' property template of the page that writes it. Parent is the object it belongs to.
    Public Class CodeItem
        Inherits StudioObject
        Implements ICodeItem
        Public Property Code As String = ""
        Private ReadOnly Property ITemplate As PropertyTemplate Implements ICodeItem.PropertyTemplate
            Get
                Return PropertyTemplate
            End Get
        End Property

        ' The studio opens its code editor on the item; this stand-in shows the code in a plain
        ' editor window and keeps what is typed.
        Public Sub OpenCodeWindow()
            Dim oForm As New System.Windows.Forms.Form With {.Text = "Code", .Width = 640, .Height = 480}
            Dim oText As New System.Windows.Forms.TextBox With {.Multiline = True, .Dock = System.Windows.Forms.DockStyle.Fill, .ScrollBars = System.Windows.Forms.ScrollBars.Both, .Text = Code}
            oForm.Controls.Add(oText)
            oForm.ShowDialog()
            Code = oText.Text
        End Sub

        ' The studio writes the editor's text back to the item; this stand-in's editor already did.
        Public Sub SaveCodeWindow()
        End Sub
    End Class

    Public Class DataField
        Inherits NamedObject
        Implements IDataField
        Private m_Type As EnumDataType = EnumDataType.dtString
        ' The studio keeps a field's value in its type: a field given a type while it holds no
        ' value gets that type's empty value (a date field 12/30/1899, as the pages expect).
        Public Property Type As EnumDataType Implements IDataField.Type
            Get
                Return m_Type
            End Get
            Set(ByVal value As EnumDataType)
                m_Type = value
                If "".Equals(Me.Value) Then Me.Value = EmptyValue(value)
            End Set
        End Property
        Private Shared Function EmptyValue(ByVal eType As EnumDataType) As Object
            Select Case eType
                Case EnumDataType.dtBoolean : Return False
                Case EnumDataType.dtDate : Return Date.FromOADate(0)
                Case EnumDataType.dtDecimal, EnumDataType.dtDouble, EnumDataType.dtInteger, EnumDataType.dtLong : Return 0
            End Select
            Return ""
        End Function
        Public Property Value As Object = "" Implements IDataField.Value
        Public Property MetaData As String = "" Implements IDataField.MetaData
        Public Property Hidden As Boolean Implements IDataField.Hidden
        Public Property Audit As Boolean Implements IDataField.Audit
        Public Property OnDemand As Boolean Implements IDataField.OnDemand
        Private ReadOnly Property IName As String Implements IDataField.Name
            Get
                Return Name
            End Get
        End Property
    End Class

    Public Class XmlField
        Inherits NamedObject
        Implements IXmlField
        Public Property Schema As String = ""
        Public Property Xsl As String = ""
        Public Property MetaData As String = ""
        Public Property Hidden As Boolean
        Public Property Audit As Boolean
        Public Property OnDemand As Boolean
        Private ReadOnly Property IName As String Implements IXmlField.Name
            Get
                Return Name
            End Get
        End Property
    End Class

    Public Class Reference
        Inherits NamedObject
        Public Property FullName As String = ""
        Public Property GlobalAssemblyCache As Boolean
    End Class

    Public Class ExportServer
        Inherits NamedObject
        Implements IExportServer
        Public Sub New()
            StringTable.Parent = Me
        End Sub
        Public Property Server As String = ""
        Public Property WindowsAuthentication As Boolean
        Public Property ConnectionString As String = ""
        Public ReadOnly Property StringTable As New StringTable Implements IExportServer.StringTable
    End Class

    Public Class StringTableEntry
        Inherits NamedObject
        Implements IStringTableEntry
        Public Property Value As String = ""
        Private ReadOnly Property IName As String Implements IStringTableEntry.Name
            Get
                Return Name
            End Get
        End Property
    End Class

    Public Class WorkingHours
        Inherits StudioObject
        Implements IWorkingHours
        Private ReadOnly Property ITemplate As PropertyTemplate Implements IWorkingHours.PropertyTemplate
            Get
                Return PropertyTemplate
            End Get
        End Property
    End Class

    Public Class [Imports]
        Inherits StudioObject
    End Class

    Public Class Macros
        Inherits StudioObject
        Public ReadOnly Property [Imports] As New [Imports]
        Public ReadOnly Property References As New References
    End Class

    Public Class Line
        Inherits StudioObject
        Public Sub New()
            LineRule = NewCodeItem()
        End Sub
        Public ReadOnly Property LineRule As CodeItem
    End Class

    Public Class CodeModule
        Inherits StudioObject
    End Class

    Public Class DestinationQueue
        Inherits StudioObject
    End Class

    Public Class WorkflowVariable
    End Class

    Public Class Variable
    End Class

End Namespace
