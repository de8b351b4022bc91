' Holds one string table entry as a name and the text that replaces it, set by the constructor and
' editable through the two properties.
Option Strict On
Option Explicit On

Public Class StringTableEntry

    Private mName As String
    Private mReplaceWith As String

    Public Sub New(ByVal lName As String, ByVal lReplaceWith As String)
        Name = lName
        ReplaceWith = lReplaceWith
    End Sub

    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal Value As String)
            mName = Value
        End Set
    End Property

    Public Property ReplaceWith() As String
        Get
            Return mReplaceWith
        End Get
        Set(ByVal Value As String)
            mReplaceWith = Value
        End Set
    End Property

End Class
