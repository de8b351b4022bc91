' Holds one destination: its name, rules text and send-to behaviours, linked both to its owning
' CDestinations and to a tree node. Renaming checks the other entries in Parent for a clash, then
' copies the new text onto the tree node.
Option Compare Text
Option Explicit On
Option Strict On
Namespace InternalSharedClasses
Public Class CDestination
    Const NEW_NAME As String = "New Destination"
    Private m_Name As String = ""
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal strNewName As String)
            ' Option Compare Text makes this test case-insensitive, so "dest" clashes with "Dest".
            ' With no Parent, as inside the constructor, no check is made.
            If Not Me.Parent Is Nothing Then
                For Each DestinationObject As CDestination In Me.Parent
                    If DestinationObject.Name = strNewName Then
                        Throw New Exception("Name already in use.")
                    End If
                Next
            End If
            If Not _TreeObject Is Nothing Then
                _TreeObject.Text = strNewName
            End If
            m_Name = strNewName
        End Set
    End Property
    Public RulesXML As String = ""
    Public RulesCODE As String = ""
    Public SendToBehaviours As New CSendToBehaviours
    Public Parent As CDestinations
    Public _TreeObject As System.Windows.Forms.TreeNode

    Public Sub Remove()
        Parent.Remove(Me)
    End Sub

    Public Sub New()
        ' Links the behaviours collection back to this destination, so its Add can reach this
        ' _TreeObject.
        SendToBehaviours.Parent = Me
        m_Name = "New Destination1"
    End Sub
    Public Sub New(ByVal Name As String, Optional ByVal RulesXML As String = "", Optional ByVal RulesCODE As String = "")
        SendToBehaviours.Parent = Me
        Me.Name = Name
        Me.RulesXML = RulesXML
        Me.RulesCODE = RulesCODE
    End Sub
End Class
End Namespace
