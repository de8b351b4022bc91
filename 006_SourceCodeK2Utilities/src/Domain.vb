''' <summary>
''' Holds a domain's path and name, both set once in the constructor and read-only afterwards. The
''' constructor takes the path first and the name second.
''' </summary>
Public Class Domain

    Private m_Name As String
    Private m_Path As String

    Public Sub New(ByVal lPath As String, ByVal lName As String)
        m_Name = lName
        m_Path = lPath
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return m_Name
        End Get
    End Property

    Public ReadOnly Property Path() As String
        Get
            Return m_Path
        End Get
    End Property

End Class
