' Holds the IPC wizard's settings for one event: target server, port, process, sync mode,
' authentication, folio and code option. IPCEvent stores it in a code item's property template
' through XmlSerializer and hands it to the wizard pages and to IPCCode. The link to the studio
' event is kept out of the XML and must be set again after each load. Fields start as empty
' strings, with Synchronous and AuthIntegrated True and Version 0.
Imports System.Xml.Serialization

Public Class cIpcData
	Friend ThisDataFields As Collection
	Friend IPCDataFields As Collection

	Public Enum IPCAuthOption
		Windows = 0
		External = 1
	End Enum
	Public Enum IPCAuthType
        Intergrated = 0
        Originator = 1
		[ClearText] = 2
		[Anonymouus] = 3
		[ConnectionString] = 4
	End Enum

	<XmlIgnoreAttribute()> _
	Private m_K2Event As K2Studio.Event
	Public m_PreviousProcessName As String = ""
	Private m_ServerName As String = ""
	Private m_Port As String = ""
	Private m_Process As New SourceCode.K2Utilities.TreeNodeData
	''' <summary>
	''' Gets its process from the K2Event setter; it is not linked to the process until K2Event is
	''' assigned.
	''' </summary>
	Private m_ProcessDesignTime As New SourceCode.K2Utilities.DesignField
	Private m_Synchronous As Boolean = True
	Private m_AuthOption As IPCAuthOption
	Private m_AuthType As IPCAuthType
    Private m_User As String = ""
    Private m_Password As String = ""
    Private m_Domain As String = ""
    Private m_SecPackage As String = ""
    Private m_ConnectionString As String = ""
	Private m_CodeOption As String = ""
    ''' <summary>
    ''' 0 marks settings that DeSerialzeIpcData upgrades to AuthType-based authentication.
    ''' </summary>
    Private m_Version As Integer = 0
	''' <summary>
	''' Read only during the Version 0 upgrade to choose AuthType.
	''' </summary>
	Private m_AuthIntegrated As Boolean = True
	Private m_Folio As String = ""

	<XmlIgnoreAttribute()> _
	Public Property K2Event() As K2Studio.Event
		Get
			Return m_K2Event
		End Get
		Set(ByVal Value As K2Studio.Event)
			m_K2Event = Value
			' Value must not be Nothing, and its Activity must cast to IActivity, or this setter
			' throws.
			m_ProcessDesignTime.K2Process = CType(Value.Activity, K2Studio.IActivity).Process
		End Set
	End Property

	Public Property PreviousProcessName() As String
		Get
			Return m_PreviousProcessName
		End Get
		Set(ByVal Value As String)
			m_PreviousProcessName = Value
		End Set
	End Property

	''' <summary>
	''' Blank or "local" makes the generators emit a local server; any other value goes through the
	''' field helper.
	''' </summary>
	Public Property Server() As String
		Get
			Dim sRet As String = m_ServerName
			Return sRet
		End Get
		Set(ByVal Value As String)
			m_ServerName = Value
		End Set
	End Property

	''' <summary>
	''' Kept as text because it goes through the field helper; the C# code parses it to an integer.
	''' </summary>
	Public Property Port() As String
		Get
			Dim sRet As String = m_Port
			Return sRet
		End Get
		Set(ByVal Value As String)
			m_Port = Value
		End Set
	End Property

	''' <summary>
	''' Its Display text is what the generators pass to the field helper for K2.Process.
	''' </summary>
	Public Property Process() As SourceCode.K2Utilities.TreeNodeData
		Get
			Return m_Process
		End Get
		Set(ByVal Value As SourceCode.K2Utilities.TreeNodeData)
			m_Process = Value
		End Set
	End Property

	Public Property ProcessDesignTime() As SourceCode.K2Utilities.DesignField
		Get
			Return m_ProcessDesignTime
		End Get
		Set(ByVal Value As SourceCode.K2Utilities.DesignField)
			m_ProcessDesignTime = Value
		End Set
	End Property

	Public Property Synchronous() As Boolean
		Get
			Dim bRet As Boolean = m_Synchronous
			Return bRet
		End Get
		Set(ByVal Value As Boolean)
			m_Synchronous = Value
		End Set
	End Property

    Public Property AuthOption() As IPCAuthOption
        Get
            Return Me.m_AuthOption
        End Get
        Set(ByVal Value As IPCAuthOption)
            Me.m_AuthOption = Value
        End Set
    End Property

    Public Property AuthType() As IPCAuthType
        Get
            Return Me.m_AuthType
        End Get
        Set(ByVal Value As IPCAuthType)
            Me.m_AuthType = Value
        End Set
    End Property

	Public Property User() As String
		Get
			Dim sRet As String = m_User
			Return sRet
		End Get
		Set(ByVal Value As String)
			m_User = Value
		End Set
	End Property

	Public Property Password() As String
		Get
			Dim sRet As String = m_Password
			Return sRet
		End Get
		Set(ByVal Value As String)
			m_Password = Value
		End Set
	End Property

	Public Property Domain() As String
		Get
			Dim sRet As String = m_Domain
			Return sRet
		End Get
		Set(ByVal Value As String)
			m_Domain = Value
		End Set
	End Property

	Public Property SecPackage() As String
		Get
			Dim sRet As String = m_SecPackage
			Return sRet
		End Get
		Set(ByVal Value As String)
			m_SecPackage = Value
		End Set
	End Property

	Public Property ConnectionString() As String
		Get
			Dim sRet As String = m_ConnectionString
			Return sRet
		End Get
		Set(ByVal Value As String)
			m_ConnectionString = Value
		End Set
	End Property

	Public Property AuthIntegrated() As Boolean
		Get
			Dim bRet As Boolean = m_AuthIntegrated
			Return bRet
		End Get
		Set(ByVal Value As Boolean)
			m_AuthIntegrated = Value
		End Set
	End Property

	''' <summary>
	''' Blank or "NONE" (any case) means no BindFolio line is generated; otherwise a field display
	''' string.
	''' </summary>
	Public Property Folio() As String
		Get
			Dim sRet As String = m_Folio
			Return sRet
		End Get
		Set(ByVal Value As String)
			m_Folio = Value
		End Set
	End Property

	Public Property CodeOption() As String
		Get
			Dim sRet As String = m_CodeOption
			Return sRet
		End Get
		Set(ByVal Value As String)
			m_CodeOption = Value
		End Set
	End Property

    Public Property Version() As Integer
        Get
            Return Me.m_Version
        End Get
        Set(ByVal Value As Integer)
            Me.m_Version = Value
        End Set
    End Property

End Class
