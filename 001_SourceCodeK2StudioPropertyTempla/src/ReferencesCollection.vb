''' <summary>
''' Keeps ReferenceObject entries in an ArrayList and exposes enumeration, an index property that
''' casts each item back, and a count. Add appends without checking for duplicates. Remove builds a
''' new list holding only items whose trimmed, lowercase Name differs from the given one, so every
''' match goes and a name with no match leaves the contents unchanged.
''' </summary>
Public Class ReferencesCollection
    Implements System.Collections.IEnumerable
    Friend m_Items As New ArrayList

    Public Function GetEnumerator() As System.Collections.IEnumerator _
       Implements System.Collections.IEnumerable.GetEnumerator
        Return m_Items.GetEnumerator()
    End Function

    Default Public ReadOnly Property Item(ByVal index As Integer) As ReferenceObject
        Get
            Return CType(m_Items.Item(index), ReferenceObject)
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return m_Items.Count
        End Get
    End Property

    Public Function Add(ByVal oReference As ReferenceObject)
        m_Items.Add(oReference)
    End Function
    Public Function Remove(ByVal strName As String)
        Dim i As Integer
        Dim oArrayList As New ArrayList
        For i = 0 To m_Items.Count - 1
            If m_Items(i).Name.trim.tolower <> strName.Trim.ToLower Then
                oArrayList.Add(m_Items(i))
            End If
        Next
        m_Items = oArrayList
        oArrayList = Nothing
    End Function
End Class
