Imports System
Imports System.Xml.Schema

''' <summary>
''' Property bag for one XML field. Every string starts empty rather than Nothing, and every
''' flag starts as False.
''' </summary>
Friend Class XMLFieldObject
	''' <summary>
	''' Backing fields, read and written only through the matching properties below; no other member
	''' touches them.
	''' </summary>
	Private mName As String = ""
	Private mSchema As String = ""
	Private mMetaData As String = ""
	Private mAudit As Boolean = False
	Private mHidden As Boolean = False
	Private mDataOnDemand As Boolean = False
	Private mXsl As String = ""

	Public Property Name() As String
		Get
			Return mName
		End Get
		Set(ByVal Value As String)
			' Stores Value unchecked: assigning Nothing keeps Nothing, so Name can read back as
			' Nothing even though it starts empty.
			mName = Value
		End Set
	End Property

	Public Property Schema() As String
		Get
			Return mSchema
		End Get
		Set(ByVal Value As String)
			mSchema = Value
		End Set
	End Property

	Public Property MetaData() As String
		Get
			Return mMetaData
		End Get
		Set(ByVal Value As String)
			mMetaData = Value
		End Set
	End Property

	''' <summary>
	''' Audit, Hidden and DataOnDemand are independent flags; no setter changes another field, so
	''' any mix of values is possible.
	''' </summary>
	Public Property Audit() As Boolean
		Get
			Return mAudit
		End Get
		Set(ByVal Value As Boolean)
			mAudit = Value
		End Set
	End Property

	Public Property Hidden() As Boolean
		Get
			Return mHidden
		End Get
		Set(ByVal Value As Boolean)
			mHidden = Value
		End Set
	End Property

	Public Property DataOnDemand() As Boolean
		Get
			Return mDataOnDemand
		End Get
		Set(ByVal Value As Boolean)
			mDataOnDemand = Value
		End Set
	End Property

	Public Property Xsl() As String
		Get
			Return mXsl
		End Get
		Set(ByVal Value As String)
			' As with the other string setters, whatever is assigned, including Nothing, comes
			' back unchanged from the getter.
			mXsl = Value
		End Set
	End Property
End Class
