''' <summary>
''' Holds one reference entry: its Name, a GAC flag and a FullName. FullName starts as an empty
''' string while Name starts as Nothing. ReferencesCollection removes entries by Name, and
''' SelectedList copies files named by it.
''' </summary>
Public Class ReferenceObject
    Private m_Name As String
    Private m_GAC As Boolean
    Private m_FullName As String = ""
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property
    ' Specifies location of file
    Public Property GAC() As Boolean
        Get
            Return m_GAC
        End Get
        Set(ByVal Value As Boolean)
            m_GAC = Value
        End Set
    End Property

    Public Property FullName() As String
        Get
            Return m_FullName
        End Get
        Set(ByVal Value As String)
            m_FullName = Value
        End Set
    End Property
End Class
