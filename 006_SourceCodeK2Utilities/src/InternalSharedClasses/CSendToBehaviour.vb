' Holds one send-to behaviour's name and type plus its item collection. Each constructor links
' that collection back here, so its Add can reach this behaviour's tree node.
Option Compare Text
Option Explicit On
Option Strict On
Namespace InternalSharedClasses
Public Class CSendToBehaviour
    Public Name As String
    Public Type As String
    Public SendToItems As New CSentToItems
    Public Parent As CSendToBehaviours
    Public _TreeObject As System.Windows.Forms.TreeNode

    Public Sub Remove()
        Parent.Remove(Me)
    End Sub
    Public Sub New()
        SendToItems.Parent = Me
    End Sub
    Public Sub New(ByVal Name As String, ByVal Type As String)
        SendToItems.Parent = Me
        Me.Name = Name
        Me.Type = Type
    End Sub
End Class
End Namespace
