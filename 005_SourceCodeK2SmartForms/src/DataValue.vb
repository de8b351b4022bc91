''' <summary>
''' Holds a single key and string value as a plain pair; both properties read and write their
''' backing fields with no checks.
''' </summary>
Friend Class DataValue
    Private _key As String
    Property Key() As String
        Get
            Return _key
        End Get
        Set(ByVal Value As String)
            _key = Value
        End Set
    End Property

    Private _value As String
    Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal Value As String)
            _value = Value
        End Set
    End Property
End Class
