' Dialog that lets a user bind a property either to a workflow field picked from a tree or to free
' text, and returns the choice as a string in Value. On Load, LoadDataFields builds the tree from
' the running K2Studio objects named by ParentPage. LoadProperties then parses the incoming Value
' and either preselects the matching node or fills the text box. Each node's Tag string, such as
' "Process.Data" or "K2.Data", drives the popup menu choices, whether OK is enabled and the prefix
' BuildReturnData writes back. The caller sets ParentPage, and optionally Value and hasFolio,
' before showing the form, and reads Value after a DialogResult of OK.
Partial Public Class frmPropertyBindings

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        With Me.imlData.Images
            ' Image indexes set on tree nodes below follow this add order: data.ico is 0,
            ' process.ico 1, activity3.ico 2, xml field.ico 4 and folio.ico 5. Inserting or
            ' reordering icons shifts those indexes.
            .Add(New System.Drawing.Icon(Me.GetType(), "data.ico"))
            .Add(New System.Drawing.Icon(Me.GetType(), "process.ico"))
            .Add(New System.Drawing.Icon(Me.GetType(), "activity3.ico"))
            .Add(New System.Drawing.Icon(Me.GetType(), "k2logo.ico"))
            .Add(New System.Drawing.Icon(Me.GetType(), "xml field.ico"))
            .Add(New System.Drawing.Icon(Me.GetType(), "folio.ico"))
        End With
    End Sub

#End Region

