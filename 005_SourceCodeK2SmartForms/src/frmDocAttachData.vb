' Implements a picker dialog that shows one process's XML data fields in a tree so the user can
' choose one, or have a new one created, and hands the choice back through Value as text such as
' "ProcXML: FieldName". On load, LoadDataFields uses the names on ParentPage to find the solution,
' project and process among those returned by K2StudioROT.GetRunningK2Studio, and builds the tree;
' LoadProperties then reselects the field named in the incoming Value. Each node carries a dotted
' Tag ("Process", "Process.XMLFields", "Process.XMLData") whose second part decides whether OK is
' enabled and what gets returned. SelectedProcess, set while loading, is the process that creation
' and schema checks act on.
Imports K2Studio

Partial Public Class frmDocAttachData

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
		With imlData.Images
			.Add(New System.Drawing.Icon(Me.GetType(), "data.ico"))
			.Add(New System.Drawing.Icon(Me.GetType(), "process.ico"))
			.Add(New System.Drawing.Icon(Me.GetType(), "activity3.ico"))
			.Add(New System.Drawing.Icon(Me.GetType(), "k2logo.ico"))
			.Add(New System.Drawing.Icon(Me.GetType(), "xml field.ico"))
			.Add(New System.Drawing.Icon(Me.GetType(), "folio.ico"))
		End With
	End Sub

	Private Sub frmDocAttachData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' The tree must be filled before LoadProperties runs, since that method can only select
		' nodes that already exist; ParentPage must be set before the form is shown, because
		' LoadDataFields reads it here.
		LoadDataFields()
		LoadProperties()
		Me.Refresh()
	End Sub

	Private _controlname As String
	Public Property ControlName() As String
		Get
			Return _controlname
		End Get
		Set(ByVal Value As String)
			_controlname = Value
		End Set
	End Property

	Private _value As String
	''' <summary>
	''' Works both ways: before showing it names the item to preselect, and after OK it holds the
	''' chosen or created field, or an empty string if creation failed.
	''' </summary>
	Public Property Value() As String
		Get
			Return _value
		End Get
		Set(ByVal Value As String)
			_value = Value
		End Set
	End Property

	Private _page As K2SmartForm
	Public Property ParentPage() As K2SmartForm
		Get
			Return _page
		End Get
		Set(ByVal Value As K2SmartForm)
			_page = Value
		End Set
	End Property

	Private Sub LoadDataFields()
		Dim oSolutionCollection As New Collection
		' Missing names become empty strings, so the lookups below fail and are caught rather than
		' being passed Nothing.
		Dim sSolutionName As String = CType(IIf(ParentPage.Solution IsNot Nothing, ParentPage.Solution, ""), String)
		Dim sProjectName As String = CType(IIf(ParentPage.Project IsNot Nothing, ParentPage.Project, ""), String)
		Dim sProcName As String = CType(IIf(ParentPage.Process IsNot Nothing, ParentPage.Process, ""), String)

		oSolutionCollection = K2StudioROT.GetRunningK2Studio()
		If oSolutionCollection.Count > 0 Then
			Dim oSolution As Solution
			Try
				' A solution name not found in the collection throws; the catch turns that into
				' Nothing so the method just leaves the tree as it is.
				oSolution = CType(oSolutionCollection(sSolutionName), Solution)
			Catch
				oSolution = Nothing
			End Try
			If oSolution IsNot Nothing Then
				Dim oProject As Project
				Try
					oProject = oSolution.Projects.Item(sProjectName)
				Catch
					oProject = Nothing
				End Try
				If oProject IsNot Nothing Then
					Dim iloop As Integer
					Dim oproc As Process
					Dim nodeSelectedProcess As TreeNode

					Dim oX As Object
					Dim oProcessFolder As ProcessFolder
					oProcessFolder = oProject.ProcessFolder

					' Cleared here and then read below after LoadProcesses runs, so the candidate
					' list comes from the shared CommonFunctions.ProcessList, not from a local
					' value.
					CommonFunctions.ProcessList = New Collection

					' A process name may carry a folder path. For "Sales\Orders\Approve", Folders
					' has three parts: the loop walks into "Sales" and then "Orders", and the name
					' is cut down to "Approve".
					If InStr(sProcName, "\") > 0 Then
						Dim Folders() As String = sProcName.Split(CType("\", Char))
						Try
							For iloop = 0 To Folders.Length - 2
								oProcessFolder = oProcessFolder.ProcessFolders.Item(Folders(iloop))
							Next
						Catch
							' A missing folder ends the load before tvData.Nodes.Clear, so
							' whatever the tree showed before stays on screen.
							Exit Sub
						End Try
						CommonFunctions.LoadProcesses(oProcessFolder)
						sProcName = Folders(Folders.Length - 1)
					Else
						CommonFunctions.LoadProcesses(oProcessFolder)
					End If

					If CommonFunctions.ProcessList IsNot Nothing Then
						tvData.Nodes.Clear()
						For Each oX In CommonFunctions.ProcessList
							' Matched by late-bound name. If several processes share the name,
							' each gets its own node, and SelectedProcess and the expanded node
							' end up as the last match.
							If oX.name = sProcName Then
								oproc = CType(oX, Process)
								SelectedProcess = oproc
								nodeSelectedProcess = LoadProcess(oproc)
								LoadProcessXML(oproc, nodeSelectedProcess)
							End If
						Next
						'Expand the selected Node
						If nodeSelectedProcess IsNot Nothing Then
							nodeSelectedProcess.Expand()
						End If
					End If
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Adds a top-level node tagged "Process" that LoadProperties and the right-click menu look
	''' for; a Nothing process returns Nothing.
	''' </summary>
	Private Overloads Function LoadProcess(ByVal Process As Process) As TreeNode
		If Process Is Nothing Then Exit Function

		Dim ProcessNode As TreeNode = tvData.Nodes.Add(Process.Name)
		With ProcessNode
			.Tag = "Process"
			.ImageIndex = 1
			.SelectedImageIndex = 1
		End With

		'Return the current Node to the caller who, in this case,
		'will expand the current node.
		Return ProcessNode
	End Function

	Private SelectedProcess As Process

	''' <summary>
	''' Adds one "XML Fields" group under the process node and a leaf per field. Only the leaves get
	''' the "Process.XMLData" tag, which is what makes them selectable as a result.
	''' </summary>
	Private Overloads Sub LoadProcessXML(ByVal Process As Process, ByVal ProcessNode As TreeNode)
		If Process Is Nothing Then Exit Sub

		Dim DataNode As TreeNode
		Dim XMLFieldsNode As TreeNode = ProcessNode.Nodes.Add("XML Fields")

		With XMLFieldsNode
			.Tag = "Process.XMLFields"
			.ImageIndex = 4
			.SelectedImageIndex = 4
		End With

		Dim x As K2Studio.XmlField
		Dim i As Integer
		For i = 0 To Process.XmlFields.Count - 1
			x = Process.XmlFields.Item(i)
			DataNode = XMLFieldsNode.Nodes.Add(x.Name)
			DataNode.Tag = "Process.XMLData"
			DataNode.ImageIndex = 4
			DataNode.SelectedImageIndex = 4
		Next
	End Sub

	''' <summary>
	''' Builds the returned text from the selected leaf, for example a leaf "Invoice" tagged
	''' "Process.XMLData" gives "ProcXML: Invoice"; any other tag leaves the result empty.
	''' </summary>
	Private Function BuildReturnData() As String
		Dim ItemObject As String
		Dim ItemType As String
		ItemType = tvData.SelectedNode.Tag.split(".")(0).ToUpper

		ItemObject = tvData.SelectedNode.Tag.split(".")(1).ToUpper
		If ItemType = "PROCESS" Then
			If ItemObject = "XMLDATA" Then
				Return "ProcXML: " & tvData.SelectedNode.Text
			End If
		End If
	End Function


	''' <summary>
	''' Finds the first free name by probing "AttachedDocuments", then "AttachedDocuments1",
	''' "AttachedDocuments2" and so on; if the first two exist, i ends at 2. A lookup that throws
	''' and one that returns Nothing both count as free.
	''' </summary>
	Private Function CreateXMLDataField() As String
        Dim objXMLField As K2Studio.XmlField
        Dim i As Integer = 0
        Dim bFound As Boolean = False
        Dim FieldName As String

		'check if field exists
		Do

			If i = 0 Then
				FieldName = "AttachedDocuments"
			Else
				FieldName = "AttachedDocuments" & i
			End If

			Try
				objXMLField = SelectedProcess.XmlFields.Item(FieldName)
			Catch ex As Exception
				objXMLField = Nothing
			End Try

			If objXMLField Is Nothing Then
				bFound = True
			Else
				i = i + 1
				bFound = False
			End If
		Loop While Not bFound

		Try
			objXMLField = SelectedProcess.XmlFields.Add(FieldName)
			With objXMLField
				.Audit = True
				.Hidden = False
				.MetaData = ""
				' The schema describes an spsdocuments root holding documents/document entries
				' (server, site, workspace, folder, docname, filefullurl) plus procinstid and
				' documentid strings.
				.Schema = "<?xml version='1.0' encoding='UTF-8'?><xs:schema attributeFormDefault='unqualified' elementFormDefault='qualified' xmlns:xs='http://www.w3.org/2001/XMLSchema'><xs:element name='spsdocuments'><xs:complexType><xs:sequence><xs:element name='documents'><xs:complexType><xs:sequence><xs:element name='document'><xs:complexType><xs:sequence><xs:element name='server' type='xs:string' minOccurs='0'/><xs:element name='site' type='xs:string' minOccurs='0'/><xs:element name='workspace' type='xs:string' minOccurs='0'/><xs:element name='folder' type='xs:string' minOccurs='0'/><xs:element name='docname' type='xs:string' minOccurs='0'/><xs:element name='filefullurl' type='xs:string' minOccurs='0'/></xs:sequence></xs:complexType></xs:element></xs:sequence></xs:complexType></xs:element><xs:element name='procinstid' type='xs:string' minOccurs='0'/><xs:element name='documentid' type='xs:string' minOccurs='0'/></xs:sequence></xs:complexType></xs:element></xs:schema>"
			End With
			MsgBox("The process XML data field, " & FieldName & ", has been created.", MsgBoxStyle.Information, "Create XML Data Field")
			' No space after the colon here, unlike BuildReturnData; LoadProperties trims the part
			' after the colon, so both forms are read alike.
			CreateXMLDataField = "ProcXML:" & FieldName
		Catch ex As Exception
 			MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Create XML Data Field")
			' Failure is reported to the user and returns an empty string, which cmdOK_Click still
			' stores in Value before closing with OK.
			CreateXMLDataField = vbNullString
		End Try

	End Function

	Private Overloads Sub LoadProperties()
		Dim sItemType As String
		Try
			' Splits "Type: Name" at the first colon. For "ProcXML: Invoice" the type is "ProcXML"
			' and the trimmed value is "Invoice"; a Nothing Value ends up as an empty type, which
			' matches no case.
			sItemType = CType(Value, String).Split(CType(":", Char))(0)
		Catch
			sItemType = ""
		End Try
		Dim sItemValue As String
		Try
			sItemValue = Mid(Value, InStr(Value, ":") + 1).Trim
		Catch
			sItemValue = ""
		End Try

		Select Case sItemType.ToUpper
			Case "PROCXML"
				Dim oNode As TreeNode
				Dim oDataNode As TreeNode
				Dim oXMLDataNode As TreeNode

				' Only the first "Process" node is searched, and the match ignores case. Setting
				' SelectedNode raises AfterSelect, which enables OK for the found leaf.
				For Each oNode In tvData.Nodes
					If oNode.Tag = "Process" Then
						For Each oDataNode In oNode.Nodes
							If oDataNode.Tag = "Process.XMLFields" Then
								For Each oXMLDataNode In oDataNode.Nodes
									If oXMLDataNode.Text.ToUpper = sItemValue.ToUpper Then
										tvData.SelectedNode = oXMLDataNode
										Exit For
									End If
								Next
								Exit For
							End If
						Next
						Exit Sub
					End If
				Next
		End Select
	End Sub

	Private Sub tvData_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvData.AfterSelect
		Try
			' A plain "Process" tag has no second part, so indexing it throws and the catch
			' disables OK; only "...XMLData" leaves enable it.
			Select Case CStr(tvData.SelectedNode.Tag).Split(CType(".", Char))(1).ToUpper
				Case "XMLDATA"
					cmdOK.Enabled = True
				Case Else
					cmdOK.Enabled = False
			End Select
		Catch
			cmdOK.Enabled = False
		End Try
	End Sub

	Private Sub tvData_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvData.DoubleClick
		If cmdOK.Enabled Then
			cmdOK_Click(tvData, System.EventArgs.Empty)
		End If
	End Sub

	Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

		' In create mode the tree selection is ignored and the dialog always closes with OK, even
		' if creation failed.
		If chkCreate.Checked = True Then
			Value = CreateXMLDataField()
			DialogResult = System.Windows.Forms.DialogResult.OK
			Close()
		Else
			If InStr(tvData.SelectedNode.Tag, ".") > 0 Then
				Select Case CStr(tvData.SelectedNode.Tag).Split(CType(".", Char))(1).ToUpper
					Case "XMLDATA"
						Value = BuildReturnData()
						DialogResult = System.Windows.Forms.DialogResult.OK
						Close()
				End Select
			End If
		End If
	End Sub

	Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
		DialogResult = System.Windows.Forms.DialogResult.Cancel
		Close()
	End Sub

	''' <summary>
	''' Compares the stored schema of the named field with the attachment schema. It strips line
	''' breaks, tabs and spaces and turns double quotes into single quotes, so the constant here is
	''' the same schema written without spaces.
	''' </summary>
	Private Function CheckSchema(ByVal node As TreeNode) As Boolean
        Dim schema As String = "<?xmlversion='1.0'encoding='UTF-8'?><xs:schemaattributeFormDefault='unqualified'elementFormDefault='qualified'xmlns:xs='http://www.w3.org/2001/XMLSchema'><xs:elementname='spsdocuments'><xs:complexType><xs:sequence><xs:elementname='documents'><xs:complexType><xs:sequence><xs:elementname='document'><xs:complexType><xs:sequence><xs:elementname='server'type='xs:string'minOccurs='0'/><xs:elementname='site'type='xs:string'minOccurs='0'/><xs:elementname='workspace'type='xs:string'minOccurs='0'/><xs:elementname='folder'type='xs:string'minOccurs='0'/><xs:elementname='docname'type='xs:string'minOccurs='0'/><xs:elementname='filefullurl'type='xs:string'minOccurs='0'/></xs:sequence></xs:complexType></xs:element></xs:sequence></xs:complexType></xs:element><xs:elementname='procinstid'type='xs:string'minOccurs='0'/><xs:elementname='documentid'type='xs:string'minOccurs='0'/></xs:sequence></xs:complexType></xs:element></xs:schema>"
        Dim res As String
        Select Case node.Tag.split(".")(0)
            Case "Process"
                If SelectedProcess IsNot Nothing Then
                    res = SelectedProcess.XmlFields.Item(node.Text).Schema
                    res = Replace(res, ControlChars.CrLf, "")
                    res = Replace(res, ControlChars.Tab, "")
                    res = Replace(res, " ", "")
                    res = Replace(res, """", "'")
                End If
        End Select
        If res.CompareTo(schema) = 0 Then
            Return True
        Else
            Return False
        End If

    End Function
	Private Sub chkCreate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCreate.CheckedChanged
		' Create mode and picking exclude each other: the tree is disabled and OK enabled while
		' the box is ticked, and the reverse when it is cleared.
		tvData.Enabled = chkCreate.Checked = False
		cmdOK.Enabled = chkCreate.Checked = True
    End Sub

    Private Sub tvData_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvData.MouseUp
        If e.Button = MouseButtons.Right Then
            'Select the node if a node has been selected
            tvData.SelectedNode = tvData.GetNodeAt(New Point(e.X, e.Y))
            If Not tvData.SelectedNode Is Nothing Then
                If tvData.SelectedNode.Tag = "Process" Then
                    mnuAddXMLDataField.Visible = True
                    mnuPopup.Show(tvData, New Point(e.X, e.Y))

                ElseIf tvData.SelectedNode.Tag = "Activity" Then
                    mnuAddXMLDataField.Visible = True
                    mnuPopup.Show(tvData, New Point(e.X, e.Y))

                ElseIf tvData.SelectedNode.Tag = "Process.XMLFields" Then
                    mnuAddXMLDataField.Visible = True
                    mnuPopup.Show(tvData, New Point(e.X, e.Y))

                ElseIf tvData.SelectedNode.Tag = "Activity.XMLFields" Then
                    mnuAddXMLDataField.Visible = True
                    mnuPopup.Show(tvData, New Point(e.X, e.Y))

                Else
                    Exit Sub
                End If
            End If
        End If
    End Sub

    Private Sub mnuAddXMLDataField_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAddXMLDataField.Click
        Try
            Select Case tvData.SelectedNode.Tag
                Case "Process", "Process.XMLFields"
                    ' The process is fetched again by name from the page rather than taken from
                    ' SelectedProcess.
                    Dim oProc As K2Studio.Process = CommonFunctions.GetProcess(_page.Solution, _page.Project, _page.Process)
                    Dim XMLFieldDetails As New XMLFieldDetails(oProc, True, "")
                    If XMLFieldDetails.ShowDialog(Me) = DialogResult.OK Then
                        ' Value is set before reloading so that LoadProperties selects the new
                        ' field in the rebuilt tree.
                        Value = "ProcXML:" & XMLFieldDetails.oXMLField.Name
                        LoadDataFields()
                        LoadProperties()
                    End If
                    XMLFieldDetails.Dispose()
                Case "Activity", "Activity.XMLFields"
                    Dim oAct As K2Studio.Activity = CommonFunctions.GetActivity(_page.Solution, _page.Project, _page.Process, _page.Activity)
                    Dim XMLFieldDetails As New XMLFieldDetails(oAct, True, "")
                    If XMLFieldDetails.ShowDialog(Me) = DialogResult.OK Then
                        ' LoadProperties handles only the PROCXML prefix, so after an activity
                        ' field is added the tree is rebuilt but no node gets selected.
                        Value = "ActXML:" & XMLFieldDetails.oXMLField.Name
                        LoadDataFields()
                        LoadProperties()
                    End If
                    XMLFieldDetails.Dispose()
            End Select
        Catch ex As Exception
            MsgBox(ex.Message())
        End Try
    End Sub
End Class
