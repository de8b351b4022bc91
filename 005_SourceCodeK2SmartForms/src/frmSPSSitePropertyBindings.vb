' Lets the user bind a value either to a K2 process or activity field or to a SharePoint site or
' folder path, and hands the choice back as one string. On load it builds tvData from the running
' K2 Studio solution named by ParentPage. It then builds tvLibrary from the portal sites that the
' K2Spslist web service on SharePointServer returns. Last, it parses the incoming Value to
' preselect a node. Node Tags carry the meaning: dotted kinds such as "Process.Data" in tvData,
' and "KIND|path" in tvLibrary. BuildReturnData turns the selected node back into a Value. Callers
' must set ParentPage, SharePointServer, hasFolio and Value before the form loads, because the
' Load handler reads all four.
Imports System.Xml

''' <summary>
''' Used as a modal dialog. OK or a double-click on a valid node sets Value and closes with
''' DialogResult.OK. Cancel closes without touching Value.
''' </summary>
Public Class frmSPSSitePropertyBindings
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

	''' <summary>
	''' bInitialized is False while InitializeComponent runs and the icons are added, and becomes
	''' True only once the image list is complete.
	''' </summary>
	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
        bInitialized = False
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
		With Me.imlData.Images
            ' The order of these adds fixes the ImageIndex values used below: 0 data field, 1
            ' process, 2 activity, 4 XML field, 5 Folio, 6 SharePoint folder, 7 server root, 8
            ' site. The Icon(Type, String) constructor reads each icon as an embedded resource
            ' scoped to this form's namespace.
            .Add(New System.Drawing.Icon(Me.GetType, "data.ico"))
			.Add(New System.Drawing.Icon(Me.GetType, "process.ico"))
            .Add(New System.Drawing.Icon(Me.GetType, "activity3.ico"))
            .Add(New System.Drawing.Icon(Me.GetType, "k2logo.ico"))
            .Add(New System.Drawing.Icon(Me.GetType, "xml field.ico"))
            .Add(New System.Drawing.Icon(Me.GetType, "folio.ico"))
            .Add(New System.Drawing.Icon(Me.GetType, "spsfolder.ico"))
            .Add(New System.Drawing.Icon(Me.GetType, "spsroot.ico"))
            .Add(New System.Drawing.Icon(Me.GetType, "spssite.ico"))
		End With
        bInitialized = True
	End Sub

#End Region

#Region " Variables "

    ''' <summary>
    ''' Binding string, both as input and as result. Bound fields look like "ProcData: Name",
    ''' "ProcXML: Name", "ActData: Name", "ActXML: Name" or "Proc: Folio". Anything without one of
    ''' those prefixes is read as a SharePoint path such as "sites/hr".
    ''' </summary>
    Private _value As String
    Private _page As K2SmartForm
	''' <summary>
	''' Defaults to True, so the Folio node is added under the process unless the caller turns it
	''' off.
	''' </summary>
	Private _hasFolio As Boolean = True
	''' <summary>
	''' Always holds the normalized form written by the SharePointServer setter: empty, or scheme
	''' plus host and path ending in "/".
	''' </summary>
	Private _spsserver As String
    ''' <summary>
    ''' Set by LoadServerSites: True after a load that reached the end, False after its outer catch.
    ''' </summary>
    Private bNodesLoaded As Boolean
    Private bInitialized As Boolean = False
#End Region

#Region " Properties "
    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal Value As String)
            _value = Value
        End Set
    End Property

    Public Property hasFolio() As Boolean
        Get
            Return _hasFolio
        End Get
        Set(ByVal Value As Boolean)
            _hasFolio = Value
        End Set
    End Property

	''' <summary>
	''' Source of the Solution, Project, Process and Activity names that LoadDataFields and the
	''' add-field menus use to find K2 Studio objects. It must be set before the form loads.
	''' </summary>
	Public Property ParentPage() As K2SmartForm
		Get
			Return _page
		End Get
		Set(ByVal Value As K2SmartForm)
			_page = Value
		End Set
	End Property

	Public Property SharePointServer() As String
		Get
			Dim sTemp As String
			Dim sScheme As String = "http://"
			sTemp = _spsserver
			If Trim(sTemp) <> "" Then
				If sTemp.ToLower.StartsWith("https://") Then sScheme = "https://"
				sTemp = Replace(sTemp, "https://", "", Compare:=CompareMethod.Text)
				sTemp = Replace(sTemp, "http://", "", Compare:=CompareMethod.Text)
				' The slash is appended before doubles are collapsed, so "server/" and "server"
				' both end up as "server/". Callers rely on that trailing slash when they append
				' "_vti_bin/...".
				sTemp = sTemp & "/"
				sTemp = Replace(sTemp, "//", "/")
				sTemp = sScheme & sTemp
			End If
			Return sTemp
		End Get
		Set(ByVal Value As String)
			Dim sTemp As String
			Dim sScheme As String = "http://"
			sTemp = Value
			If Trim(sTemp) <> "" Then
				If sTemp.ToLower.StartsWith("https://") Then sScheme = "https://"
				sTemp = Replace(sTemp, "https://", "", Compare:=CompareMethod.Text)
				sTemp = Replace(sTemp, "http://", "", Compare:=CompareMethod.Text)
				sTemp = sTemp & "/"
				sTemp = Replace(sTemp, "//", "/")
				sTemp = sScheme & sTemp
			End If
			_spsserver = sTemp
		End Set
	End Property
#End Region

