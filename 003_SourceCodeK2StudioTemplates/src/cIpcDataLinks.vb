''' <summary>
''' Typed list of cIpcDataLink built on CollectionBase; the indexer casts stored items back, and Add
''' returns the new item's index.
''' </summary>
Public Class cIpcDataLinks
	Inherits CollectionBase

	Public Sub New()
		MyBase.New()
	End Sub

	Default Public Property Item(ByVal Index As Integer) As cIpcDataLink
		Get
			Return CType(MyBase.List(Index), cIpcDataLink)
		End Get
		Set(ByVal Value As cIpcDataLink)
			MyBase.List(Index) = Value
		End Set
	End Property

	Public Function Add(ByVal Item As cIpcDataLink) As Integer
		Return MyBase.List.Add(Item)
	End Function

End Class
