' Lets the user pick a process or activity field for a data binding, from a tree view filled from
' the running K2 Studio. On load, LoadDataFields builds the tree from the parent page's Solution,
' Project, Process and Activity. LoadProperties then selects the node named by the incoming Value.
' Every node carries a Tag of the form "Owner.Kind", and the selection, OK, context-menu and
' return-string code all branch on it. OK writes a binding string back into Value and closes with
' DialogResult.OK. The context menu adds a field through a details dialog and then rebuilds the
' tree.
Imports SourceCode.K2Studio.ProcessTypes.Client
Public Class frmData

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The order of these icons sets the ImageIndex values used by the node builders below: 0
        ' for data fields, 1 for processes, 2 for activities, 4 for XML fields and 5 for the
        ' folio. Reordering them would put the wrong icon on those nodes.
        With imlData.Images
            .Add(New Icon(Me.GetType(), "data.ico"))    '0
            .Add(New Icon(Me.GetType(), "process.ico")) '1
            .Add(New Icon(Me.GetType(), "activity3.ico")) '2
            .Add(New Icon(Me.GetType(), "k2logo.ico"))  '3
            .Add(New Icon(Me.GetType(), "xml field.ico")) '4
            .Add(New Icon(Me.GetType(), "folio.ico")) '5
        End With

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' The tree must be fully built before LoadProperties runs, because LoadProperties can only
    ''' select a node that already exists.
    ''' </summary>
    Private Sub frmData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.LoadDataFields()
        Me.LoadProperties()

        Me.Refresh()
    End Sub
    ''' <summary>
    ''' This must be set before load. If it is Nothing, ToUpper throws during loading and the Catch
    ''' shows a message and stops the tree after the folio node.
    ''' </summary>
    Public Property ControlName() As String
        Get
            Return _controlname
        End Get
        Set(ByVal Value As String)
            _controlname = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds two things. On entry it is the current binding, such as "ProcData: Amount", which
    ''' LoadProperties preselects. After OK it holds the string built by BuildReturnData. The
    ''' add-field menus also overwrite it with the new field, so that field gets selected.
    ''' </summary>
    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal Value As String)
            _value = Value
        End Set
    End Property

    Private _value As String                'Returned value
    Private _page As K2SmartForm
    ''' <summary>
    ''' Set by the caller before load. When True, LoadK2Data adds a Folio node under each process
    ''' node.
    ''' </summary>
    Private _hasFolio As Boolean
    Private _controlname As String

    Public Property ParentPage() As K2SmartForm
        Get
            Return _page
        End Get
        Set(ByVal Value As K2SmartForm)
            _page = Value
        End Set
    End Property

    Public Property hasFolio() As Boolean
        Get
            Return Me._hasFolio
        End Get
        Set(ByVal value As Boolean)
            Me._hasFolio = value
        End Set
    End Property

    ''' <summary>
    ''' Loads the Datafields of the process into the treeview
    ''' </summary>
    Private Sub LoadDataFields()
        Dim processes As New Collection
        Dim proc As Object
        Dim tnProc As TreeNode, tnAct As TreeNode, tn As TreeNode
        Dim iProc As K2Studio.Process
        Dim iAct As K2Studio.Activity
        Dim arVersion() As String
        Dim i As Integer
        'Clear n populate the treeview
        Me.tvData.Nodes.Clear()

        'get node details
        With Me.ParentPage
            ' Missing page values become empty strings, so the lookups below fail to match instead
            ' of throwing on Nothing.
            Dim sol As String = CType(IIf(.Solution Is Nothing, "", .Solution), String)
            Dim pro As String = CType(IIf(.Project Is Nothing, "", .Project), String)
            Dim proctag As String = CType(IIf(.Process Is Nothing, "", .Process), String)
            Dim act As String = CType(IIf(.Activity Is Nothing, "", .Activity), String)
            Try
                ' The result is treated as a collection of open solutions keyed by solution name.
                ' When it is empty, the tree stays empty.
                processes = K2StudioROT.GetRunningK2Studio()

                'Get open K2 Studio proc
                If processes.Count > 0 Then

                    'Find the given process
                    Dim objSolution As K2Studio.Solution
                    Dim objProject As K2Studio.Project
                    Dim rootProcFolder As K2Studio.ProcessFolder
                    Dim sProcName As String
                    Try
                        ' An unknown key throws, so the Catch turns a missing solution into
                        ' Nothing, and the tree is left empty without a message.
                        objSolution = processes(sol)
                    Catch
                        objSolution = Nothing
                    End Try

                    If Not objSolution Is Nothing Then

                        Try
                            objProject = objSolution.Projects.Item(pro)
                        Catch
                            objProject = Nothing
                        End Try

                        If Not objProject Is Nothing Then

                            rootProcFolder = objProject.ProcessFolder


                            ' The shared list is reset here so that entries from an earlier call
                            ' cannot be matched by the loop below.
                            CommonFunctions.ProcessList = New Collection
                            ' A process tag may be a folder path. For "Finance\Approvals\Expense",
                            ' the split gives three parts. The loop walks "Finance" and then
                            ' "Approvals" (indexes 0 to Length-2), and proctag becomes "Expense"
                            ' for the name match.
                            If InStr(proctag, "\") > 0 Then
                                Dim arFolders() As String = proctag.Split("\"c)
                                For i = 0 To arFolders.Length - 2
                                    ' Any failure while walking folders ends in the Catch, which
                                    ' shows a message with the tree still empty.
                                    rootProcFolder = rootProcFolder.ProcessFolders().Item(arFolders(i))
                                Next
                                CommonFunctions.LoadProcesses(rootProcFolder)
                                proctag = arFolders(arFolders.Length - 1)
                            Else
                                CommonFunctions.LoadProcesses(rootProcFolder)
                            End If

                            If Not CommonFunctions.ProcessList Is Nothing Then
                                ' Every process in the list whose name equals the tag gets its own
                                ' node. tnProc keeps the last one, and only that node is expanded
                                ' at the end.
                                For Each proc In CommonFunctions.ProcessList
                                    If proc.name = proctag Then 'if its the given process
                                        iProc = proc

                                        'add process node
                                        tnProc = LoadProcess(iProc)

                                        'add K2 object data fields and child nodes
                                        Me.LoadK2Data(tnProc)

                                        'add data fields and child nodes
                                        Select Case Me.ControlName.ToUpper
                                            Case "K2DATAGRID", "K2LISTBOX", "K2CHECKBOXLIST", "K2DOCATTACHMENT"

                                                Me.LoadProcessXML(iProc, tnProc)

                                            Case Else
                                                'chekc if the control is prop ctrl if yes we need to load only xml fields in propertybox
                                                Me.LoadProcessData(iProc, tnProc)
                                                Me.LoadProcessXML(iProc, tnProc)

                                        End Select
                                        'load activity data
                                        If act Is Nothing Then act = ""
                                        ' The activity branch runs only when the page names an
                                        ' activity. The activity node is nested under the process
                                        ' node just built.
                                        If Not act = "" Then
                                            Try
                                                iAct = iProc.Activities.Item(act)
                                            Catch
                                                ' Exit Sub leaves the process node in place but
                                                ' unexpanded. The form's Load handler still calls
                                                ' LoadProperties afterwards.
                                                MsgBox("Could not load activity data for " & act & ".")
                                                Exit Sub
                                            End Try

                                            tnAct = LoadActivity(iAct, tnProc)

                                            ' Applies the same control split as for the process:
                                            ' list-type controls show XML fields only.
                                            Select Case Me.ControlName.ToUpper
                                                Case "K2DATAGRID", "K2LISTBOX", "K2CHECKBOXLIST", "K2DOCATTACHMENT"

                                                    Me.LoadActivityXML(iAct, tnAct)
                                                Case Else
                                                    'chekc if the control is prop ctrl if yes we need to load only xml fields in propertybox
                                                    Me.LoadActivityData(iAct, tnAct)
                                                    Me.LoadActivityXML(iAct, tnAct)
                                            End Select
                                        End If
                                    End If
                                Next

                                'expand treeview
                                If Not tnProc Is Nothing Then tnProc.Expand()
                                If Not tnAct Is Nothing Then tnAct.Expand()
                            End If
                        End If
                    End If

                End If

            Catch ex As Exception
                ' Any failure left uncaught above, such as a missing folder in the path, ends
                ' here. The tree keeps whatever nodes were added before the failure.
                MsgBox(ex.Message)
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Loads a given process
    ''' </summary>
    Private Function LoadProcess(ByVal Process As K2Studio.Process) As TreeNode
        Dim n As TreeNode

        If Not Process Is Nothing Then
            'process name and icon
            n = Me.tvData.Nodes.Add(Process.Name)
            With n
                .Tag = "Process"
                .ImageIndex = 1
                .SelectedImageIndex = 1
            End With

            Return n
        End If
    End Function

    ''' <summary>
    ''' Loads a given activity
    ''' </summary>
    Private Function LoadActivity(ByVal Activity As K2Studio.Activity, ByVal ProcessNode As TreeNode) As TreeNode
        Dim n As TreeNode

        If Not Activity Is Nothing Then
            'activity name and icon
            n = ProcessNode.Nodes.Add(Activity.Name)
            With n
                .Tag = "Activity"
                .ImageIndex = 2
                .SelectedImageIndex = 2
            End With

            Return n
        End If
    End Function

    ''' <summary>
    ''' Load the data fields for the given process
    ''' </summary>
    Private Sub LoadProcessData(ByVal Process As K2Studio.Process, ByVal ProcessNode As TreeNode)
        Dim Field As K2Studio.DataField
        Dim i As Integer
        Dim n, nc As TreeNode

        If Not Process Is Nothing Then
            n = ProcessNode.Nodes.Add("Data Fields")
            With n
                .Tag = "Process.DataFields"
                .ImageIndex = 0
                .SelectedImageIndex = 0
            End With

            For i = 0 To Process.DataFields.Count - 1
                Field = Process.DataFields.Item(i)
                nc = n.Nodes.Add(Field.Name)
                With nc
                    .Tag = "Process.Data"
                    .ImageIndex = 0
                    .SelectedImageIndex = 0
                End With
            Next
        End If

    End Sub

    ''' <summary>
    ''' Load the XML fields for the given process
    ''' </summary>
    Private Sub LoadProcessXML(ByVal Process As K2Studio.Process, ByVal ProcessNode As TreeNode)
        Dim Field As K2Studio.XmlField
        Dim i As Integer
        Dim n, nc As TreeNode

        If Not Process Is Nothing Then
            n = ProcessNode.Nodes.Add("XML Fields")
            With n
                .Tag = "Process.XMLFields"
                .ImageIndex = 4
                .SelectedImageIndex = 4
            End With

            For i = 0 To Process.XmlFields.Count - 1
                Field = Process.XmlFields.Item(i)
                nc = n.Nodes.Add(Field.Name)
                With nc
                    .Tag = "Process.XMLData"
                    .ImageIndex = 4
                    .SelectedImageIndex = 4
                End With
            Next
        End If
    End Sub


    ''' <summary>
    ''' Load data fields for a given activity
    ''' </summary>
    Private Sub LoadActivityData(ByVal Activity As K2Studio.Activity, ByVal ActivityNode As TreeNode)
        Dim Field As K2Studio.DataField
        Dim i As Integer
        Dim n, nc As TreeNode

        If Not Activity Is Nothing Then
            n = ActivityNode.Nodes.Add("Data Fields")
            With n
                .Tag = "Activity.DataFields"
                .ImageIndex = 0
                .SelectedImageIndex = 0
            End With

            For i = 0 To Activity.DataFields.Count - 1
                Field = Activity.DataFields.Item(i)
                nc = n.Nodes.Add(Field.Name)
                nc.Tag = "Activity.Data"
                nc.ImageIndex = 0
                nc.SelectedImageIndex = 0
            Next
        End If
    End Sub

    ''' <summary>
    ''' Load XML fields for a given activity
    ''' </summary>
    Private Sub LoadActivityXML(ByVal Activity As K2Studio.Activity, ByVal ActivityNode As TreeNode)
        Dim Field As K2Studio.XmlField
        Dim i As Integer
        Dim n, nc As TreeNode

        If Not Activity Is Nothing Then
            n = ActivityNode.Nodes.Add("XML Fields")
            With n
                .Tag = "Activity.XMLFields"
                .ImageIndex = 4
                .SelectedImageIndex = 4
            End With

            For i = 0 To Activity.XmlFields.Count - 1
                Field = Activity.XmlFields.Item(i)
                nc = n.Nodes.Add(Field.Name)
                nc.Tag = "Activity.XMLData"
                nc.ImageIndex = 4
                nc.SelectedImageIndex = 4
            Next
        End If


    End Sub

    ''' <summary>
    ''' The folio is a single leaf directly under the process node. Its tag "K2.Data" makes it
    ''' selectable and maps it to "Proc: Folio".
    ''' </summary>
    Private Sub LoadK2Data(ByVal ProcessNode As TreeNode)
        Dim nf As TreeNode
        If Me.hasFolio Then
            'folio data
            nf = ProcessNode.Nodes.Add("Folio")
            nf.Tag = "K2.Data"
            nf.ImageIndex = 5
            nf.SelectedImageIndex = 5
        End If


    End Sub

    ''' <summary>
    ''' Creates the databinding string from the selected node in the treeview
    ''' </summary>
    ''' <returns>Returns the databinding string</returns>
    Private Function BuildReturnData() As String
        Dim s1, s2 As String
        Dim sVal As String

        s1 = CType(Me.tvData.SelectedNode.Tag.split(".")(0).ToUpper, String)
        s2 = CType(Me.tvData.SelectedNode.Tag.split(".")(1).ToUpper, String)

        Select Case s1
            Case "PROCESS"
                'data field is selected
                If s2 = "DATA" Then
                    sVal = "ProcData: " & Me.tvData.SelectedNode.Text
                ElseIf s2 = "XMLDATA" Then
                    'xml field is selected
                    sVal = "ProcXML: " & Me.tvData.SelectedNode.Text
                End If
            Case "ACTIVITY"
                'data field is selected
                If s2 = "DATA" Then
                    sVal = "ActData: " & Me.tvData.SelectedNode.Text
                ElseIf s2 = "XMLDATA" Then
                    'xml field is selected
                    sVal = "ActXML: " & Me.tvData.SelectedNode.Text
                End If
            Case "K2"
                'data field is selected
                If s2 = "DATA" Then
                    sVal = "Proc: " & Me.tvData.SelectedNode.Text

                End If
        End Select

        Return sVal
    End Function

    ''' <summary>
    ''' Turns Value back into a selection, the reverse of BuildReturnData. Nodes are matched
    ''' case-insensitively. Selecting a node raises AfterSelect, which enables OK.
    ''' </summary>
    Private Sub LoadProperties()
        Dim sType As String         'Type of passed value
        Dim sProp As String         'name of passed property
        Dim ndProcess As TreeNode
        Dim ndParent As TreeNode
        Dim nd As TreeNode
        Dim ndField As TreeNode

        'Split the datafield
        Dim itm As String = Me.Value
        'Get type of data field
        Try
            ' A Nothing Value throws here, and the Catch sets the type to "", which falls to Case
            ' Else, so nothing is selected.
            sType = itm.Split(":")(0)
        Catch ex As Exception
            sType = ""
        End Try
        'get the name of the data field
        Try
            ' Takes everything after the first colon and trims it, so "ProcData: Amount" and
            ' "ProcData:Amount" both give "Amount". With no colon, InStr returns 0, so Mid starts
            ' at 1. "Amount" then gives type "Amount", which matches no case.
            sProp = Mid(itm, InStr(itm, ":") + 1).Trim
        Catch ex As Exception
            sProp = ""
        End Try
        'Select the item. 
        Select Case sType.ToUpper
            Case "PROCDATA"
                'process data item
                For Each ndProcess In Me.tvData.Nodes
                    If (ndProcess.Tag = "Process") Then
                        'locate the datafields node
                        For Each ndParent In ndProcess.Nodes
                            If ndParent.Tag = "Process.DataFields" Then
                                'loop through all the child items in datafields node
                                'and look for the datafield
                                For Each nd In ndParent.Nodes
                                    If nd.Text.ToUpper = sProp.ToUpper Then
                                        'found it so select it
                                        Me.tvData.SelectedNode = nd
                                        Exit For
                                    End If
                                Next
                                Exit For
                            End If
                        Next
                        Exit For
                    End If
                Next
            Case "PROCXML"
                'process xml item
                For Each ndProcess In Me.tvData.Nodes
                    If (ndProcess.Tag = "Process") Then
                        'locate the datafields node
                        For Each ndParent In ndProcess.Nodes
                            If ndParent.Tag = "Process.XMLFields" Then
                                'loop through all the child items in datafields node
                                'and look for the datafield
                                For Each nd In ndParent.Nodes
                                    If nd.Text.ToUpper = sProp.ToUpper Then
                                        'found it so select it
                                        Me.tvData.SelectedNode = nd
                                        Exit For
                                    End If
                                Next
                                Exit For
                            End If
                        Next
                        Exit For
                    End If
                Next
            ' Activity nodes are looked for one level under each root. The outer loop has no Exit
            ' For, so with several process roots, the last match found stays selected.
            Case "ACTDATA"
                'activity data
                For Each ndProcess In Me.tvData.Nodes
                    For Each ndParent In ndProcess.Nodes
                        If (ndParent.Tag = "Activity") Then
                            'locate the datafields node
                            For Each nd In ndParent.Nodes
                                If nd.Tag = "Activity.DataFields" Then
                                    'loop through all the child items in datafields node
                                    'and look for the datafield
                                    For Each ndField In nd.Nodes
                                        If ndField.Text.ToUpper = sProp.ToUpper Then
                                            'found it so select it
                                            Me.tvData.SelectedNode = ndField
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
            Case "ACTXML"
                'activity data
                For Each ndProcess In Me.tvData.Nodes
                    For Each ndParent In ndProcess.Nodes
                        If (ndParent.Tag = "Activity") Then
                            'locate the datafields node
                            For Each nd In ndParent.Nodes
                                If nd.Tag = "Activity.XMLFields" Then
                                    'loop through all the child items in datafields node
                                    'and look for the datafield
                                    For Each ndField In nd.Nodes
                                        If ndField.Text.ToUpper = sProp.ToUpper Then
                                            'found it so select it
                                            Me.tvData.SelectedNode = ndField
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
            ' The folio is matched by its text under each root. Exit For leaves only the inner
            ' loop.
            Case "PROC"
                'locate the datafields node
                For Each ndProcess In Me.tvData.Nodes
                    For Each n As TreeNode In ndProcess.Nodes
                        'loop through all the child items in datafields node
                        'and look for the datafield
                        If n.Tag = "K2.Data" Then
                            If n.Text.ToUpper = sProp.ToUpper Then
                                Me.tvData.SelectedNode = n
                                Exit For
                            End If
                        End If
                    Next
                Next
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' OK is enabled only for leaf field nodes, whose tag suffix is "Data" or "XMLData". A tag with
    ''' no dot, such as "Process", throws on index 1, and the Catch disables OK.
    ''' </summary>
    Private Sub tvData_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvData.AfterSelect
        Dim s1, s2 As String
        'check if datafield is selected,
        'if not disable the OK button
        Try
            s1 = CType(Me.tvData.SelectedNode.Tag.split(".")(1).ToUpper, String)

            'If not data field up the s1
            Select Case s1
                Case "DATA", "XMLDATA"
                    cmdOK.Enabled = True
                Case Else
                    cmdOK.Enabled = False
            End Select
        Catch
            cmdOK.Enabled = False
        End Try

    End Sub

    Private Sub tvData_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvData.DoubleClick
        ' Reuses the OK path so a double-click accepts only nodes that AfterSelect already
        ' allowed.
        If Me.cmdOK.Enabled Then cmdOK_Click(Me.tvData, EventArgs.Empty)
    End Sub

    'Click on the OK button
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim s1 As String
        ' InStr guards against tags with no dot before the split, so clicks on process, activity
        ' or group nodes do nothing.
        If Me.tvData.SelectedNode Is Nothing Then Exit Sub
        If InStr(Me.tvData.SelectedNode.Tag, ".") > 0 Then
            'check if datafield is selected,
            'if so assign field name and close
            s1 = CType(Me.tvData.SelectedNode.Tag.split(".")(1).ToUpper, String)
            'If not data field up the s1
            Select Case s1
                Case "DATA", "XMLDATA"

                    'Return link
                    Me.Value = Me.BuildReturnData
                    ' Setting DialogResult tells the caller to read Value. Cancel leaves Value as
                    ' it was or as the add-field menus last set it.
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
            End Select
        End If


    End Sub
    'Click on Cancel
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' A right-click first moves the selection to the node under the pointer, which also updates OK
    ''' through AfterSelect. The menu items shown depend on that node's tag. Field leaves, the
    ''' folio, and empty space get no menu.
    ''' </summary>
    Private Sub tvData_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvData.MouseUp
        If e.Button = MouseButtons.Right Then
            Dim bEnable As Boolean

            Me.tvData.SelectedNode = Me.tvData.GetNodeAt(New System.Drawing.Point(e.X, e.Y))

            If Not Me.tvData.SelectedNode Is Nothing Then
                Select Case Me.tvData.SelectedNode.Tag
                    Case "Process", "Activity"
                        Me.mnuAddDataField.Visible = True
                        Me.mnuAddXMLDataField.Visible = True
                        bEnable = True

                    Case "Process.XMLFields", "Activity.XMLFields"
                        Me.mnuAddDataField.Visible = False
                        Me.mnuAddXMLDataField.Visible = True
                        bEnable = True

                    Case "Process.DataFields", "Activity.DataFields"
                        Me.mnuAddDataField.Visible = True
                        Me.mnuAddXMLDataField.Visible = False
                        bEnable = True

                    Case Else
                        bEnable = False

                End Select

                If bEnable Then
                    Me.mnuPopup.Show(Me.tvData, New System.Drawing.Point(e.X, e.Y))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reached from the context menu on a process or activity node or its "Data Fields" group. The
    ''' field is created through a dialog on the object looked up from the parent page's names. On
    ''' OK, Value is set to the new field and the tree is rebuilt, so the new field ends up
    ''' selected.
    ''' </summary>
    Private Sub mnuAddDataField_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAddDataField.Click
        Dim iProc As K2Studio.Process
        Dim iAct As K2Studio.Activity
        Dim f As DataFieldDetails

        Try
            Select Case Me.tvData.SelectedNode.Tag
                Case "Process", "Process.DataFields"
                    iProc = CommonFunctions.GetProcess(Me._page.Solution, Me._page.Project, Me._page.Process)

                    If Not iProc Is Nothing Then
                        'base form
                        f = New DataFieldDetails(iProc, True, "")
                        'show dialog
                        If f.ShowDialog(Me) = DialogResult.OK Then
                            'reload full list of fields
                            Me.Value = "ProcData:" & f.oDataField.Name
                            ' The whole tree is rebuilt rather than one node added, so the new
                            ' field comes from the process itself. LoadProperties then selects it
                            ' through the Value set just above.
                            Me.LoadDataFields()
                            Me.LoadProperties()
                        End If
                        f.Dispose()
                    End If

                Case "Activity", "Activity.DataFields"
                    ' The activity is looked up by the page's names, not from the clicked node.
                    ' This matches the way LoadDataFields builds one activity node from the page.
                    iAct = CommonFunctions.GetActivity(Me._page.Solution, Me._page.Project, Me._page.Process, Me._page.Activity)

                    If Not iAct Is Nothing Then
                        'base form
                        f = New DataFieldDetails(iAct, True, "")
                        'show dialog
                        If f.ShowDialog(Me) = DialogResult.OK Then
                            'reload full list of fields
                            Me.Value = "ActData:" & f.oDataField.Name
                            Me.LoadDataFields()
                            Me.LoadProperties()

                        End If
                        f.Dispose()
                    End If
            End Select
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' The XML counterpart of mnuAddDataField_Click. It is reached from process or activity nodes
    ''' or their "XML Fields" groups. It sets Value to a "ProcXML:" or "ActXML:" string before
    ''' rebuilding the tree, so the new XML field is selected.
    ''' </summary>
    Private Sub mnuAddXMLDataField_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAddXMLDataField.Click
        Dim iProc As K2Studio.Process
        Dim iAct As K2Studio.Activity
        Dim f As XMLFieldDetails

        Try
            Select Case Me.tvData.SelectedNode.Tag
                Case "Process", "Process.XMLFields"
                    iProc = CommonFunctions.GetProcess(Me._page.Solution, Me._page.Project, Me._page.Process)
                    'base form
                    f = New XMLFieldDetails(iProc, True, "")
                    'show dialog
                    If f.ShowDialog(Me) = DialogResult.OK Then
                        'reload full list of fields
                        Me.Value = "ProcXML:" & f.oXMLField.Name
                        ' LoadProperties reads the Value set just above and selects the new XML
                        ' field by name, matching case-insensitively.
                        Me.LoadDataFields()
                        Me.LoadProperties()

                    End If
                    f.Dispose()

                Case "Activity", "Activity.XMLFields"
                    iAct = CommonFunctions.GetActivity(Me._page.Solution, Me._page.Project, Me._page.Process, Me._page.Activity)
                    'base form
                    f = New XMLFieldDetails(iAct, True, "")
                    'show dialog
                    If f.ShowDialog(Me) = DialogResult.OK Then
                        'reload full list of fields
                        Me.Value = "ActXML:" & f.oXMLField.Name
                        Me.LoadDataFields()
                        Me.LoadProperties()
                    End If
                    f.Dispose()
            End Select
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
End Class
