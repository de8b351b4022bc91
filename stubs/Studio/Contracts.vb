' Stand-in for the workflow designer studio's object-model interfaces (namespace K2Studio) and its
' plug-in contracts (namespace SourceCode.K2PTI): the studio is a host program that is not rebuilt
' here. Only the members the plug-ins call or declare.
Namespace K2Studio

    Public Enum EnumDataType
        dtBoolean = 1
        dtDate = 2
        dtDecimal = 3
        dtDouble = 4
        dtInteger = 5
        dtLong = 6
        dtString = 7
        dtBinary = 8
    End Enum

    Public Enum EnumLanguage
        VB = 0
        CSharp = 1
    End Enum

    Public Enum EnumEvent
        Server = 0
        Client = 1
    End Enum

    Public Interface IApplication
        Property Solution As Solution
    End Interface

    Public Interface IProject
        ReadOnly Property ExportServers As ExportServers
    End Interface

    Public Interface IProcess
        ReadOnly Property DataFields As DataFields
        ReadOnly Property XmlFields As XmlFields
        ReadOnly Property Project As Project
    End Interface

    Public Interface IActivity
        ReadOnly Property Name As String
        ReadOnly Property Process As Process
        ReadOnly Property PropertyTemplate As PropertyTemplate
        ReadOnly Property WorkingHours As WorkingHours
        ReadOnly Property DataFields As DataFields
        ReadOnly Property XmlFields As XmlFields
        ReadOnly Property Exception As CodeItem
        ReadOnly Property StartRule As CodeItem
        ReadOnly Property PrecRule As CodeItem
        ReadOnly Property SucRule As CodeItem
        ReadOnly Property DestRule As CodeItem
    End Interface

    Public Interface IEvent
        ReadOnly Property Activity As Activity
        ReadOnly Property Application As Application
    End Interface

    Public Interface ICodeItem
        ReadOnly Property PropertyTemplate As PropertyTemplate
    End Interface

    Public Interface IWorkingHours
        ReadOnly Property PropertyTemplate As PropertyTemplate
    End Interface

    Public Interface IPropertyTemplate
        Property Name As String
        Property Data As String
        Property AssemblyPath As String
        Property Type As String
    End Interface

    Public Interface IPropertyTemplates
        ReadOnly Property Count As Integer
        Default ReadOnly Property Item(ByVal index As Integer) As PropertyTemplate
    End Interface

    Public Interface IDataFields
        ReadOnly Property Count As Integer
        Default ReadOnly Property Item(ByVal index As Integer) As DataField
        Function Add(ByVal name As String) As DataField
        Sub Remove(ByVal index As Integer)
        Sub Remove(ByVal name As String)
        ReadOnly Property Parent As Object
        Property PropertyTemplate As PropertyTemplate
    End Interface

    Public Interface IDataField
        ReadOnly Property Name As String
        Property Type As EnumDataType
        Property Value As Object
        Property MetaData As String
        Property Hidden As Boolean
        Property Audit As Boolean
        Property OnDemand As Boolean
    End Interface

    Public Interface IXmlFields
        Sub Remove(ByVal name As String)
        Property PropertyTemplate As PropertyTemplate
    End Interface

    Public Interface IXmlField
        ReadOnly Property Name As String
    End Interface

    Public Interface IExportServers
        ReadOnly Property Count As Integer
        Default ReadOnly Property Item(ByVal index As Integer) As ExportServer
        Default ReadOnly Property Item(ByVal name As String) As ExportServer
    End Interface

    Public Interface IExportServer
        ReadOnly Property StringTable As StringTable
    End Interface

    Public Interface IStringTable
        Default ReadOnly Property Item(ByVal name As String) As StringTableEntry
        Sub Remove(ByVal name As String)
    End Interface

    Public Interface IStringTableEntry
        ReadOnly Property Name As String
    End Interface

End Namespace

Namespace SourceCode.K2PTI

    ' The property sheet that hosts a page.
    Public Interface IPTParent
        Sub Save()
        Sub Close()
    End Interface

    ' A template that creates and edits an event.
    Public Interface ITEvent
        Function Execute(ByVal K2Obj As K2Studio.Event) As Boolean
        Function GetIcon() As System.Drawing.Icon
    End Interface

    ' A template that creates and edits an escalation.
    Public Interface ITEscalation
        Function Execute(ByVal K2Obj As K2Studio.Escalation) As Boolean
        Function GetIcon() As System.Drawing.Icon
    End Interface

    ' A property page: the sheet initializes it with its object, shows its control, validates and saves it.
    Public Interface IPTPage(Of T)
        Function Initialize(ByVal K2Object As T, ByVal K2Parent As IPTParent) As Boolean
        Function GetControl() As System.Windows.Forms.UserControl
        Function Validate() As Boolean
        Sub Save()
    End Interface

    ' A page over a code item, refreshed with the item when it changes.
    Public Interface IPTCodePage
        Inherits IPTPage(Of K2Studio.CodeItem)
        Sub Refresh(ByVal K2CodeItem As K2Studio.CodeItem)
    End Interface

    Public Interface IPTEventItem : Inherits IPTCodePage : End Interface
    Public Interface IPTEscalationAction : Inherits IPTCodePage : End Interface
    Public Interface IPTEscalationRule : Inherits IPTCodePage : End Interface
    Public Interface IPTExceptions : Inherits IPTCodePage : End Interface
    Public Interface IPTReferences
        Inherits IPTPage(Of K2Studio.References)
        Sub Refresh(ByVal K2Ref As K2Studio.Reference)
    End Interface
    Public Interface IPTDataFields : Inherits IPTPage(Of K2Studio.DataFields) : End Interface
    Public Interface IPTXMLFields : Inherits IPTPage(Of K2Studio.XmlFields) : End Interface
    Public Interface IPTProjectGeneral : Inherits IPTPage(Of K2Studio.Project) : End Interface
    Public Interface IPTProcessGeneral : Inherits IPTPage(Of K2Studio.Process) : End Interface
    Public Interface IPTActivityGeneral : Inherits IPTPage(Of K2Studio.Activity) : End Interface
    Public Interface IPTEventGeneral : Inherits IPTPage(Of K2Studio.Event) : End Interface
    Public Interface IPTEscalation : Inherits IPTPage(Of K2Studio.Escalation) : End Interface
    Public Interface IPTLineGeneral : Inherits IPTPage(Of K2Studio.Line) : End Interface
    Public Interface IPTLineRules : Inherits IPTPage(Of K2Studio.CodeItem) : End Interface
    Public Interface IPTModuleGeneral : Inherits IPTPage(Of K2Studio.CodeModule) : End Interface
    Public Interface IPTDestQueueGeneral : Inherits IPTPage(Of K2Studio.DestinationQueue) : End Interface
    Public Interface IPTWorkingHours : Inherits IPTPage(Of K2Studio.WorkingHours) : End Interface
    Public Interface IPTExportServers : Inherits IPTPage(Of K2Studio.ExportServers) : End Interface
    Public Interface IPTImports : Inherits IPTPage(Of K2Studio.Imports) : End Interface
    Public Interface IPTStartRule : Inherits IPTPage(Of K2Studio.CodeItem) : End Interface
    Public Interface IPTPrecedingRule : Inherits IPTPage(Of K2Studio.CodeItem) : End Interface
    Public Interface IPTSucceedingRule : Inherits IPTPage(Of K2Studio.CodeItem) : End Interface
    Public Interface IPTDestinationRule : Inherits IPTPage(Of K2Studio.CodeItem) : End Interface

End Namespace
