' Looks up users, groups, managers and container contents in an LDAP directory through
' System.DirectoryServices, and keeps a domain table that maps LDAP paths to NetBIOS names. Paths
' are built by putting ADPath in front of a reference (FixDomainReference). When no path is given,
' the search root comes from ADServer, which is filled from the RootDSE default naming context if
' empty. Query filters come from one lazily created ExpressionBuilder that GetUser and GetGroups
' clear and refill on each call. The domain table is loaded once, on first use, from a config file
' chosen by m_K2Context, and that file may be rewritten. Results are returned as open or closed
' DirectoryEntry objects, SearchResultCollections or DataSets.
Imports System.DirectoryServices

Public Class DSHelper

	''' <summary>
	''' DefaultLDAPDomain makes the constructor fill ADServer from RootDSE at once. None leaves
	''' ADServer empty, and GetDirectoryObject or GetGroups fill it on first use.
	''' </summary>
	Public Enum DSHelperNewOptionsEnum
		None
		DefaultLDAPDomain
	End Enum

	''' <summary>
	''' Selects the config file PopulateDomainHolder reads: Studio reads K2Studio.Config, Server
	''' reads K2Server.Config.
	''' </summary>
	Public Enum K2Context
		Server = 0
		Studio = 1
	End Enum

#Region " Variables "

	''' <summary>
	''' The two-argument NetBIOS/DNS lookups set this before they touch DomainHolder. The table is
	''' cached after its first load, so only the context in force at that first load has any effect.
	''' </summary>
	Private m_K2Context As K2Context = K2Context.Server
	''' <summary>
	''' The user filter for GetUsers: objects in the person category that carry an objectSid, minus
	''' those the negated samAccountType clause matches.
	''' </summary>
	Private Const FILTER_USER As String = "(&(objectCategory=person)(objectSid=*)(!(samAccountType:1.2.840.113556.1.4.804:=3)))"

