''' <summary>
''' One mapping between a process-side field display and an IPC-side field display, with a direction
''' that defaults to In. IPCCode parses both strings and writes one BindField call per instance, and
''' IPCEvent stores a list of them as XML.
''' </summary>
Public Class cIpcDataLink
	Private m_ProcessData As String = ""
	Private m_IPCData As String = ""
	Private m_Direction As DataDirection = DataDirection.In

	Public Enum DataDirection
		[In] = 0
		Out = 1
		InOut = 2
	End Enum

	Public Enum DataType
        [ProcData] = 0
        [ProcXml] = 1
        [ActData] = 2
        [ActXml] = 3
	End Enum

	Public Property ProcessData() As String
		Get
			Return m_ProcessData
		End Get
		Set(ByVal Value As String)
			m_ProcessData = Value
		End Set
	End Property

	Public Property IPCData() As String
		Get
			Return m_IPCData
		End Get
		Set(ByVal Value As String)
			m_IPCData = Value
		End Set
	End Property

	Public Property Direction() As DataDirection
		Get
			Return m_Direction
		End Get
		Set(ByVal Value As DataDirection)
			m_Direction = Value
		End Set
	End Property

End Class