#Region " Methods "
    ''' <summary>
    ''' Parses Value and selects the matching node in tvData or tvLibrary, checking the matching
    ''' radio button. It depends on both trees having been filled first.
    ''' </summary>
    Private Sub LoadProperties()
        Dim sLongDisplay As String = Value
        Dim sDisplay As String
        Dim sProperty As String
        Dim tNode As TreeNode
        Dim sNode As TreeNode
		Dim tNode2 As TreeNode
        Dim sNode2 As TreeNode

        Try
            ' If Value is Nothing, Split throws and the prefix becomes "", which falls through to
            ' the library branch below.
            sDisplay = sLongDisplay.Split(":"c)(0)
        Catch
            sDisplay = ""
        End Try

        Try
            ' InStr returns 0 when there is no colon, so Mid then starts at 1 and yields the whole
            ' string. For example, "ActXML: Order" gives "Order" after Trim, and "sites/hr" gives
            ' "sites/hr".
            sProperty = Mid(sLongDisplay, InStr(sLongDisplay, ":") + 1).Trim
        Catch
            sProperty = ""
        End Try

        ' Prefix and field names are both compared case-insensitively, so "procdata:amount"
        ' matches the same node as "ProcData: Amount".
        Select Case sDisplay.ToUpper
            Case "PROCDATA"
                ' Process nodes are roots of tvData, with the "Data Fields" container directly
                ' beneath them. Each Exit For leaves only its own loop, so the later Exit Fors
                ' stop the outer loops at the first container found, whether or not a field
                ' matched.
                For Each tNode In Me.tvData.Nodes
                    If tNode.Tag = "Process" Then
                        For Each sNode In tNode.Nodes
                            If sNode.Tag = "Process.DataFields" Then
                                For Each tNode2 In sNode.Nodes
                                    If tNode2.Text.ToUpper = sProperty.ToUpper Then
                                        Me.tvData.SelectedNode = tNode2
                                        Exit For
                                    End If
                                Next
                                Exit For
                            End If
                        Next
                        Exit For
                    End If
                Next
                ' The bound option is checked even when no field matched; in that case tvData has
                ' no selection, so OK stays disabled.
                optBound.Checked = True
            Case "PROCXML"
                For Each tNode In Me.tvData.Nodes
                    If tNode.Tag = "Process" Then
                        For Each sNode In tNode.Nodes
                            If sNode.Tag = "Process.XMLFields" Then
                                For Each tNode2 In sNode.Nodes
                                    If tNode2.Text.ToUpper = sProperty.ToUpper Then
                                        Me.tvData.SelectedNode = tNode2
                                        Exit For
                                    End If
                                Next
                                Exit For
                            End If
                        Next
                        Exit For
                    End If
                Next
                optBound.Checked = True
            Case "ACTDATA"
                ' Activity nodes sit one level under a process root, which is why this search
                ' starts from each root's children instead of the roots themselves.
                For Each tNode In Me.tvData.Nodes
                    For Each sNode In tNode.Nodes
                        If sNode.Tag = "Activity" Then
                            For Each tNode2 In sNode.Nodes
                                If tNode2.Tag = "Activity.DataFields" Then
                                    For Each sNode2 In tNode2.Nodes
                                        If sNode2.Text.ToUpper = sProperty.ToUpper Then
                                            Me.tvData.SelectedNode = sNode2
                                            Exit For
                                        End If
                                    Next
                                    Exit For
                                End If
                            Next
                            Exit For
                        End If
                    Next
                Next
                optBound.Checked = True
            Case "ACTXML"
                For Each tNode In Me.tvData.Nodes
                    For Each sNode In tNode.Nodes
                        If sNode.Tag = "Activity" Then
                            For Each tNode2 In sNode.Nodes
                                If tNode2.Tag = "Activity.XMLFields" Then
                                    For Each sNode2 In tNode2.Nodes
                                        If sNode2.Text.ToUpper = sProperty.ToUpper Then
                                            Me.tvData.SelectedNode = sNode2
                                            Exit For
                                        End If
                                    Next
                                    Exit For
                                End If
                            Next
                            Exit For
                        End If
                    Next
                Next
                optBound.Checked = True
            ' The Folio node is a direct child of the process node tagged "K2.Data". It exists
            ' only when hasFolio was True while tvData was built.
            Case "PROC" 'data from k2
                For Each tNode In Me.tvData.Nodes
                    For Each sNode In tNode.Nodes
                        If sNode.Tag = "K2.Data" Then
                            If sNode.Text.ToUpper = sProperty.ToUpper Then
                                Me.tvData.SelectedNode = sNode
                                Exit For
                            End If
                        End If
                    Next
                Next
                optBound.Checked = True
            ' Any other value is taken as a library path. Sites on the path are loaded as
            ' needed and nodes are compared by the path in their Tag against the whole Value.
            Case Else
                'should be a library property
                Me.optUnBound.Checked = True
                ' The search starts at the children of the server root, so the root node itself is
                ' never matched against a path.
                If sLongDisplay <> "" Then
                    For Each tNode In Me.tvLibrary.Nodes
                        For Each sNode In tNode.Nodes
                            If SelectLibraryNode(sNode, sLongDisplay) Then
                                Exit Sub
                            End If
                        Next
                    Next
                    ' Reached only when no site or folder matched. The path may still have caused
                    ' site children to load on the way down.
                    Me.tvLibrary.SelectedNode = Nothing
                    Me.cmdOK.Enabled = False
                End If
        End Select
    End Sub

	''' <summary>
	''' Builds a credential cache that offers the current user's default credentials over NTLM for
	''' every URL under the server's "_vti_bin/" folder. Server must end in "/", as SharePointServer
	''' guarantees, or the cache key is wrong.
	''' </summary>
	Private Function GetCredentials(ByVal Server As String) As System.Net.CredentialCache
        Dim creds As New System.Net.CredentialCache
        Dim cred As New System.Net.NetworkCredential

        cred = System.Net.CredentialCache.DefaultCredentials
        creds.Add(New Uri(Server & "_vti_bin/"), "NTLM", cred) 'cred gets added to our intenal cred cache
        Return creds
    End Function

	''' <summary>
	''' Returns the text after the last slash, so "/sites/hr" shows as "hr". A string with no slash
	''' is returned whole, because LastIndexOf gives -1.
	''' </summary>
	Private Function GetSiteDisplay(ByVal URL As String) As String
		Return URL.Substring(URL.LastIndexOf("/") + 1)
    End Function

    ''' <summary>
    ''' Recursively finds the node whose Tag path (the part after "|") equals Path, ignoring case,
    ''' and selects it. Returns True when found.
    ''' </summary>
    Private Function SelectLibraryNode(ByVal Node As TreeNode, ByVal Path As String) As Boolean
        Dim sNodePath As String = CStr(Node.Tag).Split("|"c)(1)
        Dim oChild As TreeNode
        If sNodePath.ToUpper = Path.ToUpper Then
            Me.tvLibrary.SelectedNode = Node
            Return True
        End If
        ' The "/" appended to the node path keeps "sites/hr" from descending into "sites/hrx".
        ' Branches that cannot contain Path are skipped without any web call.
        If Not Path.ToUpper.StartsWith(sNodePath.ToUpper & "/") Then
            Return False
        End If
        ' Selecting a site loads its children on first use.
        If Node.Nodes.Count = 0 Then
            ' Selecting the site raises tvLibrary_AfterSelect, which fills it. Example: for Path
            ' "sites/hr/Shared Documents", the site "sites/hr" is loaded here, and its folder with
            ' Url "Shared Documents" then matches on recursion.
            Me.tvLibrary.SelectedNode = Node
        End If
        For Each oChild In Node.Nodes
            If SelectLibraryNode(oChild, Path) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Rebuilds tvLibrary as one server root node holding the portal's top-level sites. Each site
    ''' is filled only when it is first selected.
    ''' </summary>
    Private Sub LoadServerSites()
        Dim oParentNode As TreeNode
        Dim sError As String
		Dim oK2SPSList As K2SPS.K2SPSList
        Dim sSites As String
        Dim sSite As String
		Dim xSites As XmlNodeList
		Dim xDoc As XmlDocument
		Dim xNode As XmlNode
		Dim oNode As TreeNode

        Try
            oParentNode = New TreeNode

            tvLibrary.Nodes.Clear()

            ' With no server configured, the tree stays empty and bNodesLoaded still ends up True.
            If Me.SharePointServer <> "" Then
                With oParentNode
                    .Text = Me.SharePointServer
                    ' The root's path is the full server URL. BuildReturnData would return that if
                    ' the root were ever the selection.
                    .Tag = "ROOT|" & Me.SharePointServer
                    .ImageIndex = 7
                    .SelectedImageIndex = 7
                End With
                tvLibrary.Nodes.Add(oParentNode)

                oK2SPSList = New K2SPS.K2SPSList
                If Not oParentNode Is Nothing Then
                    Try
                        With oK2SPSList
                            .Credentials = GetCredentials(Me.SharePointServer)
                            .Url = Me.SharePointServer & "_vti_bin/K2Spslist.asmx"
                        End With
                        ' GetPortalSites returns an XML string and reports errors through sError.
                        ' A non-empty error is rethrown so that the inner catch below reports it.
                        sSites = oK2SPSList.GetPortalSites(sError)
                        If sError <> "" Then
                            Throw New Exception(sError)
                        End If
                        xDoc = New XmlDocument
                        xDoc.LoadXml(sSites)
                        ' Only direct "Site" children of the document element are read; the inner
                        ' text of each one is a server-relative path.
                        xSites = xDoc.DocumentElement.SelectNodes("Site")
                        For Each xNode In xSites
                            sSite = xNode.InnerText
                            ' This skips the "/" root, an empty path, and anything starting with
                            ' "/personal" in any case.
                            If sSite <> "/" AndAlso sSite.Length > 0 AndAlso Not sSite.ToLower.StartsWith("/personal") Then
                                oNode = New TreeNode
                                With oNode
                                    .Text = GetSiteDisplay(sSite)
                                    ' The leading "/" is dropped, so tags hold paths like
                                    ' "sites/hr", the same form BuildReturnData returns and
                                    ' LoadProperties compares against.
                                    .Tag = "SITE|" & sSite.Substring(1)
                                    .ImageIndex = 8
                                    .SelectedImageIndex = 8
                                    .Collapse()
                                End With
                                oParentNode.Nodes.Add(oNode)
                            End If
                        Next
                        oParentNode.Expand()
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
                        Exit Sub
                    End Try
                End If
            End If

            bNodesLoaded = True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
            Me.tvLibrary.Nodes.Clear()
            bNodesLoaded = False
        End Try
    End Sub

    ''' <summary>
    ''' Fills tvData with the page's process, its Folio, data and XML fields, and, when the page
    ''' names one, its activity and that activity's fields. Any lookup that fails returns early and
    ''' leaves tvData as it was.
    ''' </summary>
    Private Sub LoadDataFields()
        Dim oProcess As K2Studio.Process
        Dim oActivity As K2Studio.Activity
        Dim sActivity As String
        Dim iCnt As Integer
        Dim sProcessPath() As String
        Dim oProcessFolder As K2Studio.ProcessFolder
        Dim sProcess As String
        Dim sSolution As String
        Dim sproject As String
        Dim oSolution As K2Studio.Solution
        Dim oProject As K2Studio.Project
        Dim oCol As New Collection
        Dim oProcessNode As TreeNode
        Dim oActivityNode As TreeNode

        'get properties from parent page
        With Me.ParentPage
            ' IIf evaluates both branches, which is harmless here because both are plain strings.
            ' Missing names become "" and then fail the lookups below.
            sSolution = IIf(Not (.Solution Is Nothing), .Solution, "")
            sproject = IIf(Not (.Project Is Nothing), .Project, "")
            sProcess = IIf(Not (.Process Is Nothing), .Process, "")
            sActivity = IIf(Not (.Activity Is Nothing), .Activity, "")
        End With


		'get running K2 Studio Instance
		oCol = K2StudioROT.GetRunningK2Studio
		' The collection is indexed by solution name. A missing key throws, is caught, and ends
		' the load without touching tvData.
		If oCol.Count > 0 Then
			'get us a solution
			Try
				oSolution = CType(oCol.Item(sSolution), K2Studio.Solution)
			Catch
				oSolution = Nothing
			End Try
			If oSolution Is Nothing Then
				Exit Sub
			End If
			'get a project
			Try
				oProject = oSolution.Projects.Item(sproject)
			Catch
				oProject = Nothing
			End Try
			If oProject Is Nothing Then
				Exit Sub
			End If
			oProcessFolder = oProject.ProcessFolder
			' The shared ProcessList is replaced with an empty Collection before LoadProcesses
			' runs on the chosen folder. The loop below reads the list afterwards.
			CommonFunctions.ProcessList = New Collection
			' A backslash path walks process folders first. For example, "Finance\Claims\Approve"
			' descends into Finance, then Claims, and leaves sProcess as "Approve". A missing
			' folder ends the load silently.
			If InStr(sProcess, "\") > 0 Then
				sProcessPath = sProcess.Split("\"c)
				Try
					For iCnt = 0 To sProcessPath.Length - 2
						oProcessFolder = oProcessFolder.ProcessFolders.Item(sProcessPath(iCnt))
					Next
				Catch
					Exit Sub
				End Try
				CommonFunctions.LoadProcesses(oProcessFolder)
				sProcess = sProcessPath(sProcessPath.Length - 1)
			Else
				CommonFunctions.LoadProcesses(oProcessFolder)
			End If
			If Not CommonFunctions.ProcessList Is Nothing Then
				' tvData is cleared only after the solution, project and folders have resolved, so
				' an early exit keeps whatever tree was already shown.
				Me.tvData.Nodes.Clear()
				For Each oProp As Object In CommonFunctions.ProcessList
					If oProp.name = sProcess Then
                        oProcess = oProp
						' The call order fixes the child order under the process node: Folio, Data
						' Fields, XML Fields, then the activity node.
						oProcessNode = LoadProcess(oProcess)
                        LoadK2Data(oProcessNode)
                        LoadProcessData(oProcess, oProcessNode)
                        LoadProcessXML(oProcess, oProcessNode)
                        If sActivity Is Nothing Then
                            sActivity = ""
                        End If
						' The activity node goes under the process node, which is where the
						' ACTDATA and ACTXML searches in LoadProperties look for it.
						If sActivity <> "" Then
							Try
								oActivity = oProcess.Activities.Item(sActivity)
							Catch
								' Exiting here skips the Expand calls below, leaving the process
								' node collapsed.
								MsgBox("Could not load activity data for " & sActivity & ".")
                                Exit Sub
                            End Try
                            oActivityNode = LoadActivity(oActivity, oProcessNode)
                            LoadActivityData(oActivity, oActivityNode)
                            LoadActivityXML(oActivity, oActivityNode)
                        End If
					End If
				Next
				If Not oProcessNode Is Nothing Then
					oProcessNode.Expand()
				End If
				If Not oActivityNode Is Nothing Then
					oActivityNode.Expand()
				End If
			End If
		End If
    End Sub

    ''' <summary>
    ''' Adds a root node tagged "Process". Returns Nothing when Process is Nothing.
    ''' </summary>
    Private Function LoadProcess(ByVal Process As K2Studio.Process) As TreeNode
        If Process Is Nothing Then
            Exit Function
        End If
        ' The Tag has no ".", so the AfterSelect and DoubleClick handlers fail to split it and
        ' treat the node as not selectable.
        Dim oProcessNode As TreeNode = Me.tvData.Nodes.Add(Process.Name)
        oProcessNode.Tag = "Process"
        oProcessNode.ImageIndex = 1
        oProcessNode.SelectedImageIndex = 1
        Return oProcessNode
    End Function

    ''' <summary>
    ''' Adds a node tagged "Activity" under ProcessNode. Returns Nothing when Activity is Nothing.
    ''' </summary>
    Private Function LoadActivity(ByVal Activity As K2Studio.Activity, _
                                  ByVal ProcessNode As TreeNode) As TreeNode
        If Activity Is Nothing Then
            Exit Function
        End If
        Dim oActivityNode As TreeNode = ProcessNode.Nodes.Add(Activity.Name)
        oActivityNode.Tag = "Activity"
        oActivityNode.ImageIndex = 2
        oActivityNode.SelectedImageIndex = 2
        Return oActivityNode
    End Function

    ''' <summary>
    ''' Adds a "Process.DataFields" container with one "Process.Data" leaf per data field.
    ''' BuildReturnData maps those leaves to "ProcData:".
    ''' </summary>
    Private Sub LoadProcessData(ByVal Process As K2Studio.Process, _
                                ByVal ProcessNode As TreeNode)
        Dim oDataNode As TreeNode
        Dim oNode As TreeNode
        Dim i As Integer
        If Not Process Is Nothing Then
            'get data fields
            oDataNode = ProcessNode.Nodes.Add("Data Fields")
            With oDataNode
                .Tag = "Process.DataFields"
                .ImageIndex = 0
                .SelectedImageIndex = 0
            End With
            For i = 0 To Process.DataFields.count - 1
                Dim oDataField As K2Studio.DataField = Process.DataFields.Item(i)
                oNode = oDataNode.Nodes.Add(oDataField.Name)
                oNode.Tag = "Process.Data"
                oNode.ImageIndex = 0
                oNode.SelectedImageIndex = 0
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same shape as LoadProcessData for XML fields. Leaves are tagged "Process.XMLData", which
    ''' BuildReturnData maps to "ProcXML:".
    ''' </summary>
    Private Sub LoadProcessXML(ByVal Process As K2Studio.Process, _
                               ByVal ProcessNode As TreeNode)
        Dim oXMLNode As TreeNode
        Dim oNode As TreeNode
        Dim i As Integer
        If Not Process Is Nothing Then
            'get xml fields
            oXMLNode = ProcessNode.Nodes.Add("XML Fields")
            With oXMLNode
                .Tag = "Process.XMLFields"
                .ImageIndex = 4
                .SelectedImageIndex = 4
            End With
            For i = 0 To Process.XmlFields.Count - 1
                Dim oXMLField As K2Studio.XmlField = Process.XmlFields.Item(i)
                oNode = oXMLNode.Nodes.Add(oXMLField.Name)
                oNode.Tag = "Process.XMLData"
                oNode.ImageIndex = 4
                oNode.SelectedImageIndex = 4
            Next
        End If

    End Sub

    ''' <summary>
    ''' Activity counterpart of LoadProcessData. Leaves are tagged "Activity.Data", which maps to
    ''' "ActData:".
    ''' </summary>
    Private Sub LoadActivityData(ByVal Activity As K2Studio.Activity, _
                                 ByVal ActivityNode As TreeNode)
        Dim oDataNode As TreeNode
        Dim oNode As TreeNode
        Dim i As Integer
        If Not Activity Is Nothing Then
            'get data fields
            oDataNode = ActivityNode.Nodes.Add("Data Fields")
            With oDataNode
                .Tag = "Activity.DataFields"
                .ImageIndex = 0
                .SelectedImageIndex = 0
            End With
            For i = 0 To Activity.DataFields.count - 1
                Dim oDataField As K2Studio.DataField = Activity.DataFields.Item(i)
                oNode = oDataNode.Nodes.Add(oDataField.Name)
                oNode.Tag = "Activity.Data"
                oNode.ImageIndex = 0
                oNode.SelectedImageIndex = 0
            Next
        End If
    End Sub

    ''' <summary>
    ''' Activity counterpart of LoadProcessXML. Leaves are tagged "Activity.XMLData", which maps to
    ''' "ActXML:".
    ''' </summary>
    Private Sub LoadActivityXML(ByVal Activity As K2Studio.Activity, _
                                ByVal ActivityNode As TreeNode)
        Dim oXMLNode As TreeNode
        Dim oNode As TreeNode
        Dim i As Integer
        If Not Activity Is Nothing Then
            'get xml fields
            oXMLNode = ActivityNode.Nodes.Add("XML Fields")
            With oXMLNode
                .Tag = "Activity.XMLFields"
                .ImageIndex = 4
                .SelectedImageIndex = 4
            End With
            For i = 0 To Activity.XmlFields.count - 1
                Dim oXMLField As K2Studio.XmlField = Activity.XmlFields.Item(i)
                oNode = oXMLNode.Nodes.Add(oXMLField.Name)
                oNode.Tag = "Activity.XMLData"
                oNode.ImageIndex = 4
                oNode.SelectedImageIndex = 4
            Next
        End If
    End Sub

    ''' <summary>
    ''' Adds the "Folio" leaf only when hasFolio is True. Its "K2.Data" tag maps to "Proc: Folio" in
    ''' BuildReturnData.
    ''' </summary>
    Private Sub LoadK2Data(ByVal ProcessNode As TreeNode)
        If Not hasFolio Then
            Exit Sub
        End If
        Dim oNode As TreeNode
        oNode = ProcessNode.Nodes.Add("Folio")
        oNode.Tag = "K2.Data"
        oNode.ImageIndex = 5
        oNode.SelectedImageIndex = 5
    End Sub

    ''' <summary>
    ''' Converts the current selection into a Value string. For example, a leaf "Amount" tagged
    ''' "Activity.Data" gives "ActData: Amount". The space after the colon is removed again by the
    ''' Trim in LoadProperties, so the result round-trips.
    ''' </summary>
    Private Function BuildReturnData() As String
        Dim sMainType As String
        Dim sSubType As String
        Dim sRetVal As String
        If optBound.Checked Then
            ' With no selected node this throws; every caller catches it and shows the message
            ' while the dialog stays open.
            sMainType = tvData.SelectedNode.Tag.split(".")(0)
            sSubType = tvData.SelectedNode.Tag.Split(".")(1)
            Select Case tvData.SelectedNode.Tag.Split(".")(0)
                Case "Process"
                    Select Case sSubType
                        Case "Data"
                            sRetVal = "ProcData: " & tvData.SelectedNode.Text
                        Case "XMLData"
                            sRetVal = "ProcXML: " & tvData.SelectedNode.Text
                    End Select
                Case "Activity"
                    Select Case sSubType
                        Case "Data"
                            sRetVal = "ActData: " & tvData.SelectedNode.Text
                        Case "XMLData"
                            sRetVal = "ActXML: " & tvData.SelectedNode.Text
                    End Select
                Case "K2"
                    Select Case sSubType
                        Case "Data"
                            sRetVal = "Proc: " & tvData.SelectedNode.Text
                    End Select
            End Select
        Else
            ' In library mode the result is the path after "|", such as "sites/hr" or
            ' "sites/hr/Shared Documents".
            sRetVal = tvLibrary.SelectedNode.Tag.Split("|")(1)
        End If

        Return sRetVal
    End Function
#End Region

#Region " Event Handlers "
    ''' <summary>
    ''' OK is enabled only for leaf tags whose second dotted part is Data or XMLData. Tags without a
    ''' dot, such as "Process", throw on index 1 and land in the catch, which disables it.
    ''' </summary>
    Private Sub tvData_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvData.AfterSelect
        Try
            Select Case tvData.SelectedNode.Tag.Split(".")(1).ToUpper
                Case "DATA", "XMLDATA"
                    Me.cmdOK.Enabled = True
                Case Else
                    Me.cmdOK.Enabled = False
            End Select
        Catch
            Me.cmdOK.Enabled = False
        End Try
    End Sub

    ''' <summary>
    ''' Double-clicking a field leaf commits it at once. Any other node, or no selection, does
    ''' nothing.
    ''' </summary>
    Private Sub tvData_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvData.DoubleClick
        Try
            Select Case tvData.SelectedNode.Tag.Split(".")(1).ToUpper
                Case "DATA", "XMLDATA"

                    Try
                        Value = BuildReturnData()
                        Me.DialogResult = DialogResult.OK
                        Me.Close()
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
            End Select
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Enables tvData only in bound mode and clears its selection when leaving that mode. OK then
    ''' follows whether tvData still has a selection.
    ''' </summary>
    Private Sub optBound_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optBound.CheckedChanged
        Me.tvData.Enabled = optBound.Checked
        If Not optBound.Checked Then
            Me.tvData.SelectedNode = Nothing
        End If
        If Me.tvData.SelectedNode Is Nothing Then
            Me.cmdOK.Enabled = False
        Else
            Me.cmdOK.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Mirror of optBound_CheckedChanged for tvLibrary and the unbound mode.
    ''' </summary>
    Private Sub optUnBound_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optUnBound.CheckedChanged
        Me.tvLibrary.Enabled = optUnBound.Checked

        If Not optUnBound.Checked Then
            Me.tvLibrary.SelectedNode = Nothing
        End If

        If Me.tvLibrary.SelectedNode Is Nothing Then
            Me.cmdOK.Enabled = False
        Else
            Me.cmdOK.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' If BuildReturnData fails, the message is shown and the dialog stays open with Value
    ''' unchanged.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Value = BuildReturnData()
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' The order matters. LoadProperties searches the trees built by the first two calls, and may
    ''' itself trigger site loading through SelectLibraryNode.
    ''' </summary>
    Private Sub frmSPSSitePropertyBindings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadDataFields()
        LoadServerSites()
        LoadProperties()
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' A SITE node with no children is filled on first selection: subsites first, then its folder
    ''' tree, so subsites are listed before folders. SITE and FOLDER nodes enable OK; the server
    ''' root disables it.
    ''' </summary>
    Private Sub tvLibrary_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvLibrary.AfterSelect
        Try
            Dim oNode As TreeNode = Me.tvLibrary.SelectedNode
            With oNode
                Select Case .Tag.Split("|")(0).ToUpper
                    Case "SITE"
                        If .Nodes.Count = 0 Then
                            ' The builders' results are ignored because each one already shows its
                            ' own error message.
                            If Not BuildSiteTreeSites(oNode) Then
                            End If
                            If Not BuildSiteTreeFolders(oNode) Then
                            End If
                            .Expand()
                        End If
                        Me.cmdOK.Enabled = True
                    Case "FOLDER"
                        Me.cmdOK.Enabled = True
                    Case Else
                        Me.cmdOK.Enabled = False
                End Select
            End With
        Catch
            Me.cmdOK.Enabled = False

        End Try

    End Sub

    ''' <summary>
    ''' Double-clicking a site or folder commits its path. Double-clicking any other node, which in
    ''' this tree is the server root, closes with OK and an empty Value.
    ''' </summary>
    Private Sub tvLibrary_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvLibrary.DoubleClick
        Try
            Select Case Me.tvLibrary.SelectedNode.Tag.Split("|")(0).ToUpper
                Case "SITE", "FOLDER"
                    Try
                        Value = BuildReturnData()
                        Me.DialogResult = DialogResult.OK
                        Me.Close()
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                Case Else
                    Value = ""
                    Me.DialogResult = DialogResult.OK
                    Me.Close()
            End Select
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Replaces ParentNode's children with its direct subsites, fetched with GetSubSites for the
    ''' path in ParentNode's Tag. Returns True as well when there is no node or no server.
    ''' </summary>
    Private Function BuildSiteTreeSites(ByRef ParentNode As TreeNode) As Boolean
        Dim oSiteService As New SourceCode.K2SmartForms.K2SPS.K2SPSList
        Dim xDoc As XmlDocument
		Dim xNodes As XmlNodeList
		Dim oNode As TreeNode
		Dim oXNode As XmlNode
        Dim sSiteDisplay As String
        Dim sSite As String
        Dim sServer As String
        Dim sSubSites As String

        Try
            sServer = Me.SharePointServer
            If Not ParentNode Is Nothing Then
                ParentNode.Nodes.Clear()
                If sServer <> "" Then
                    With oSiteService
                        .Credentials = GetCredentials(sServer)
                        .Url = sServer & "_vti_bin/K2Spslist.asmx"
                    End With
                    xDoc = New XmlDocument
                    sSite = ParentNode.Tag.Split("|")(1)
                    sSubSites = oSiteService.GetSubSites(sSite)
                    xDoc.LoadXml(sSubSites)
                    xNodes = xDoc.DocumentElement.SelectNodes("Site")
                    For Each oXNode In xNodes
                        oNode = New TreeNode
                        sSiteDisplay = oXNode.InnerText
                        With oNode
                            .Text = GetSiteDisplay(sSiteDisplay)
                            ' Like LoadServerSites, this strips the leading "/" so child tags use
                            ' the same path form as their parents.
                            .Tag = "SITE|" & sSiteDisplay.Substring(1)
                            .ImageIndex = 8
                            .SelectedImageIndex = 8
                        End With
                        ParentNode.Nodes.Add(oNode)
                    Next
                End If
            End If

            ' Any exception is shown as a message and the function returns the default False.
            ' Nodes added before the failure stay in the tree.
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
        End Try
    End Function

    ''' <summary>
    ''' Appends ParentNode's folder tree from GetSiteFolderTree, which returns "Folder" elements
    ''' with Name and Url attributes. The entire nested tree is built in one call. Unlike
    ''' BuildSiteTreeSites, it does not clear existing children.
    ''' </summary>
    Private Function BuildSiteTreeFolders(ByRef ParentNode As TreeNode) As Boolean
        Dim oSiteService As New SourceCode.K2SmartForms.K2SPS.K2SPSList
        Dim xDoc As XmlDocument
        Dim xNodes As XmlNodeList
        Dim oNode As TreeNode
		Dim oXNode As XmlNode
        Dim sSiteDisplay As String
        Dim sServer As String
        Dim sError As String
        Dim sSubSites As String

        Try
            sServer = Me.SharePointServer
            If Not ParentNode Is Nothing Then
                If sServer <> "" Then
                    With oSiteService
                        .Credentials = GetCredentials(sServer)
                        .Url = sServer & "_vti_bin/K2Spslist.asmx"
                    End With
                    xDoc = New XmlDocument
                    sSiteDisplay = ParentNode.Tag.Split("|")(1)
                    sSubSites = oSiteService.GetSiteFolderTree(sSiteDisplay, sError)
                    If sError <> "" Then
                        ' A service-reported error is rethrown so the catch shows it, and the
                        ' function returns False.
                        Throw (New Exception(sError))
                    End If
                    xDoc.LoadXml(sSubSites)
                    xNodes = xDoc.DocumentElement.SelectNodes("Folder")
                    For Each oXNode In xNodes
                        oNode = New TreeNode
                        With oNode
                            .Text = oXNode.Attributes("Name").Value
                            ' Folder tags join the site path and the folder's Url. For example,
                            ' site "sites/hr" with Url "Shared Documents/Reports" gives
                            ' "FOLDER|sites/hr/Shared Documents/Reports".
                            .Tag = "FOLDER|" & sSiteDisplay & "/" & oXNode.Attributes("Url").Value
                            .ImageIndex = 6
                            .SelectedImageIndex = 6
                        End With
                        GetSubFolders(oXNode, oNode, sSiteDisplay)
                        ParentNode.Nodes.Add(oNode)
                    Next
                End If
            End If

            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
        End Try

    End Function

    ''' <summary>
    ''' Adds every child element of xNode as a folder node, depth first. Each child needs Name and
    ''' Url attributes. Url is joined to the site path, not to the parent folder's path, so it has
    ''' to be relative to the site.
    ''' </summary>
    Private Sub GetSubFolders(ByVal xNode As XmlNode, ByVal ParentNode As TreeNode, ByVal Site As String)
        Dim sDisplay As String
        Dim sUrl As String
        Dim xNodes As XmlNodeList = xNode.ChildNodes
        Dim ChildXNode As XmlNode
        Dim oNode As TreeNode

        For Each ChildXNode In xNodes
            sDisplay = ChildXNode.Attributes("Name").Value
            sUrl = ChildXNode.Attributes("Url").Value
            oNode = New TreeNode
            With oNode
                .Text = sDisplay
                .Tag = "FOLDER|" & Site & "/" & sUrl
                .ImageIndex = 6
                .SelectedImageIndex = 6
            End With
            ParentNode.Nodes.Add(oNode)
            GetSubFolders(ChildXNode, oNode, Site)
        Next
    End Sub


    ''' <summary>
    ''' A right-click first selects the node under the cursor, which runs AfterSelect and updates
    ''' OK. The popup then offers only the add actions that fit that node's Tag. Leaves and Folio
    ''' get no menu.
    ''' </summary>
    Private Sub tvData_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvData.MouseUp
        Dim bShowMenu As Boolean
        Dim sTag As Object

        'show option to add a datafield
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Me.tvData.SelectedNode = Me.tvData.GetNodeAt(New System.Drawing.Point(e.X, e.Y))
            If tvData.SelectedNode Is Nothing Then
                Exit Sub
            End If
            sTag = tvData.SelectedNode.Tag
            Select Case sTag
				Case "Process", "Activity" 'Be case sensetive "Process" <> "process"
                    Me.mnuAddDataField.Visible = True
                    Me.mnuAddXMLDataField.Visible = True
                    bShowMenu = True
				Case "Process.XMLFields", "Activity.XMLFields" 'Be case sensetive
                    Me.mnuAddDataField.Visible = False
                    Me.mnuAddXMLDataField.Visible = True
                    bShowMenu = True
				Case "Process.DataFields", "Activity.DataFields" 'Be case sensetive
                    Me.mnuAddDataField.Visible = True
                    Me.mnuAddXMLDataField.Visible = False
                    bShowMenu = True
                Case Else
                    bShowMenu = False
                    Exit Sub
            End Select
            If bShowMenu Then
                Me.mnuPopup.Show(Me.tvData, New System.Drawing.Point(e.X, e.Y))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates a data field on the page's process or activity through DataFieldDetails. On OK,
    ''' Value is pointed at the new field and tvData is rebuilt, so LoadProperties selects the new
    ''' field and switches to bound mode.
    ''' </summary>
    Private Sub mnuAddDataField_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAddDataField.Click
        Dim oActivity As K2Studio.Activity
        Dim oProcess As K2Studio.Process
        Dim sTag As Object
        Dim oDialog As DataFieldDetails
        Dim iDiag As System.Windows.Forms.DialogResult

        Try

            sTag = tvData.SelectedNode.Tag
            Select Case sTag
                Case "Process", "Process.DataFields"
                    ' The process is looked up by the page's names, not from the clicked node.
                    ' This works because tvData shows only that one process.
                    oProcess = CommonFunctions.GetProcess(Me._page.Solution, Me._page.Project, Me._page.Process)
                    If Not oProcess Is Nothing Then
                        oDialog = New DataFieldDetails(oProcess, True, "")
                    Else
                        Exit Sub
                    End If

                    iDiag = oDialog.ShowDialog(Me)
                    If iDiag = Windows.Forms.DialogResult.OK Then
                        ' The prefix has no space after the colon, which LoadProperties accepts
                        ' because it trims the name.
                        Me.Value = "ProcData:" & oDialog.oDataField.Name
                        Me.LoadDataFields()
                        Me.LoadProperties()
                    Else
                        oDialog.Dispose()
                        Exit Sub
                    End If
                    oDialog.Dispose()
                Case "Activity", "Activity.DataFields"
                    ' The page's single activity is used, matching the one activity node that
                    ' LoadDataFields builds.
                    oActivity = CommonFunctions.GetActivity(Me._page.Solution, _
                                                            Me._page.Project, _
                                                            Me._page.Process, _
                                                            Me._page.Activity)
                    If Not oActivity Is Nothing Then
                        oDialog = New DataFieldDetails(oActivity, True, "")
                    Else
                        Exit Sub
                    End If

                    iDiag = oDialog.ShowDialog(Me)
                    If iDiag = Windows.Forms.DialogResult.OK Then
                        Me.Value = "ActData:" & oDialog.oDataField.Name
                        Me.LoadDataFields()
                        Me.LoadProperties()
                    Else
                        oDialog.Dispose()
                        Exit Sub
                    End If
                    oDialog.Dispose()
            End Select
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' XML counterpart of mnuAddDataField_Click, using XMLFieldDetails and the "ProcXML:" and
    ''' "ActXML:" prefixes.
    ''' </summary>
    Private Sub mnuAddXMLDataField_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAddXMLDataField.Click
        Dim oActivity As K2Studio.Activity
        Dim oProcess As K2Studio.Process
        Dim sTag As Object
        Dim oDialog As XMLFieldDetails
        Dim iDiag As System.Windows.Forms.DialogResult

        Try
            sTag = tvData.SelectedNode.Tag
            Select Case sTag
                Case "Process", "Process.XMLFields"
                    oProcess = CommonFunctions.GetProcess(Me._page.Solution, Me._page.Project, Me._page.Process)
                    ' Unlike the data-field handler, there is no Nothing check here. A failure
                    ' inside XMLFieldDetails or ShowDialog reaches the catch below and is shown as
                    ' a message.
                    oDialog = New XMLFieldDetails(oProcess, True, "")
                    iDiag = oDialog.ShowDialog(Me)
                    If iDiag = Windows.Forms.DialogResult.OK Then
                        Me.Value = "ProcXML:" & oDialog.oXMLField.Name
                        Me.LoadDataFields()
                        Me.LoadProperties()
                    Else
                        oDialog.Dispose()
                        Exit Sub
                    End If
                    oDialog.Dispose()
                Case "Activity", "Activity.XMLFields"
                    oActivity = CommonFunctions.GetActivity(Me._page.Solution, _
                                                            Me._page.Project, _
                                                            Me._page.Process, _
                                                            Me._page.Activity)
                    oDialog = New XMLFieldDetails(oActivity, True, "")
                    iDiag = oDialog.ShowDialog(Me)
                    If iDiag = Windows.Forms.DialogResult.OK Then
                        Me.Value = "ActXML:" & oDialog.oXMLField.Name
                        ' Rebuilding tvData and reselecting through Value leaves the newly added
                        ' XML field selected, and OK is enabled through AfterSelect.
                        Me.LoadDataFields()
                        Me.LoadProperties()
                    Else
                        oDialog.Dispose()
                        Exit Sub
                    End If
                    oDialog.Dispose()
            End Select
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

#End Region

End Class
