' Holds a named destination queue that belongs to a CDestinationQueues parent and may be shown by
' a tree view node. Setting Name also updates that node's text, and the send-to behaviours
' collection is created lazily with this queue as its parent.
Namespace InternalSharedClasses
Public Class CDestinationQueue

    Public Parent As CDestinationQueues
    Public _TreeObject As System.Windows.Forms.TreeNode

    'Must make the name publicly accessible
    'If any changes are made to the name, then need to change the treeview item text.
    Private mName As String
    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal Value As String)
            mName = Value
            If _TreeObject Is Nothing = False Then
                _TreeObject.Text = Value
            End If
        End Set
    End Property

    Private mSendToBehaviours As CSendToBehaviours
    Public Property SendToBehaviours() As CSendToBehaviours
        Get
            ' On first read, this also tags any attached node with this queue; assigning through
            ' the setter sets neither the parent link nor the tag.
            If mSendToBehaviours Is Nothing Then
                mSendToBehaviours = New CSendToBehaviours
                mSendToBehaviours.Parent = Me
                If _TreeObject Is Nothing = False Then
                    _TreeObject.Tag = Me
                End If
            End If
            Return mSendToBehaviours
        End Get
        Set(ByVal value As CSendToBehaviours)
            mSendToBehaviours = value
        End Set
    End Property


    Public Sub New()

    End Sub


    Public Sub New(ByVal Name As String)
        Me.Name = Name
    End Sub

End Class
End Namespace
