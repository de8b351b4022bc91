' Plain data for a tree node naming where it sits: project, process folder and process names, its
' kind and the text shown. String values start empty and the kind starts as Other, the enum's
' first value, until Type is set.
Option Explicit On 

Public Class TreeNodeData
    Enum NodeType
        Other
        Solution
        Project
        ProcessFolder
        Process
    End Enum

    Private m_Project As String = ""
    Private m_ProcessFolder As String = ""
    Private m_Process As String = ""
    Private m_Type As NodeType
    ''' <summary>
    ''' Display is independent of the other names; nothing here derives it from them.
    ''' </summary>
    Private m_Display As String = ""

    Property Project() As String
        Get
            Return m_Project
        End Get
        Set(ByVal theProject As String)
            m_Project = theProject
        End Set
    End Property

    Public Property ProcessFolder() As String
        Get
            Return m_ProcessFolder
        End Get
        Set(ByVal theFolder As String)
            m_ProcessFolder = theFolder
        End Set
    End Property

    Property Process() As String
        Get
            Return m_Process
        End Get
        Set(ByVal theProcess As String)
            m_Process = theProcess
        End Set
    End Property

    Public Property Type() As NodeType
        Get
            Return m_Type
        End Get
        Set(ByVal theType As NodeType)
            m_Type = theType
        End Set
    End Property

    Public Property Display() As String
        Get
            Return m_Display
        End Get
        Set(ByVal theDisplay As String)
            m_Display = theDisplay
        End Set
    End Property

End Class
