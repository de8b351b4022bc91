' Holds one data field's name, data type, metadata text, value and three flags (audit, hidden,
' data on demand) as plain read/write properties with no validation or links between them.
Imports K2Studio

Friend Class DataFieldObject
	Private mName As String = ""
	''' <summary>
	''' Has no initializer, so it starts at the zero member of EnumDataType until Type is set.
	''' </summary>
	Private mType As EnumDataType
	Private mMetaData As String = ""
	''' <summary>
	''' Untyped on purpose of the Object declaration: nothing here checks that the stored value
	''' matches Type, so callers keep the two consistent.
	''' </summary>
	Private mValue As Object
	''' <summary>
	''' All three flags start False, so a new field is visible, unaudited and loaded normally until
	''' set.
	''' </summary>
	Private mAudit As Boolean = False
	Private mHidden As Boolean = False
	Private mDataOnDemand As Boolean = False

	Public Property Name() As String
		Get
			Return mName
		End Get
		Set(ByVal Value As String)
			mName = Value
		End Set
	End Property

	Public Property Type() As EnumDataType
		Get
			Return mType
		End Get
		Set(ByVal Value As EnumDataType)
			mType = Value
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

	Public Property Value() As Object
		Get
			Return mValue
		End Get
		Set(ByVal Value As Object)
			mValue = Value
		End Set
	End Property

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
End Class
