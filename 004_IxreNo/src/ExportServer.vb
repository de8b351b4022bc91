' Holds an editable copy of one export server's name and its string table. Each entry of the given
' table becomes a StringTableEntry, with ReplaceWith starting as the entry's current value.
Option Strict On
Option Explicit On

Public Class ExportServer

    Private mName As String
    Private mStringTableEntries As New System.Collections.Hashtable

    Public Sub New(ByVal lName As String, ByVal lStringTable As K2Studio.StringTable)
        Dim x As Integer
        Name = lName

        For x = 0 To lStringTable.Count - 1
            ' Keys are lowercased names, so lookups ignore case. Two entries differing only in
            ' case make Hashtable.Add throw an ArgumentException, and construction fails.
            mStringTableEntries.Add(CType(lStringTable.Item(x), K2Studio.StringTableEntry).Name.ToLower, New StringTableEntry(CType(lStringTable.Item(x), K2Studio.StringTableEntry).Name, CType(lStringTable.Item(x), K2Studio.StringTableEntry).Value))
        Next
    End Sub

    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal Value As String)
            mName = Value
        End Set
    End Property

    Public Property StringTableEntries() As System.Collections.Hashtable
        Get
            Return mStringTableEntries
        End Get
        Set(ByVal Value As System.Collections.Hashtable)
            mStringTableEntries = Value
        End Set
    End Property
End Class
