' A modal dialog that lets the user pick one process from a solution. It shows the solution as a
' tree of projects, then folders, then processes, with each level sorted by name. Every tree node
' carries a TreeNodeData tag that records its kind, project, folder path and process name. Execute
' builds the tree by calling GetProcessFolders and GetProcesses, which call each other
' recursively, and then shows the form. The event handlers allow confirmation only when a process
' node is selected, and they copy that node's tag into SelectedNode for the caller.
Imports K2Studio


Public Class frmBrowseProcesses
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Scratch reference shared by all the tree-building methods. Each node gets a freshly created
    ''' instance, so no two Tags share one object.
    ''' </summary>
    Private TND As TreeNodeData
    ''' <summary>
    ''' Set only when the user confirms a process node. The caller reads it after Execute returns,
    ''' and Cancel leaves it unchanged.
    ''' </summary>
    Public SelectedNode As TreeNodeData

    ''' <summary>
    ''' Builds the tree from scratch and then blocks in ShowDialog until a button or a double-click
    ''' sets DialogResult. Any exception thrown while building, including one from the recursive
    ''' helpers, is reported in a message box, and the partly built tree is still shown.
    ''' </summary>
    Public Sub Execute(ByVal K2Solution As Solution)
        Try

            Dim i As Integer
            Dim Project As K2Studio.Project
            Dim Projects As K2Studio.Projects
            Dim ProjectName As String = ""
            Dim SolutionNode As TreeNode

            ' Clearing the tree first means a repeated call rebuilds it instead of appending a
            ' second solution.
            tvSolution.Nodes.Clear()

            Projects = K2Solution.Projects

            SolutionNode = New TreeNode
            SolutionNode.Text = K2Solution.Name
            SolutionNode.ImageIndex = 0
            SolutionNode.SelectedImageIndex = 0
            TND = New TreeNodeData
            TND.Type = TreeNodeData.NodeType.Solution
            SolutionNode.Tag = TND
            tvSolution.Nodes.Add(SolutionNode)

            Dim SourceNode As TreeNode = New TreeNode 'Solution
            ' After the Clear, the solution root is the only top-level node, so index 0 is always
            ' the node added just above.
            SourceNode = tvSolution.Nodes(0)

            ' Sorting by name fixes the display order. SortedList.Add throws on a duplicate key,
            ' so two projects with the same name end the build early and jump to the Catch.
            Dim ProjectList As New SortedList
            For i = 0 To Projects.Count - 1
                ProjectList.Add(CType(Projects.Item(i), Project).Name, Projects.Item(i))
            Next

            For i = 0 To ProjectList.Count - 1

                Project = CType(ProjectList.GetByIndex(i), Project)

                Dim ProjectNode As TreeNode = New TreeNode 'Projects

                ProjectName = Project.Name

                ProjectNode.Text = ProjectName
                ProjectNode.ImageIndex = 1
                ProjectNode.SelectedImageIndex = 1
                TND = New TreeNodeData
                TND.Project = ProjectName
                TND.Type = TreeNodeData.NodeType.Project
                ProjectNode.Tag = TND
                SourceNode.Nodes.Add(ProjectNode)

                ' A grouping node typed Other, so it cannot be confirmed. Its contents start with
                ' an empty folder path.
                Dim PFNode As New TreeNode
                PFNode.Text = "Processes"
                PFNode.ImageIndex = 2
                PFNode.SelectedImageIndex = 3
                TND = New TreeNodeData
                TND.Type = TreeNodeData.NodeType.Other
                PFNode.Tag = TND

                ProjectNode.Nodes.Add(PFNode)

                ' Folders are added before processes, so under every node the subfolders are
                ' listed above the processes.
                GetProcessFolders(Project.ProcessFolder, PFNode, ProjectName, "")

                GetProcesses(Project.ProcessFolder, PFNode, ProjectName, "")

            Next

            ' Expands only the root, which leaves the project nodes visible and collapsed.
            SolutionNode.Expand()

        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")

        End Try

        ' Runs even after a caught error, so the dialog always appears.
        Me.ShowDialog()

    End Sub

    ''' <summary>
    ''' Recursively adds each subfolder in name order and then fills it. The path grows by one
    ''' trimmed name and a backslash per level: "" becomes "Maps\", which becomes "Maps\Old\".
    ''' </summary>
    Private Sub GetProcessFolders(ByVal K2ProcessFolder As K2Studio.ProcessFolder, _
                                   ByRef tNode As TreeNode, _
                                   ByVal ProjectName As String, _
                                   ByVal FolderPath As String)

        Dim line As String = ""
        Dim i As Integer
        Dim ProcessFolders As ProcessFolders
        Dim FullFolderPath As String

        Dim ProcessFolder As K2Studio.ProcessFolder

        ProcessFolders = K2ProcessFolder.ProcessFolders

        Dim ProcesFolderList As New SortedList
        If ProcessFolders.Count > 0 Then
            For i = 0 To ProcessFolders.Count - 1
                ProcesFolderList.Add(CType(ProcessFolders.Item(i), K2Studio.ProcessFolder).Name, _
                   ProcessFolders.Item(i))
            Next
        End If

        If ProcesFolderList.Count > 0 Then
            For i = 0 To ProcesFolderList.Count - 1

                ProcessFolder = CType(ProcesFolderList.GetByIndex(i), K2Studio.ProcessFolder)

                ' Each folder node stores its own path, ending in a backslash.
                FullFolderPath = FolderPath & CType(ProcessFolder, K2Studio.ProcessFolder).Name.Trim & "\"

                Dim newNode As New TreeNode
                newNode.Text = CType(ProcessFolder, K2Studio.ProcessFolder).Name.Trim
                newNode.ImageIndex = 2
                newNode.SelectedImageIndex = 3
                TND = New TreeNodeData
                TND.Project = ProjectName
                TND.ProcessFolder = FullFolderPath
                TND.Type = TreeNodeData.NodeType.ProcessFolder
                newNode.Tag = TND
                tNode.Nodes.Add(newNode)

                GetProcessFolders(ProcessFolder, newNode, ProjectName, FullFolderPath)
                GetProcesses(ProcessFolder, newNode, ProjectName, FullFolderPath)
            Next

        End If

    End Sub

    ''' <summary>
    ''' Adds the folder's processes in name order. Each process node stores the path of the folder
    ''' that contains it, which is "" for processes directly under the project.
    ''' </summary>
    Private Sub GetProcesses(ByVal K2ProcessFolder As K2Studio.ProcessFolder, _
                             ByRef tNode As TreeNode, _
                             ByVal ProjectName As String, _
                             ByVal FolderPath As String)

        Dim line As String = ""
        Dim i As Integer
        Dim Process As K2Studio.Process
        Dim Processes As K2Studio.Processes

        Processes = K2ProcessFolder.Processes

        Dim ProcessList As New SortedList
        For i = 0 To Processes.Count - 1
            ProcessList.Add(CType(Processes.Item(i), K2Studio.Process).Name, Processes.Item(i))
        Next

        For i = 0 To ProcessList.Count - 1

            Process = CType(ProcessList.GetByIndex(i), K2Studio.Process)

            Dim newNode As New TreeNode
            newNode.Text = CType(Process, K2Studio.Process).Name
            newNode.ImageIndex = 4
            newNode.SelectedImageIndex = 4
            TND = New TreeNodeData
            TND.Project = ProjectName
            TND.ProcessFolder = FolderPath
            TND.Process = CType(Process, K2Studio.Process).Name
            TND.Type = TreeNodeData.NodeType.Process
            newNode.Tag = TND
            tNode.Nodes.Add(newNode)

        Next

    End Sub

    ''' <summary>
    ''' Only process nodes can be confirmed with OK.
    ''' </summary>
    Private Sub tvSolution_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvSolution.AfterSelect
        Dim nodeData As TreeNodeData

        nodeData = CType(tvSolution.SelectedNode.Tag, TreeNodeData)

        If nodeData.Type = TreeNodeData.NodeType.Process Then
            cmdOK.Enabled = True
        Else
            cmdOK.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Double-clicking a process confirms it straight away. Setting DialogResult closes the modal
    ''' dialog.
    ''' </summary>
    Private Sub tvSolution_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvSolution.DoubleClick
        Dim nodeData As TreeNodeData

        nodeData = CType(tvSolution.SelectedNode.Tag, TreeNodeData)

        If nodeData.Type = TreeNodeData.NodeType.Process Then
            Me.SelectedNode = CType(tvSolution.SelectedNode.Tag, TreeNodeData)
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' No type check is needed here, because AfterSelect enables OK only while a process node is
    ''' selected.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.SelectedNode = CType(tvSolution.SelectedNode.Tag, TreeNodeData)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' OK starts disabled because nothing is selected yet.
    ''' </summary>
    Private Sub frmBrowseProcesses_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cmdOK.Enabled = False
    End Sub
End Class
