' Stores named values in a keyed collection backed by DictionaryBase and keeps a separate
' ArrayList of names in the order they were added. The XML property passes the collection to
' XMLHelper to serialize it under a given root element name.
#Region " Imports "

Option Strict On
Option Explicit On

Imports System
Imports System.Xml

#End Region

Public Class PropertyCollection
	Inherits Collections.DictionaryBase

	'-------------------------------------------------------------------------------
	' Built in VB6 collection does not exist/available in .NET
	'-------------------------------------------------------------------------------
#Region "Members"

	Private m_PropertyNamesList As ArrayList

#End Region

	'-------------------------------------------------------------------------------
#Region "Property Read/Write Functions"

	Public ReadOnly Property PropertyNamesList() As ArrayList
		Get
			If m_PropertyNamesList Is Nothing Then
				m_PropertyNamesList = New ArrayList
			End If
			Return m_PropertyNamesList
		End Get
	End Property

#End Region

	''' <summary>
	''' The dictionary is written first, so a duplicate or Nothing key throws before the name is
	''' listed; names are listed only here, so a new key set through Item never appears in
	''' PropertyNamesList.
	''' </summary>
	Public Sub Add(ByVal name As String, ByVal value As Object)
		Dim added As Boolean = False
		Try
			Dictionary.Add(CType(name, Object), CType(value, Object))
			added = True
			PropertyNamesList.Add(name)
		Catch
			Try
				If added Then PropertyNamesList.Add(name)
			Catch
			End Try
			Throw
		End Try
	End Sub

	Default Public Property Item(ByVal name As String) As Object
		Get
			Return Dictionary.Item(CType(name, Object))
		End Get
		Set(ByVal value As Object)
			Dictionary.Item(CType(name, Object)) = CType(value, Object)
		End Set
	End Property

	''' <summary>
	''' index is used as a dictionary key, not a position: it finds only an entry stored under that
	''' boxed Integer, not the entry added in that place.
	''' </summary>
	Default Public Property Item(ByVal index As Integer) As Object
		Get
			Return Dictionary.Item(CType(index, Object))
		End Get
		Set(ByVal value As Object)
			Dictionary.Item(CType(index, Object)) = CType(value, Object)
		End Set
	End Property

	Public ReadOnly Property XML(ByVal psRootName As String) As String
		Get
			Dim helper As New XMLHelper
			Return helper.XMLFromPropertyCollection(psRootName, Me).OuterXml
		End Get
	End Property

End Class