#Region "Declarations..."
    'publics so they can be used in both forms and controls
    Private _page As K2SmartForm
    ''' <summary>
    ''' Binding string passed in and handed back. Bound fields use the form "Prefix: FieldName",
    ''' with prefix ProcData, ProcXML, ActData, ActXML or Proc; any other text is an unbound value.
    ''' </summary>
    Private _value As String
    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal Value As String)
            _value = Value
        End Set
    End Property

    ''' <summary>
    ''' When True, LoadK2Data adds a Folio node under each loaded process; it is read each time the
    ''' tree is rebuilt.
    ''' </summary>
    Private _hasFolio As Boolean = True
    Public Property hasFolio() As Boolean
        Get
            Return _hasFolio
        End Get
        Set(ByVal Value As Boolean)
            _hasFolio = Value
        End Set
    End Property

    ''' <summary>
    ''' Supplies the Solution, Project, Process and Activity names that LoadDataFields and the
    ''' add-field menus use to find the K2Studio objects; LoadDataFields reads its members directly,
    ''' so it has to be set before the form loads.
    ''' </summary>
    Public Property ParentPage() As K2SmartForm
        Get
            Return _page
        End Get
        Set(ByVal Value As K2SmartForm)
            _page = Value
        End Set
    End Property

#End Region

#Region "Load form..."

    ''' <summary>
    ''' Mirrors the current Value in the UI by parsing the prefix and field name, then searching the
    ''' already-built tree for a leaf in the matching category and selecting it, or else treating
    ''' the value as unbound text. Because it only searches existing nodes, LoadDataFields must run
    ''' first.
    ''' </summary>
    Private Sub LoadProperties()
        Dim sDataType As String, sDataField As String

        'try to parse data
        With Me.Value
            Try
                ' The prefix is everything before the first colon; a null Value throws here and
                ' falls back to an empty prefix, which lands in the unbound branch.
                sDataType = Me.Value.Split(":")(0)
            Catch
                sDataType = ""
            End Try
            Try
                ' The field name is everything after the first colon, trimmed, so "ProcData:
                ' Amount" and "ProcData:Amount" both give "Amount". With no colon, InStr returns 0
                ' and Mid starts at 1, so "hello" yields prefix "hello", which is then handled as
                ' unbound text.
                sDataField = Mid(Me.Value, InStr(Me.Value, ":") + 1).Trim
            Catch
                sDataField = ""
            End Try

            ' Prefixes match case-insensitively, and field names are compared case-insensitively
            ' against node text. A bound prefix whose field is not found still checks optBound,
            ' leaving no node selected.
            Select Case sDataType.ToUpper
                Case "PROCDATA"
                    ' Looks only at the first top-level node tagged "Process" and its
                    ' "Process.DataFields" category; each Exit For stops its level after that
                    ' first match.
                    For Each tnProcess As TreeNode In Me.tvData.Nodes
                        If tnProcess.Tag = "Process" Then
                            For Each tnCategory As TreeNode In tnProcess.Nodes
                                If tnCategory.Tag = "Process.DataFields" Then
                                    For Each tnDataField As TreeNode In tnCategory.Nodes
                                        If tnDataField.Text.ToUpper = sDataField.ToUpper Then
                                            Me.tvData.SelectedNode = tnDataField
                                            Exit For
                                        End If
                                    Next
                                    Exit For
                                End If
                            Next
                            Exit For
                        End If
                    Next
                    Me.optBound.Checked = True

                ' Same walk as the PROCDATA case, but over the "Process.XMLFields" category.
                Case "PROCXML"
                    For Each tnProcess As TreeNode In Me.tvData.Nodes
                        If tnProcess.Tag = "Process" Then
                            For Each tnCategory As TreeNode In tnProcess.Nodes
                                If tnCategory.Tag = "Process.XMLFields" Then
                                    For Each tnDataField As TreeNode In tnCategory.Nodes
                                        If tnDataField.Text.ToUpper = sDataField.ToUpper Then
                                            Me.tvData.SelectedNode = tnDataField
                                            Exit For
                                        End If
                                    Next
                                    Exit For
                                End If
                            Next
                            Exit For
                        End If
                    Next
                    Me.optBound.Checked = True

                ' Activity nodes sit one level under a process node, so this searches each
                ' process's children for the first node tagged "Activity" and its
                ' "Activity.DataFields" category. The Exit For after that match ends only the
                ' activity loop, so the outer process loop continues.
                Case "ACTDATA"
                    For Each tnProcess As TreeNode In Me.tvData.Nodes
                        For Each tnActivity As TreeNode In tnProcess.Nodes
                            If tnActivity.Tag = "Activity" Then
                                For Each tnCategory As TreeNode In tnActivity.Nodes
                                    If tnCategory.Tag = "Activity.DataFields" Then
                                        For Each tnDataField As TreeNode In tnCategory.Nodes
                                            If tnDataField.Text.ToUpper = sDataField.ToUpper Then
                                                Me.tvData.SelectedNode = tnDataField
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
                    Me.optBound.Checked = True

                ' Same walk as the ACTDATA case, but over the "Activity.XMLFields" category.
                Case "ACTXML"
                    For Each tnProcess As TreeNode In Me.tvData.Nodes
                        For Each tnActivity As TreeNode In tnProcess.Nodes
                            If tnActivity.Tag = "Activity" Then
                                For Each tnCategory As TreeNode In tnActivity.Nodes
                                    If tnCategory.Tag = "Activity.XMLFields" Then
                                        For Each tnDataField As TreeNode In tnCategory.Nodes
                                            If tnDataField.Text.ToUpper = sDataField.ToUpper Then
                                                Me.tvData.SelectedNode = tnDataField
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
                    Me.optBound.Checked = True

                ' The Proc prefix binds to a process-level node tagged "K2.Data", such as Folio,
                ' matched by its text among each process's direct children; Exit For ends only the
                ' inner loop for that process.
                Case "PROC"
                    For Each tnProcess As TreeNode In Me.tvData.Nodes
                        For Each tnCategory As TreeNode In tnProcess.Nodes
                            If tnCategory.Tag = "K2.Data" Then
                                If tnCategory.Text.ToUpper = sDataField.ToUpper Then
                                    Me.tvData.SelectedNode = tnCategory
                                    Exit For
                                End If
                            End If
                        Next
                    Next
                    Me.optBound.Checked = True

                ' Any other prefix, including an empty one, shows the whole original Value as free
                ' text, so "hello", or "A:B" with an unknown prefix, appears unchanged.
                Case Else 'unbound
                    Me.txtData.Text = Me.Value
                    Me.optUnBound.Checked = True

            End Select
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from the K2Studio objects named by ParentPage. It finds the solution among
    ''' the running instances, then the project, then walks to the process folder. It loads matching
    ''' processes with their Folio, data and XML fields, and adds the named activity's fields. A
    ''' failed solution, project or folder lookup returns before Nodes.Clear, so the tree is left as
    ''' it was.
    ''' </summary>
    Private Sub LoadDataFields()
        Dim iCounter As Integer, sProcessPath() As String
        Dim oProcess As K2Studio.Process, sProcess As String, oProcessDef As Object
        Dim sActivity As String, oActivity As K2Studio.Activity, sSolution As String, sProject As String
        Dim oSolution As K2Studio.Solution, oProject As K2Studio.Project, oProcessFolder As K2Studio.ProcessFolder
        Dim colK2Studios As New Collection, tnProcess As TreeNode, tnActivity As TreeNode

        With Me.ParentPage
            ' Null names are turned into empty strings before they are used as lookup keys and
            ' compared against process and activity names.
            sSolution = IIf(Not .Solution Is Nothing, .Solution, "")
            sProject = IIf(Not .Project Is Nothing, .Project, "")
            sProcess = IIf(Not .Process Is Nothing, .Process, "")
            sActivity = IIf(Not .Activity Is Nothing, .Activity, "")
        End With

        ' The running K2Studio instances come back as a Collection that is indexed by solution
        ' name below; an empty collection skips all loading.
        colK2Studios = K2StudioROT.GetRunningK2Studio()

        If colK2Studios.Count > 0 Then
            Try
                ' A missing key throws, which is caught and turned into Nothing so the rest of the
                ' load is skipped.
                oSolution = CType(colK2Studios.Item(sSolution), K2Studio.Solution)
            Catch
                oSolution = Nothing
            End Try
            If oSolution IsNot Nothing Then
                Try
                    oProject = CType(oSolution.Projects.Item(sProject), K2Studio.Project)
                Catch
                    oProject = Nothing
                End Try
                If oProject IsNot Nothing Then
                    oProcessFolder = oProject.ProcessFolder
                    ' The shared ProcessList is replaced with an empty Collection before
                    ' LoadProcesses runs, and the loop below reads whatever it holds afterward.
                    CommonFunctions.ProcessList = New Collection

                    ' A backslash marks a folder path. For "Folder\Sub\Order" the loop descends
                    ' into Folder and then Sub (indexes 0 to Length-2), processes are loaded from
                    ' Sub, and sProcess becomes "Order" for the name match. A missing folder exits
                    ' without touching the tree.
                    If InStr(sProcess, "\") > 0 Then
                        sProcessPath = sProcess.Split("\")

                        Try
                            For iCounter = 0 To sProcessPath.Length - 2
                                oProcessFolder = oProcessFolder.ProcessFolders.Item(sProcessPath(iCounter))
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
                        ' Clearing here discards the previous tree, which lets the add-field menus
                        ' call this again to show newly added fields.
                        Me.tvData.Nodes.Clear()

                        For Each oProcessDef In CommonFunctions.ProcessList
                            ' Late-bound name match. Every process in the list with this name gets
                            ' its own node, while tnProcess keeps the last one for expanding.
                            If oProcessDef.name = sProcess Then
                                'load physical processes to treeview, keep bk processes here. in the process list there could be more than one
                                oProcess = CType(oProcessDef, K2Studio.Process)

                                ' Children under a process node are added in this order: Folio,
                                ' Data Fields, XML Fields, then any activity node.
                                tnProcess = LoadProcess(oProcess)
                                LoadK2Data(tnProcess)
                                LoadProcessData(oProcess, tnProcess)
                                LoadProcessXML(oProcess, tnProcess)

                                If sActivity Is Nothing Then sActivity = ""

                                If sActivity <> "" Then
                                    Try
                                        ' Only the single activity named by ParentPage is shown.
                                        ' If it cannot be found, the user is told and loading
                                        ' stops, keeping the process nodes already added.
                                        oActivity = oProcess.Activities.Item(sActivity) 'activity
                                    Catch
                                        MsgBox("Could not load activity data for " & sActivity & ".")
                                        Exit Sub
                                    End Try
                                    tnActivity = LoadActivity(oActivity, tnProcess)
                                    LoadActivityData(oActivity, tnActivity)
                                    LoadActivityXML(oActivity, tnActivity)
                                End If
                            End If
                        Next

                        ' Expands the last process and activity nodes created so their fields are
                        ' visible when the dialog opens.
                        If Not tnProcess Is Nothing Then tnProcess.Expand()
                        If Not tnActivity Is Nothing Then tnActivity.Expand()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds a top-level node tagged "Process". The Tag values set here and in the other Load
    ''' helpers are the exact strings that LoadProperties, BuildReturnData and the menu handlers
    ''' test.
    ''' </summary>
    Private Function LoadProcess(ByVal Process As K2Studio.Process) As TreeNode
        If Process IsNot Nothing Then
            Dim tnNode As TreeNode = Me.tvData.Nodes.Add(Process.Name)
            tnNode.Tag = "Process"
            tnNode.ImageIndex = 1
            tnNode.SelectedImageIndex = 1
            Return tnNode
        End If
    End Function

    ''' <summary>
    ''' Adds the activity as a child of the given process node, tagged "Activity" with image index
    ''' 2.
    ''' </summary>
    Private Function LoadActivity(ByVal Activity As K2Studio.Activity, ByVal ProcessNode As TreeNode) As TreeNode
        If Activity IsNot Nothing Then
            Dim tnNode As TreeNode = ProcessNode.Nodes.Add(Activity.Name)
            tnNode.Tag = "Activity"
            tnNode.ImageIndex = 2
            tnNode.SelectedImageIndex = 2
            Return tnNode
        End If
    End Function

    ''' <summary>
    ''' Adds a "Data Fields" category tagged "Process.DataFields", then one "Process.Data" leaf per
    ''' field in index order. Only leaf tags have Data or XMLData as their second part, which is
    ''' what enables OK.
    ''' </summary>
    Private Sub LoadProcessData(ByVal Process As K2Studio.Process, ByVal ProcessNode As TreeNode)
        Dim iCounter As Integer, tnCategoryNode As TreeNode, tnNode As TreeNode, oDataField As K2Studio.DataField

        If Process IsNot Nothing Then
            tnCategoryNode = ProcessNode.Nodes.Add("Data Fields")
            With tnCategoryNode
                .Tag = "Process.DataFields"
                .ImageIndex = 0
                .SelectedImageIndex = 0
            End With

            For iCounter = 0 To Process.DataFields.Count - 1
                oDataField = Process.DataFields.Item(iCounter)
                tnNode = tnCategoryNode.Nodes.Add(oDataField.Name)
                tnNode.Tag = "Process.Data"
                tnNode.ImageIndex = 0
                tnNode.SelectedImageIndex = 0
            Next
        End If
    End Sub

    ''' <summary>
    ''' Counterpart of LoadProcessData for XML fields, with category "Process.XMLFields", leaves
    ''' "Process.XMLData" and image index 4.
    ''' </summary>
    Private Sub LoadProcessXML(ByVal Process As K2Studio.Process, ByVal ProcessNode As TreeNode)
        Dim iCounter As Integer, tnCategoryNode As TreeNode, tnNode As TreeNode, oXMLField As K2Studio.XmlField

        If Process IsNot Nothing Then
            tnCategoryNode = ProcessNode.Nodes.Add("XML Fields")
            With tnCategoryNode
                .Tag = "Process.XMLFields"
                .ImageIndex = 4
                .SelectedImageIndex = 4
            End With

            For iCounter = 0 To Process.XmlFields.Count - 1
                oXMLField = Process.XmlFields.Item(iCounter)
                tnNode = tnCategoryNode.Nodes.Add(oXMLField.Name)
                tnNode.Tag = "Process.XMLData"
                tnNode.ImageIndex = 4
                tnNode.SelectedImageIndex = 4
            Next
        End If
    End Sub

    ''' <summary>
    ''' Activity counterpart of LoadProcessData, tagging the category "Activity.DataFields" and each
    ''' leaf "Activity.Data".
    ''' </summary>
    Private Sub LoadActivityData(ByVal Activity As K2Studio.Activity, ByVal ActivityNode As TreeNode)
        Dim iCounter As Integer, tnCategoryNode As TreeNode, tnNode As TreeNode, oDataField As K2Studio.DataField

        If Activity IsNot Nothing Then
            tnCategoryNode = ActivityNode.Nodes.Add("Data Fields")
            With tnCategoryNode
                .Tag = "Activity.DataFields"
                .ImageIndex = 0
                .SelectedImageIndex = 0
            End With

            For iCounter = 0 To Activity.DataFields.Count - 1
                oDataField = Activity.DataFields.Item(iCounter)
                tnNode = tnCategoryNode.Nodes.Add(oDataField.Name)
                tnNode.Tag = "Activity.Data"
                tnNode.ImageIndex = 0
                tnNode.SelectedImageIndex = 0
            Next
        End If
    End Sub

    ''' <summary>
    ''' Activity counterpart of LoadProcessXML, with category "Activity.XMLFields" and leaves
    ''' "Activity.XMLData".
    ''' </summary>
    Private Sub LoadActivityXML(ByVal Activity As K2Studio.Activity, ByVal ActivityNode As TreeNode)
        Dim iCounter As Integer, tnCategoryNode As TreeNode, tnNode As TreeNode, oXMLField As K2Studio.XmlField

        If Activity IsNot Nothing Then
            tnCategoryNode = ActivityNode.Nodes.Add("XML Fields")
            With tnCategoryNode
                .Tag = "Activity.XMLFields"
                .ImageIndex = 4
                .SelectedImageIndex = 4
            End With

            For iCounter = 0 To Activity.XmlFields.Count - 1
                oXMLField = Activity.XmlFields.Item(iCounter)
                tnNode = tnCategoryNode.Nodes.Add(oXMLField.Name)
                tnNode.Tag = "Activity.XMLData"
                tnNode.ImageIndex = 4
                tnNode.SelectedImageIndex = 4
            Next
        End If
    End Sub

    ''' <summary>
    ''' The Folio node's "K2.Data" tag splits into K2 and Data, so BuildReturnData turns it into
    ''' "Proc: Folio" and LoadProperties maps the Proc prefix back to it.
    ''' </summary>
    Private Sub LoadK2Data(ByVal ProcessNode As TreeNode)
        If Me.hasFolio Then
            Dim tnNode As TreeNode = ProcessNode.Nodes.Add("Folio")
            tnNode.Tag = "K2.Data"
            tnNode.ImageIndex = 5
            tnNode.SelectedImageIndex = 5
        End If
    End Sub

    ''' <summary>
    ''' The tree must exist before LoadProperties searches it for the node to preselect.
    ''' </summary>
    Private Sub PropertyBindings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.LoadDataFields()
        Me.LoadProperties()
        Me.Refresh()
    End Sub

#End Region

#Region "Gather return data..."
    ''' <summary>
    ''' Turns the selection into the binding string by splitting the node Tag at the dot. For
    ''' example, "Activity.XMLData" on a node named "Items" gives "ActXML: Items", and "K2.Data" on
    ''' Folio gives "Proc: Folio". When optBound is off, the trimmed text box content is returned
    ''' instead. A Tag with no dot makes index (1) throw, and callers catch it and show the message.
    ''' </summary>
    Private Function BuildReturnData() As String
        Dim sDataID As String, sDataType As String
        If Me.optBound.Checked Then
            sDataType = Me.tvData.SelectedNode.Tag.split(".")(0)
            sDataID = Me.tvData.SelectedNode.Tag.split(".")(1)

            Select Case Me.tvData.SelectedNode.Tag.split(".")(0)
                Case "Process"
                    Select Case sDataID
                        Case "Data"
                            Return "ProcData: " & Me.tvData.SelectedNode.Text
                        Case "XMLData"
                            Return "ProcXML: " & Me.tvData.SelectedNode.Text
                    End Select

                Case "Activity"
                    Select Case sDataID
                        Case "Data"
                            Return "ActData: " & Me.tvData.SelectedNode.Text
                        Case "XMLData"
                            Return "ActXML: " & Me.tvData.SelectedNode.Text
                    End Select

                Case "K2"
                    Select Case sDataID
                        Case "Data"
                            Return "Proc: " & Me.tvData.SelectedNode.Text
                    End Select
            End Select
        Else 'unbound
            Return Me.txtData.Text.Trim
        End If
    End Function

    ''' <summary>
    ''' OK is enabled only for leaves whose Tag second part is Data or XMLData, including the Folio
    ''' "K2.Data" node. Category tags such as "Process.DataFields" disable it. Top-level tags with
    ''' no dot throw on the index, and the Catch disables it as well.
    ''' </summary>
    Private Sub tvData_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvData.AfterSelect
        Try
            Dim sDataType As String = Me.tvData.SelectedNode.Tag.split(".")(1).ToUpper
            Select Case sDataType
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
    ''' Double-clicking a field leaf accepts it the same way OK does; double-clicks on other nodes,
    ''' or with nothing selected, fall through the outer Catch and do nothing.
    ''' </summary>
    Private Sub tvData_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvData.DoubleClick
        Dim sDataType As String
        Try
            sDataType = Me.tvData.SelectedNode.Tag.split(".")(1).ToUpper
            Select Case sDataType
                Case "DATA", "XMLDATA"
                    Try
                        Me.Value = BuildReturnData()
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
    ''' Turning bound mode off disables the tree and clears its selection, so switching back starts
    ''' with OK disabled until a node is picked.
    ''' </summary>
    Private Sub optBound_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optBound.CheckedChanged
        Me.tvData.Enabled = Me.optBound.Checked
        If Not Me.optBound.Checked Then Me.tvData.SelectedNode = Nothing
        If Me.tvData.SelectedNode Is Nothing Then
            Me.cmdOK.Enabled = False
        Else
            Me.cmdOK.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Free text needs no tree selection, so OK is enabled whenever this option changes.
    ''' </summary>
    Private Sub optUnBound_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optUnBound.CheckedChanged
        Me.pnlUnBound.Enabled = Me.optUnBound.Checked
        Me.cmdOK.Enabled = True
    End Sub

    ''' <summary>
    ''' Cancel leaves Value as it stands, which includes any change already made by the add-field
    ''' menus.
    ''' </summary>
    Private Sub cmdCancel_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Value is written only when BuildReturnData succeeds; on an exception the message is shown
    ''' and the dialog stays open.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim ex As Exception
        Try
            Me.Value = BuildReturnData()
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region

#Region "Add data..."
    ''' <summary>
    ''' A right-click first selects the node under the pointer, because the menu handlers read
    ''' SelectedNode. The popup then offers only the field kinds that fit that node.
    ''' </summary>
    Private Sub tvData_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvData.MouseUp
        Dim bDisplay As Boolean

        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            Me.tvData.SelectedNode = Me.tvData.GetNodeAt(New System.Drawing.Point(e.X, e.Y))
            If Not Me.tvData.SelectedNode Is Nothing Then
                Select Case Me.tvData.SelectedNode.Tag
                    Case "Process", "Activity"
                        Me.mnuAddDataField.Visible = True
                        Me.mnuAddXMLDataField.Visible = True
                        bDisplay = True
                    Case "Process.XMLFields", "Activity.XMLFields"
                        Me.mnuAddDataField.Visible = False
                        Me.mnuAddXMLDataField.Visible = True
                        bDisplay = True
                    Case "Process.DataFields", "Activity.DataFields"
                        Me.mnuAddDataField.Visible = True
                        Me.mnuAddXMLDataField.Visible = False
                        bDisplay = True
                    Case Else
                        bDisplay = False
                        ' Field leaves and the Folio node get no popup.
                        Exit Sub
                End Select

                If bDisplay Then Me.mnuPopup.Show(Me.tvData, New System.Drawing.Point(e.X, e.Y))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens DataFieldDetails for the process or activity named by ParentPage. On OK it points
    ''' Value at the new field, rebuilds the tree and reselects through LoadProperties, so the new
    ''' field appears highlighted. The prefix written here has no space after the colon, and
    ''' LoadProperties trims the field name, so it parses the same as BuildReturnData's spaced form.
    ''' </summary>
    Private Sub mnuAddDataField_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAddDataField.Click
        Dim fDetails As DataFieldDetails, oProcess As K2Studio.Process, oActivity As K2Studio.Activity
        Try
            Select Case Me.tvData.SelectedNode.Tag
                Case "Process", "Process.DataFields"
                    'display add process data field
                    oProcess = CommonFunctions.GetProcess(_page.Solution, _page.Project, _page.Process)
                    If oProcess IsNot Nothing Then
                        fDetails = New DataFieldDetails(oProcess, True, "")
                        If fDetails.ShowDialog(Me) = DialogResult.OK Then
                            Me.Value = "ProcData:" & fDetails.oDataField.Name
                            Me.LoadDataFields()
                            Me.LoadProperties()
                        End If
                        ' A form shown with ShowDialog is not disposed when it closes, so it is
                        ' disposed here explicitly.
                        fDetails.Dispose()
                    End If
                Case "Activity", "Activity.DataFields"
                    'display add activity data field
                    oActivity = CommonFunctions.GetActivity(_page.Solution, _page.Project, _page.Process, _page.Activity)

                    If oActivity IsNot Nothing Then
                        fDetails = New DataFieldDetails(oActivity, True, "")
                        If fDetails.ShowDialog(Me) = DialogResult.OK Then
                            Me.Value = "ActData:" & fDetails.oDataField.Name
                            Me.LoadDataFields()
                            Me.LoadProperties()
                        End If
                        fDetails.Dispose()
                    End If
            End Select
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as mnuAddDataField, using XMLFieldDetails and the ProcXML or ActXML prefix; any
    ''' exception, including one from having no selected node, is shown in a message box.
    ''' </summary>
    Private Sub mnuAddXMLDataField_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAddXMLDataField.Click
        Dim fDetails As XMLFieldDetails, oProcess As K2Studio.Process, oActivity As K2Studio.Activity
        Try
            Select Case Me.tvData.SelectedNode.Tag
                Case "Process", "Process.XMLFields"
                    'display add process XML field
                    oProcess = CommonFunctions.GetProcess(_page.Solution, _page.Project, _page.Process)
                    fDetails = New XMLFieldDetails(oProcess, True, "")
                    If fDetails.ShowDialog(Me) = DialogResult.OK Then
                        Me.Value = "ProcXML:" & fDetails.oXMLField.Name
                        Me.LoadDataFields()
                        Me.LoadProperties()
                    End If
                    fDetails.Dispose()
                Case "Activity", "Activity.XMLFields"
                    'display add activity XML field
                    oActivity = CommonFunctions.GetActivity(_page.Solution, _page.Project, _page.Process, _page.Activity)
                    fDetails = New XMLFieldDetails(oActivity, True, "")
                    If fDetails.ShowDialog(Me) = DialogResult.OK Then
                        Me.Value = "ActXML:" & fDetails.oXMLField.Name
                        Me.LoadDataFields()
                        Me.LoadProperties()
                    End If
                    fDetails.Dispose()
            End Select
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region

End Class
