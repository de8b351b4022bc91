' Plain data carriers with public fields. BaseItem holds the shared Name and Type, ADItem adds
' Path, and DestQItem adds nothing. The parameterless constructors leave every field as Nothing.
Namespace DraggerClasses

    Public MustInherit Class BaseItem
        Public Name As String
        Public Type As String
    End Class

    Public Class DestQItem
        Inherits BaseItem

        Public Sub New()

        End Sub

        Public Sub New(ByVal Name As String, ByVal Type As String)
            Me.Name = Name
            Me.Type = Type
        End Sub

    End Class

    Public Class ADItem
        Inherits BaseItem
        Public Path As String

        Public Sub New()

        End Sub

        Public Sub New(ByVal Name As String, ByVal Type As String, ByVal Path As String)
            Me.Name = Name
            Me.Type = Type
            Me.Path = Path
        End Sub

    End Class
    ''' <summary>
    ''' Has the same fields as DestQItem but does not inherit BaseItem, so it cannot be used where a
    ''' BaseItem is expected.
    ''' </summary>
    Public Class DestItem
        Public Name As String
        Public Type As String

        Public Sub New()

        End Sub

        Public Sub New(ByVal Name As String, ByVal Type As String)
            Me.Name = Name
            Me.Type = Type
        End Sub

    End Class

End Namespace