#End Region

	Sub New(Optional ByVal options As DSHelperNewOptionsEnum = DSHelperNewOptionsEnum.None)
		If options = DSHelperNewOptionsEnum.DefaultLDAPDomain Then
			Me.ADServer = Me.GetDefaultLDAPDomain
		End If
	End Sub

	''' <summary>
	''' ADServer may hold a distinguished name such as "DC=corp,DC=local" or a dotted DNS name.
	''' GetGroups converts the dotted form through GetLDAPDomain, while GetDirectoryObject only puts
	''' ADPath in front of it.
	''' </summary>
	Sub New(ByVal ADServer As String)
		Me.ADServer = ADServer
	End Sub

#Region "Properties"

	' The app setting ADPath names the directory server, e.g. "LDAP://127.0.0.1:3890/".
	Public ADPath As String = If(System.Configuration.ConfigurationManager.AppSettings("ADPath"), "LDAP://")
	''' <summary>
	''' Empty means "resolve on demand". GetDirectoryObject, GetGroups and GetDomainNamePath
	''' overwrite it with the default naming context.
	''' </summary>
	Public ADServer As String = String.Empty
	''' <summary>
	''' A non-empty user name switches GetDirectoryObject to bind with ADUsername/ADPassword and
	''' AuthenticationTypes.Secure.
	''' </summary>
	Public ADUsername As String = String.Empty
	Public ADPassword As String = String.Empty

	''' <summary>
	''' The list is assigned before PopulateDomainHolder runs. If loading throws, later accesses
	''' return that list, possibly partly filled, without loading again.
	''' </summary>
	Private ReadOnly Property DomainHolder() As Object
		Get
			If IsNothing(mDomainHolder) Then
				mDomainHolder = New ArrayList
				'Initialize all the child nodes
				PopulateDomainHolder()
				Return mDomainHolder
			Else
				Return mDomainHolder
			End If
		End Get
	End Property

	''' <summary>
	''' One builder per instance, created in LDAP mode. Each query clears its ExpressionObjects
	''' before adding its own terms, so only the last filter survives.
	''' </summary>
	Private ReadOnly Property ExpBuilder() As ExpressionBuilder
		Get
			If Me.m_ExpBuilder Is Nothing Then
				Me.m_ExpBuilder = New ExpressionBuilder(ExpressionBuilder.ExpressionBuildMethodEnum.LDAP)
			End If
			Return Me.m_ExpBuilder
		End Get
	End Property

#End Region

#Region " Get Directory Object "

	Private Function GetDirectoryObject() As DirectoryEntry
		If Me.ADUsername.Length = 0 Then
			If Me.ADServer.Length = 0 Then
				Me.ADServer = GetDefaultLDAPDomain()
			End If
			Return New DirectoryEntry(FixDomainReference(Me.ADServer))
		Else
			Return CType(GetDirectoryObject(Me.ADServer, Me.ADUsername, Me.ADPassword), DirectoryEntry)
		End If
	End Function

	''' <summary>
	''' These overloads have no return type, so they return Object, and callers cast the result with
	''' CType.
	''' </summary>
	Private Function GetDirectoryObject(ByVal psDomainReference As String)
		Return New DirectoryEntry(ADPath & psDomainReference)
	End Function

	Private Function GetDirectoryObject(ByVal psDomainReference As String, ByVal psUsername As String, ByVal psPassword As String)
		Return New DirectoryEntry(ADPath & psDomainReference, psUsername, psPassword, AuthenticationTypes.Secure)
	End Function

#End Region

#Region " CreateDataSet "

	''' <summary>
	''' UserName is unique, so adding a second row with the same user name raises a
	''' ConstraintException.
	''' </summary>
	Private Function CreateUsersDataset() As DataSet
		Dim ds As New DataSet()
		Dim dtUsers As DataTable = ds.Tables.Add("Users")
		With dtUsers
			.Columns.Add("UserName")
			.Columns("UserName").Unique = True
			.Columns.Add("DisplayName")
			.Columns.Add("EmailAddess")
			.Columns.Add("Path")
		End With
		Return ds
	End Function

	''' <summary>
	''' The primary key is Name plus Type. The same name may appear under different types, but a
	''' repeated Name/Type pair is rejected.
	''' </summary>
	Private Function CreateObjectsDataset() As DataSet
		Dim ds As New DataSet()
		Dim dtAD As DataTable = ds.Tables.Add("DomainObjects")
		Dim pKey(1) As DataColumn
		With dtAD
			.Columns.Add("Name")
			.Columns.Add("Type")
			.Columns.Add("Path")
			pKey(0) = .Columns("Name")
			pKey(1) = .Columns("Type")
			.PrimaryKey = pKey
		End With
		Return ds
	End Function

#End Region

#Region "Populate Domain Holder"

	''' <summary>
	''' Builds the domain table from the DataSource nodes of the config file. A node whose Path is
	''' empty or "DEFAULT" is resolved to the current domain and written back, and a missing
	''' NetBiosName attribute is added. With no nodes at all, a DataSources/DataSource element for
	''' the current domain is created. The file is saved only when one of these edits happened.
	''' </summary>
	Private Sub PopulateDomainHolder()
		Try
			Dim doc As New Xml.XmlDocument
			Dim xChildNode As Xml.XmlNode
			Dim xChildNodes As Xml.XmlNodeList
			Dim xAttrib As Xml.XmlAttribute
			Dim DoSave As Boolean
			Dim NetBiosName, DomainName, ConfigPath As String

			ConfigPath = ""
			DomainName = ""
			NetBiosName = ""
			DoSave = False

			ConfigPath = System.Reflection.Assembly.GetExecutingAssembly.Location.ToString
			' The last 15 characters of the assembly's full path are cut off before the config
			' file name is appended, so the config is looked up beside what remains of that path.
			ConfigPath = Left(ConfigPath, (ConfigPath.Length - 15))

			If m_K2Context = K2Context.Studio Then
				ConfigPath = ConfigPath & "K2Studio.Config"
			Else
				ConfigPath = ConfigPath & "K2Server.Config"
			End If

			doc.Load(ConfigPath)

			' Get the Nodes
			xChildNodes = doc.SelectNodes("//DataSources/DataSource")
			' A missing Path attribute makes Attributes("Path") return Nothing, and the resulting
			' exception aborts the whole load through the outer Catch.
			If Not IsNothing(xChildNodes) AndAlso xChildNodes.Count > 0 Then
				For Each xChildNode In xChildNodes

					'Retrieve the Appropriate Domain
					DomainName = xChildNode.Attributes("Path").Value.Trim()

					'Attempt to extract the NetBiosName Attribute
					Try
						' A missing attribute yields Nothing, so .Value throws. The Catch then
						' adds an empty NetBiosName attribute, so the write-back below can set it,
						' and marks the file for saving.
						NetBiosName = xChildNode.Attributes("NetBiosName").Value.Trim()
					Catch ex As Exception
						xAttrib = doc.CreateAttribute("NetBiosName")
						xChildNode.Attributes.Append(xAttrib)
						NetBiosName = ""
						DoSave = True
					End Try

					' Both arguments go ByRef, so GetDomainNamePath replaces "DEFAULT" or empty
					' with ADPath plus the default naming context and fills in the NetBIOS name.
					' Those values are then stored in the node, so the next load reads concrete
					' values.
					If (DomainName.Trim.ToUpper = "DEFAULT") Or (DomainName.Trim.Length = 0) Then
						If GetDomainNamePath(DomainName, NetBiosName) Then
							mDomainHolder.Add(New Domain(DomainName.ToUpper, NetBiosName))
							'Edit the Nodes to include the default DOmain Incase it wasn't there
							xChildNode.Attributes("NetBiosName").Value = NetBiosName.Trim
							xChildNode.Attributes("Path").Value = DomainName
							DoSave = True
						End If
					Else
						' An explicit path is only validated. A bad format or an empty NetBIOS
						' name throws and stops the whole load. The path is stored uppercased,
						' which the later lookups rely on because they compare uppercased strings.
						If GetDomainNamePath(DomainName, NetBiosName) Then
							mDomainHolder.Add(New Domain(DomainName.ToUpper, NetBiosName))
						End If
					End If

				Next
			Else
				' With no DataSource nodes, the current domain is discovered and a DataSources
				' element holding one DataSource is added under the document root.
				DomainName = ""
				If GetDomainNamePath(DomainName, NetBiosName) Then
					mDomainHolder.Add(New Domain(DomainName.ToUpper, NetBiosName))

					Dim xNewNode As Xml.XmlNode
					Dim xTopNodes As Xml.XmlNode = doc.CreateElement("DataSources")
					xNewNode = doc.CreateElement("DataSource")

					xAttrib = doc.CreateAttribute("Path")
					xAttrib.Value = DomainName.Trim
					xNewNode.Attributes.Append(xAttrib)

					xAttrib = doc.CreateAttribute("NetBiosName")
					xAttrib.Value = NetBiosName.Trim
					xNewNode.Attributes.Append(xAttrib)

					'Append to the DataSources node
					xTopNodes.AppendChild(xNewNode)

					' The new element goes under the document's root element, after any
					' declaration or comment.
					doc.DocumentElement.AppendChild(xTopNodes)
					DoSave = True
				End If
			End If

			If DoSave Then
				doc.Save(ConfigPath)
			End If

		Catch ex As Exception
			' Callers receive a plain Exception that carries only the original message.
			Throw New Exception(ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Returns True or throws; it never returns False. For an empty or "DEFAULT" path it also sets
	''' ADServer on the instance, rewrites Path to ADPath &amp; ADServer, and sets Name through
	''' NameTranslate with a trailing backslash removed, e.g. "CORP\" becomes "CORP". Other paths
	''' are checked for format and for a non-empty Name.
	''' </summary>
	Private Function GetDomainNamePath(ByRef Path As String, ByRef Name As String) As Boolean
		Try
			If (Path.Trim.Length = 0) OrElse (Path.Trim.ToUpper = "DEFAULT") Then
				ADServer = GetDefaultLDAPDomain()
				Path = Me.ADPath & Me.ADServer
				Name = GetDomainName(Path)

				If Name.EndsWith("\") Then
					Name = Name.Substring(0, (Name.Trim.Length - 1))
				End If
			Else
				If InStr(Path.ToUpper, "LDAP://") > 0 AndAlso InStr(Path.ToUpper, "DC=") > 0 Then
				Else
					Throw New Exception("The Domain Path(""" & Path & """) is not in the Correct Format: ""LDAP://dc=Domain1,dc=Domain2"", please rectify the Config file.")
				End If

				If Name.Trim.Length = 0 Then
					Throw New Exception("The NETBIOS name was not entered for the specified domain: """ & Path & """, please rectify the Config file.")
				End If
			End If
			Return True
		Catch ex As Exception
			Throw New Exception(ex.Message)
		End Try
	End Function

#End Region

#Region " Global"

	Public Function FixDomainReference(ByVal psDomainReference As String) As String
		If Left(psDomainReference, ADPath.Length).ToLower = ADPath.ToLower Then
			Return psDomainReference
		Else
			Return ADPath & psDomainReference
		End If
	End Function

	''' <summary>
	''' The result of DirectoryEntry.Exists is a Boolean turned into the string "True" or "False".
	''' Any exception during the check gives "False".
	''' </summary>
	Public Function VerifyDomainReference(ByVal psDomainReference As String) As String
		Try
			Return DirectoryEntry.Exists(FixDomainReference(psDomainReference))
		Catch
			Return False
		End Try
	End Function

	''' <summary>
	''' The reference is used as given, not passed through FixDomainReference, so it must be a full
	''' path. Users are followed through "manager" and groups/OUs through "managedBy". Any other
	''' class, or a missing attribute, falls through and returns Nothing. A returned entry is left
	''' open for the caller.
	''' </summary>
	Public Function GetManager(ByVal psDomainReference As String) As DirectoryEntry

		Dim oRoot As DirectoryEntry = New DirectoryEntry(psDomainReference)
		Dim sClass As String = oRoot.SchemaClassName.ToLower
		'Check if the Object to get the Manager from is a user
		If sClass = "user" Then
			If oRoot.Properties.Contains("manager") Then
				Dim oDir As New DirectoryEntry(FixDomainReference(oRoot.Properties("manager").Item(0).ToString))
				oRoot.Close()
				Return oDir
			End If
				'Check if the Object is a group/ou
		ElseIf (sClass = "group") OrElse (sClass = "organizationalunit") Then
			If oRoot.Properties.Contains("managedBy") Then
				Dim oDir As New DirectoryEntry(FixDomainReference(oRoot.Properties("managedBy").Item(0).ToString))
				oRoot.Close()
				Return oDir
			End If
		End If
		oRoot.Close()
	End Function

       Public Function GetContainersForManager(ByVal psDomainReference As String) As Collection
           Dim oRoot As DirectoryEntry = New DirectoryEntry(FixDomainReference(psDomainReference))
           Dim Containers As New Collection
           Dim managedObjects As String = "managedObjects"
           Dim loadProperties(0) As String
           loadProperties(0) = "managedObjects"

           ' Loads only managedObjects into the property cache, so Contains below reflects that
           ' attribute even if it was not in the entry's default property set.
           oRoot.RefreshCache(loadProperties)

           If oRoot.Properties.Contains(managedObjects) Then

               Dim coll As PropertyValueCollection
               coll = oRoot.Properties(managedObjects)
               Dim value As String
               Dim oDir As DirectoryEntry
               For Each value In coll
                   oDir = New DirectoryEntry(FixDomainReference(value))
                   Containers.Add(oDir)
                   oDir.Close()
               Next
           End If

           oRoot.Close()

           Return Containers
       End Function

	''' <summary>
	''' Returns only the first value of a multi-valued property, and an empty string when the
	''' property is absent. The SearchResult overload below follows the same rule.
	''' </summary>
	Public Function GetProperty(ByVal de As DirectoryEntry, ByVal psPropertyName As String) As String
		If de.Properties.Contains(psPropertyName) Then
			Return de.Properties(psPropertyName).Item(0)
		Else
			Return String.Empty
		End If
	End Function

	Public Function GetProperty(ByVal sr As SearchResult, ByVal psPropertyName As String) As String
		If sr.Properties.Contains(psPropertyName) Then
			Return sr.Properties(psPropertyName).Item(0)
		Else
			Return String.Empty
		End If
	End Function

	Public Function GetDomainObject(ByVal psDomainReference As String) As DirectoryEntry

		Dim DomainPath As String = psDomainReference

		If Left(DomainPath, ADPath.Length).ToLower <> ADPath.ToLower Then
			DomainPath = ADPath & DomainPath
		End If

		Return New DirectoryEntry(DomainPath)

	End Function

	Public Function GetUserName(ByVal psUserName As String) As String
		Try
			Return psUserName
		Catch ex As Exception
			Throw ex
		End Try
	End Function

	''' <summary>
	''' Three input forms: "name@domain" matches on mail; "DOMAIN\name" matches sAMAccountName on
	''' the part after the backslash and searches from that domain's root in the domain table; a
	''' plain name matches sAMAccountName under GetDirectoryObject. Every form adds
	''' objectCategory=user under one AND.
	''' </summary>
	Public Function GetUser(ByVal psUserName As String) As DirectoryEntry
		Try


			Dim oSearcher As New DirectorySearcher
			Dim oUser As DirectoryEntry
			Dim oResult As SearchResult
			Dim sDomain, sDNSName, sUsername As String

			sUsername = psUserName
			sDomain = ""
			sDNSName = ""

			'create a query Expression                        
			With Me.ExpBuilder.ExpressionObjects
				.Clear()
				.Add(New ExpressionBuilder.BoolOp(ExpressionBuilder.BoolOpEnum.boAND))
				If InStr(psUserName, "@") > 0 Then
					.Add(New ExpressionBuilder.Expression("mail", "=", psUserName))
				Else
					If psUserName.IndexOf("\") > 0 Then
						psUserName = psUserName.Substring(psUserName.IndexOf("\") + 1)
					End If
					.Add(New ExpressionBuilder.Expression("sAMAccountName", "=", psUserName))
				End If
				.Add(New ExpressionBuilder.Expression("objectCategory", "=", "user"))
			End With

			'Identify The Root if classname is specified
			If sUsername.IndexOf("\") > 0 Then
				sDomain = sUsername.Substring(0, sUsername.IndexOf("\"))
				sDNSName = Me.GetDNSNameFromNetBios(sDomain)

				' An unknown NetBIOS prefix makes the lookup return "", and that is reported as an
				' error instead of searching from the default root.
				If sDNSName.Trim.Length = 0 Then
					Throw New Exception("Could not Resolve the Domain: """ & sDomain & """,please check the K2Server.config file.")
				End If

				' The stored domain path already includes the ADPath prefix, so it is bound
				' directly.
				oSearcher.SearchRoot = New DirectoryEntry(sDNSName.Trim)
			Else
				oSearcher.SearchRoot = Me.GetDirectoryObject
			End If

			'Insert the query and sort into the DirectorySearcher objct
			oSearcher.Filter = Me.ExpBuilder.Generate()
			oSearcher.SearchScope = SearchScope.Subtree

			'Send the request and handle the multiple objects returned.
			'If more than one result is returned by oSearcher,
			'oResult is set to the first user object returned
			'The others are not returned.
			oResult = oSearcher.FindOne
			If oResult IsNot Nothing Then
				' The returned entry is bound from the result path without ADUsername/ADPassword.
				oUser = New DirectoryEntry(oResult.Path)
				Return CType(oUser, DirectoryEntry)
			Else
				Return Nothing
			End If
		Catch ex As Exception
			Throw ex
		End Try
	End Function

	''' <summary>
	''' Uses ADServer as a distinguished name if it contains "DC="; otherwise converts it, e.g.
	''' "corp.local" becomes "DC=corp,DC=local".
	''' </summary>
	Public Function GetGroups() As DataSet
		If Me.ADServer.Length = 0 Then
			Me.ADServer = GetDefaultLDAPDomain()
		End If
		If InStr(Me.ADServer.ToUpper, "DC=") > 0 Then
			Return GetGroups(Me.ADServer, DirectoryServices.SearchScope.Subtree)
		End If
		Return GetGroups(GetLDAPDomain.ToString, DirectoryServices.SearchScope.Subtree)
	End Function

	Public Function GetGroups(ByVal psDomainReference As String) As DataSet
		Return GetGroups(psDomainReference, SearchScope.Subtree)
	End Function

	''' <summary>
	''' Fills a one-column "Groups" table with each match's cn; no matches give an empty table. The
	''' search results and the searcher are disposed before returning.
	''' </summary>
	Public Function GetGroups(ByVal psDomainReference As String, ByVal pSearchScope As SearchScope) As DataSet

		Dim oSearcher As New DirectorySearcher
		Dim ds As New DataSet
		'create query
		oSearcher.SearchRoot = New DirectoryEntry(FixDomainReference(psDomainReference))
		With Me.ExpBuilder
			.ExpressionObjects.Clear()
			.ExpressionObjects.Add(New ExpressionBuilder.Expression("objectCategory", "=", "group"))
		End With

		oSearcher.Filter = Me.ExpBuilder.Generate
		oSearcher.SearchScope = pSearchScope

		'Send the request and get the data
		Dim src As SearchResultCollection = oSearcher.FindAll
		Dim dt As DataTable = ds.Tables.Add("Groups")
		Dim sr As SearchResult
		dt.Columns.Add("GroupName")
		If src.Count > 0 Then
			For Each sr In src
				Dim dr As DataRow
				dr = dt.NewRow
				dr("GroupName") = Me.GetProperty(sr, "cn")
				dt.Rows.Add(dr)
			Next
		End If
		src.Dispose()
		oSearcher.Dispose()
		Return ds
	End Function

	Public Function FindGroup(ByVal psGroupName As String) As DirectoryEntry
		Dim oSearcher As New DirectorySearcher
		Dim oResult As SearchResult
		Dim oGroup As DirectoryEntry

		'create query
		oSearcher.SearchRoot = Me.GetDirectoryObject
		' The name is escaped so characters such as '(' or '*' in a group name match literally
		' instead of changing the filter.
		oSearcher.Filter = "(&(cn=" & EscapeFilterValue(psGroupName) & ")(objectCategory=group))"
		oSearcher.SearchScope = SearchScope.Subtree

		'Send the request and handle the multiple objects returned.
		'If more than one result is returned by oSearcher,
		'oResult is set to the first user object returned

		Try
			' FindOne returns Nothing when nothing matches, and the function then returns
			' Nothing. Bind and search errors are passed on to the caller.
			oResult = oSearcher.FindOne
			If oResult Is Nothing Then
				Return Nothing
			End If
			oGroup = New DirectoryEntry(oResult.Path)
			Return oGroup
		Catch ex As Exception
			Throw
		End Try
	End Function

	''' <summary>
	''' The backslash is replaced first, so backslashes introduced by the later replacements are not
	''' escaped again. Example: "a(b)*" becomes "a\28b\29\2a". Nothing is returned as Nothing.
	''' </summary>
	Private Function EscapeFilterValue(ByVal psValue As String) As String
		If psValue Is Nothing Then
			Return psValue
		End If
		Return psValue.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
	End Function

	Public Function GetUsersForGroup(ByVal psDomainReference As String) As Collection
		Return Me.GetUsersForGroup(psDomainReference, DirectoryServices.SearchScope.Subtree)
	End Function

	''' <summary>
	''' Expands group membership to users. Subtree recurses into nested groups; any other scope
	''' keeps only direct user members. m_GroupPath holds the uppercased paths of groups on the
	''' current call chain, so a group reached again inside itself yields an empty collection. The
	''' Finally removes the key, so the same group reached through separate branches is expanded
	''' again and its users can appear more than once.
	''' </summary>
	Public Function GetUsersForGroup(ByVal psDomainReference As String, ByVal pSearchScope As DirectoryServices.SearchScope) As Collection
		Dim retVal As New Collection()
		Dim sGroupKey As String = psDomainReference.ToUpper
		If m_GroupPath.Contains(sGroupKey) Then
			Return retVal
		End If
		m_GroupPath.Add(sGroupKey)
		Try
			Dim oGroup As New DirectoryEntry(psDomainReference)
			Dim oProperties As System.DirectoryServices.PropertyCollection = oGroup.Properties
			' A group with no member attribute gives an empty PropertyValueCollection, so the
			' count is 0 and the loop is skipped.
			Dim l_Members As Integer = CType(oProperties("member"), System.Collections.CollectionBase).Count
			Dim l_MembersIndex As Integer

			For l_MembersIndex = 0 To l_Members - 1
				' Member values are distinguished names, so ADPath is put in front of each one to
				' bind it.
				Dim oDirectoryEntry As New DirectoryEntry(Me.ADPath & oProperties("member")(l_MembersIndex).ToString)
				oDirectoryEntry.RefreshCache()
				If oDirectoryEntry.SchemaClassName.ToLower = "user" Then
					retVal.Add(oDirectoryEntry)
				ElseIf oDirectoryEntry.SchemaClassName.ToLower = "group" AndAlso pSearchScope = DirectoryServices.SearchScope.Subtree Then
					' The one-argument overload always recurses with Subtree scope.
					Dim col As Collection = Me.GetUsersForGroup(oDirectoryEntry.Path)
					For Each oDirectoryEntry In col
						retVal.Add(oDirectoryEntry)
					Next
				End If
				oDirectoryEntry.Close()

			Next

			oGroup.Close()

			Return retVal
		Catch ex As Exception
			Throw ex
		Finally
			m_GroupPath.Remove(sGroupKey)
		End Try
	End Function

	''' <summary>
	''' Returns direct members of every class, without recursing into nested groups. Each entry is
	''' refreshed and then closed before it is returned.
	''' </summary>
	Public Function GetMembersForGroup(ByVal psDomainReference As String) As Collection
		Dim retVal As New Collection()
		Try
			Dim oGroup As New DirectoryEntry(psDomainReference)
			Dim oProperties As System.DirectoryServices.PropertyCollection = oGroup.Properties
			Dim l_Members As Integer = CType(oProperties("member"), System.Collections.CollectionBase).Count
			Dim l_MembersIndex As Integer

			For l_MembersIndex = 0 To l_Members - 1
				Dim oDirectoryEntry As New DirectoryEntry(Me.ADPath & oProperties("member")(l_MembersIndex).ToString)
				' Class and properties are read while the entry is bound, so they stay readable after Close.
				Dim sSchemaClassName As String = oDirectoryEntry.SchemaClassName
				oDirectoryEntry.RefreshCache()
				retVal.Add(oDirectoryEntry)
				oDirectoryEntry.Close()
			Next
			oGroup.Close()

			Return retVal
		Catch ex As Exception
			Throw ex
		End Try
	End Function

	''' <summary>
	''' Searches the subtree. The returned SearchResultCollection carries only the four loaded
	''' properties and belongs to the caller, who should dispose it.
	''' </summary>
	Public Function GetUsers(ByVal psDomainReference As String) As DirectoryServices.SearchResultCollection
		Return Me.GetUsers(Me.FixDomainReference(psDomainReference), SearchScope.Subtree)
	End Function

	Public Function GetUsers(ByVal psDomainReference As String, ByVal pSearchScope As SearchScope) As DirectoryServices.SearchResultCollection
		Try
			Dim oRootDirectoryEntry As New DirectoryEntry(Me.FixDomainReference(psDomainReference))
			If oRootDirectoryEntry.SchemaClassName.ToLower = "group" Then

			End If
			Dim oSearcher As New DirectorySearcher(oRootDirectoryEntry)
			oSearcher.PropertiesToLoad.Add("samAccountName")
			oSearcher.PropertiesToLoad.Add("mail")
			oSearcher.PropertiesToLoad.Add("description")
			oSearcher.PropertiesToLoad.Add("distinguishedName")
			oSearcher.SearchScope = pSearchScope
			oSearcher.Filter = FILTER_USER
			Dim src As SearchResultCollection = oSearcher.FindAll
			Return src
		Catch ex As Exception
			Throw ex
		End Try
	End Function

	''' <summary>
	''' OneLevel with no filter lists only the immediate children of the container.
	''' </summary>
	Public Function GetDomainObjects(ByVal psDomainReference As String) As Collection
		Return Me.GetDomainObjects(psDomainReference, SearchScope.OneLevel, "")
	End Function

	''' <summary>
	''' A group returns its direct members. Any other container returns the entries found by
	''' GetDomainObjectsRAW, ordered as OUs first, then groups, then everything else, each group
	''' kept in search order. Exceptions in either branch are caught and ignored; since retVal is
	''' filled only after the loop, an error there returns an empty collection.
	''' </summary>
	Public Function GetDomainObjects(ByVal psDomainReference As String, ByVal pSearchScope As SearchScope, Optional ByVal psFilter As String = "") As Collection
		Dim oEntry As New DirectoryEntry(Me.FixDomainReference(psDomainReference))
		Dim retVal As New Collection()
		If oEntry.SchemaClassName.ToLower = "group" Then
			Try
				retVal = Me.GetMembersForGroup(oEntry.Path)
			Catch ex As Exception

			End Try
		Else
			Try
				Dim oOrganizationalUnits As ArrayList
				Dim oGroups As ArrayList
				Dim oOthers As ArrayList
				Dim oItem As Object
				oOrganizationalUnits = New ArrayList
				oGroups = New ArrayList
				oOthers = New ArrayList

				Dim sr As SearchResult
				Dim src As SearchResultCollection = Me.GetDomainObjectsRAW(psDomainReference, pSearchScope, psFilter)

				For Each sr In src
					Dim oDirectoryEntry As New DirectoryEntry(sr.Path)
					If oDirectoryEntry.SchemaClassName.ToLower = "organizationalUnit".ToLower Then
						oOrganizationalUnits.Add(oDirectoryEntry)
					ElseIf oDirectoryEntry.SchemaClassName.ToLower = "group".ToLower Then
						oGroups.Add(oDirectoryEntry)
					Else
						oOthers.Add(oDirectoryEntry)
					End If
					' Each entry is closed before it is returned, with its properties loaded
					' while it is bound, so callers can still read them.
					oDirectoryEntry.RefreshCache()
					oDirectoryEntry.Close()
				Next
				src.Dispose()

				For Each oItem In oOrganizationalUnits
					retVal.Add(oItem, Nothing, Nothing, Nothing)
				Next

				For Each oItem In oGroups
					retVal.Add(oItem, Nothing, Nothing, Nothing)
				Next

				For Each oItem In oOthers
					retVal.Add(oItem, Nothing, Nothing, Nothing)
				Next
			Catch ex As Exception

			End Try
		End If
		oEntry.Close()
		Return retVal
	End Function

	Public Function GetDomainObjectsRAW(ByVal psDomainReference As String, ByVal pSearchScope As SearchScope, Optional ByVal psFilter As String = "") As DirectoryServices.SearchResultCollection

		Dim oEntry As New DirectoryEntry(Me.FixDomainReference(psDomainReference))
		Dim oSearcher As New DirectorySearcher(oEntry)
		oSearcher.SearchScope = pSearchScope
		' An empty filter leaves the DirectorySearcher default, which matches every object in
		' scope.
		If psFilter.Length > 0 Then
			oSearcher.Filter = psFilter
		End If
		Dim src As SearchResultCollection = oSearcher.FindAll
		oEntry.Close()
		Return src

	End Function

	''' <summary>
	''' Splits ADServer on dots, e.g. "corp.example.local" becomes "DC=corp,DC=example,DC=local". An
	''' empty ADServer gives "DC=".
	''' </summary>
	Public Function GetLDAPDomain() As String
		'This function takes the server's DNS name and converts it to an LDAP search path
		'Us it to retrieve the domain name (e.g. DC=Domain1,DC=Domain2)

		'Used to create the LDAP domain.
		Dim lDAPDomain As System.Text.StringBuilder = New System.Text.StringBuilder
		Dim x As Integer

		'Used to create the LDAP domain.
		Dim lDAPArray As String() = ADServer.Split(".")

		'Go through each element in the lDAPArray
		For x = 0 To lDAPArray.GetUpperBound(0)

			'DC = Domain Component
			'Add the DC to the lDAPDomai
			lDAPDomain.Append("DC=" & lDAPArray(x))

			If x < lDAPArray.GetUpperBound(0) Then

				'The end of the LDAP domain must not have a comma.
				lDAPDomain.Append(",")

			End If
		Next

		Return lDAPDomain.ToString
	End Function

	''' <summary>
	''' Reads defaultNamingContext from RootDSE and returns it without a scheme prefix, e.g.
	''' "DC=corp,DC=local". This is why callers put ADPath in front of it.
	''' </summary>
	Public Function GetDefaultLDAPDomain() As String
		'Us it to retrieve the domain name (e.g. DC=Domain1,DC=Domain2)
		Dim available As String = String.Empty
		'Create the LDAP path.
		Dim serverPath As New DirectoryEntry("LDAP://RootDSE")

		'The defaultNamingContext points to the current user's domain.
		Try
			available = serverPath.Properties("defaultNamingContext").Item(0).ToString
		Catch ex As Exception
			Throw ex
		End Try

		'Close the direcotry.
		serverPath.Close()
		serverPath = Nothing
		Return available
	End Function

	''' <summary>
	''' Turns GetNetBiosName's empty-string failure into an exception whose message tells the user
	''' to add the domain to the config file.
	''' </summary>
	Public Function GetDomainName(ByVal LDAPPath As String) As String
		'Given an LDAP path, use the NameTranslate object to find the 
		' domain name and return it
		Try
			Dim domain As String = ""

			domain = GetNetBiosName(LDAPPath)
			If domain.Trim.Length = 0 Then
				Throw New Exception("The Domain with LDAPPath: """ & LDAPPath.Trim & """" & ", could not be resolved." & vbNewLine & "Please add this entry into the Config file.")
			End If

			Return domain
		Catch ex As Exception
			Throw New Exception(ex.Message)
		End Try
	End Function

	''' <summary>
	''' Binds through COM GetObject to the DC-only path and returns the object's dc value with a
	''' backslash appended. A failure is rethrown as a plain Exception with the same message.
	''' </summary>
	Private Function GetDNSName(ByVal LDAPPath As String) As String

		'Given an LDAP path, find the DNS name of the domain and return it

		Try
			'Used to create the LDAPString
			Dim LDAPString As Object = "LDAP://" & GetDCName(LDAPPath)
			'This is used to return the name to the calling function.
			Dim domain As Object
			domain = GetObject(LDAPString)

			If Not IsNothing(domain) Then
				Return CStr(domain.dc & "\")
			Else
				Throw New Exception("Could not Resolve the Domain DNS name with the LDAP path")
			End If
		Catch ex As Exception
			Throw New Exception(ex.Message)
		End Try

	End Function

	''' <summary>
	''' Uses the NameTranslate COM object to translate the DC-only form of the path into a
	''' NetBIOS-style name. Any failure, including COM creation, returns "". The result may end in a
	''' backslash, which GetDomainNamePath removes.
	''' </summary>
	Private Function GetNetBiosName(ByVal LDAPPath As String) As String

		Try
			Dim LDAPString As String = GetDCName(LDAPPath)

			'Create a NameTranslate object.
			Dim objNT As Object = CreateObject("NameTranslate")

			'Used to provide the calling function with the NetBios Name
			Dim domain As Object

			Threading.Thread.Sleep(0)
			System.Windows.Forms.Application.DoEvents()      'need to roll the message pump

			'Set the target value.
			Dim objInit As Object = LDAPString

			objNT.Init(3, objInit)

			'Set the requested value.
			objNT.Set(1, objInit)

			'Stores the requested value.
			domain = objNT.Get(3)

			'Return the domain name.
			If Not IsNothing(domain) Then
				Return CType(domain, String)
			End If

			Return ""

		Catch
			Return ""
		End Try

	End Function

	Public Function GetDCName(ByVal LDAPString As String) As String
		Dim temp, obj As Array
		Dim count As Integer
		Dim DCString As String = ""

		Try

			If InStr(LDAPString.ToUpper, "LDAP://") > 0 Then
				LDAPString = LDAPString.ToUpper.Substring(7)
			End If

			If InStr(LDAPString.ToUpper, "DC=") <> 0 Then
				LDAPString = LDAPString.ToUpper.Substring(LDAPString.ToUpper.IndexOf("DC"))
			End If

			temp = LDAPString.Split(",")

			For count = 0 To temp.GetUpperBound(0)
				obj = temp(count).ToString.Split("=")

				If obj(0).ToString.ToUpper = "DC" Then
					DCString = DCString & "DC=" & obj(1).ToString & ","
				End If
			Next

			' Get rid of last comma
			If DCString.EndsWith(",") Then
				DCString = DCString.Substring(0, DCString.Length - 1)
			End If

			Return DCString

		Catch ex As Exception
			Throw New Exception(ex.Message)
		End Try
	End Function

	Public Function GetNetBiosNameFromDNS(ByVal LDAPPath As String) As String
		Return Me.GetNetBiosNameFromDNS(LDAPPath, K2Context.Server)
	End Function

	''' <summary>
	''' Turns the path into ADPath plus its DC components and matches it without regard to case
	''' against the stored domain paths. A configured domain therefore matches only if its Path is
	''' ADPath followed by DC components alone. Returns the NetBIOS name with a backslash appended,
	''' e.g. "CORP\", or "" if nothing matches.
	''' </summary>
	Public Function GetNetBiosNameFromDNS(ByVal LDAPPath As String, ByVal K2Context As K2Context) As String
		Try
			m_K2Context = K2Context

			' Remove elemnts from the path that we don't need.
			LDAPPath = Me.GetDCName(LDAPPath)
			LDAPPath = Me.ADPath & LDAPPath

			Dim oDomain As Domain
			For Each oDomain In Me.DomainHolder
				If oDomain.Path.Trim.ToUpper = LDAPPath.ToUpper.Trim Then
					Return oDomain.Name & "\"
				End If
			Next
			Return ""
		Catch ex As Exception
			Throw New Exception(ex.Message)
		End Try
	End Function

	Public Function GetDNSNameFromNetBios(ByVal NetBiosName As String) As String
		Return Me.GetDNSNameFromNetBios(NetBiosName, K2Context.Server)
	End Function

	Public Function GetDNSNameFromNetBios(ByVal NetBiosName As String, ByVal K2Context As K2Context) As String
		Try
			m_K2Context = K2Context
			Dim oDomain As Domain
			For Each oDomain In Me.DomainHolder
				If oDomain.Name.Trim.ToUpper = NetBiosName.ToUpper.Trim Then
					Return oDomain.Path
				End If
			Next
			Return ""
		Catch ex As Exception
			Throw New Exception(ex.Message)
		End Try
	End Function

	''' <summary>
	''' Holds Domain objects. It stays Nothing until the first access to DomainHolder, which loads
	''' it.
	''' </summary>
	Private mDomainHolder As ArrayList
	Private m_ExpBuilder As ExpressionBuilder
	''' <summary>
	''' Holds the uppercased paths of groups being expanded by GetUsersForGroup; each entry is
	''' removed again when that call returns.
	''' </summary>
	Private m_GroupPath As New ArrayList

#End Region

End Class
