' A dialog for choosing one process from a project in a solution found through K2StudioROT. On
' load it looks up the solution and project by name and fills the tree with the project's process
' folder, its nested folders and their processes. It then preselects the node whose path matches
' the incoming Value. Solution and Project must be set before the form is shown. After OK, Value
' holds the chosen node's path without its first segment.
Option Strict On
Option Explicit On 

Partial Public Class frmProcess
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Order sets the image indexes used below: 0 for a closed folder, 1 for a selected folder,
        ' 2 for a process.
        Me.imlProcess.Images.Add(New System.Drawing.Icon(Me.GetType(), "process_folder.ico"))
        Me.imlProcess.Images.Add(New System.Drawing.Icon(Me.GetType(), "process_folder_closed.ico"))
        Me.imlProcess.Images.Add(New System.Drawing.Icon(Me.GetType(), "process.ico"))

    End Sub

    ''' <summary>
    ''' Value is both the initial selection filter and, after OK, the result.
    ''' </summary>
    Private _value, _solution, _project As String

    Private Sub frmProcess_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = Me.Solution + "." + Me.Project

        ' Retrieve the list of processes
        Call GetProcessList(Me.Solution, Me.Project)

        ' Must run after GetProcessList, because it searches the nodes that call added.
        Call Me.LoadProperties()

        Me.Refresh()

    End Sub

    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal Value As String)
            _value = Value
        End Set
    End Property

    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(ByVal Value As String)
            _solution = Value
        End Set
    End Property

    Public Property Project() As String
        Get
            Return _project
        End Get
        Set(ByVal Value As String)
            _project = Value
        End Set
    End Property

    Private Sub GetProcessList(ByVal Solution As String, ByVal Project As String)
        ' this procedure attaches to the Running Object Table and 
        ' loads the process folders and processes of the project into the tree view.

        Dim oK2StudioSolution As K2Studio.Solution
        Dim oK2StudioProject As K2Studio.Project
        Dim oRunningK2Studio, col As Collection
        Dim oKPF As K2Studio.ProcessFolder

        oRunningK2Studio = New Collection
        col = New Collection

        ' The collection is read by solution name below, so this replaces the empty one created
        ' above.
        oRunningK2Studio = K2StudioROT.GetRunningK2Studio

        If oRunningK2Studio.Count > 0 Then

            Try
                ' Collection.Item throws when the key is absent, so the Catch turns a missing
                ' solution into Nothing and leaves the tree empty.
                oK2StudioSolution = CType(oRunningK2Studio.Item(Solution), K2Studio.Solution)
            Catch
                oK2StudioSolution = Nothing
            End Try

            If Not oK2StudioSolution Is Nothing Then

                ' Find the project
                Try
                    oK2StudioProject = oK2StudioSolution.Projects.Item(Project)
                Catch
                    oK2StudioProject = Nothing
                End Try

                If Not oK2StudioProject Is Nothing Then

                    ' Select the Process Folder of this Project
                    oKPF = oK2StudioProject.ProcessFolder

                    Dim procFolderNode As TreeNode
                    With Me.tvProcess.Nodes

                        ' FindChildNode only matches paths that begin with "Processes\", so
                        ' preselection depends on this root node's text.
                        procFolderNode = .Add(oKPF.Name)
                        With procFolderNode
                            .Tag = oKPF
                            .ImageIndex = 0
                            .SelectedImageIndex = 1
                        End With

                        procFolderNode.Expand()

                        ' Subfolders are added before processes, so at each level folders appear
                        ' above processes.
                        LoadProcessFolders(oKPF, procFolderNode)
                        LoadProcesses(oKPF, procFolderNode)

                    End With

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Depth-first recursion: each subfolder node is filled with its own subfolders and processes
    ''' before the next sibling is added.
    ''' </summary>
    Private Function LoadProcessFolders(ByVal ParentProcFolder As K2Studio.ProcessFolder, ByVal ParentNode As TreeNode) As Object

        Dim n As Integer

        Dim nodeProcessFolder As TreeNode
        Dim oPF As K2Studio.ProcessFolder

        For n = 0 To ParentProcFolder.ProcessFolders.Count - 1

            oPF = ParentProcFolder.ProcessFolders.Item(n)

            nodeProcessFolder = ParentNode.Nodes.Add(oPF.Name)

            With nodeProcessFolder
                .Tag = oPF
                .ImageIndex = 0
                .SelectedImageIndex = 1
            End With

            LoadProcessFolders(oPF, nodeProcessFolder)
            LoadProcesses(oPF, nodeProcessFolder)

        Next

    End Function

    Private Function LoadProcesses(ByVal processFolder As K2Studio.ProcessFolder, ByVal Node As TreeNode) As Object

        Dim n As Integer

        Dim oProc As K2Studio.Process
        Dim nodeProcess As TreeNode

        For n = 0 To processFolder.Processes.Count - 1
            oProc = processFolder.Processes.Item(n)
            nodeProcess = Node.Nodes.Add(oProc.Name)
            With nodeProcess
                .Tag = oProc
                .ImageIndex = 2
                .SelectedImageIndex = 2
            End With
        Next

    End Function

    Private Sub LoadProperties()

        Dim strFilter As String = ""
        Dim n As TreeNode

        ' A Nothing Value becomes an empty string so the ToUpper call in FindChildNode does not
        ' fail.
        strFilter = CStr(IIf(Me.Value Is Nothing, "", Me.Value))

        For Each n In Me.tvProcess.Nodes
            FindChildNode(n, strFilter)
        Next

    End Sub

    ''' <summary>
    ''' Kept at form level so that once a match is found, every pending recursive call stops
    ''' descending.
    ''' </summary>
    Private bFoundNode As Boolean = False

    Private Sub FindChildNode(ByVal ParentNode As TreeNode, ByVal Value As String)
        Dim t As TreeNode
        For Each t In ParentNode.Nodes

            ' The comparison is case-insensitive through ToUpper. For example, Value
            ' "Sales\Approve" matches a node whose FullPath is "Processes\Sales\Approve".
            If t.FullPath.ToUpper = "PROCESSES\" & Value.ToUpper Then
                Me.tvProcess.SelectedNode = t
                Me.tvProcess.SelectedNode.Expand()
                bFoundNode = True
                Exit For
            Else
                If Not bFoundNode Then
                    FindChildNode(t, Value)
                End If
            End If

        Next
    End Sub

    Private Sub tvProcess_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvProcess.AfterSelect
        ' Only process nodes enable OK, so a folder can never be returned.
        If TypeOf Me.tvProcess.SelectedNode.Tag Is K2Studio.Process Then
            Me.cmdOK.Enabled = True
        Else
            Me.cmdOK.Enabled = False
        End If
    End Sub

    Private Sub tvProcess_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvProcess.DoubleClick
        If Me.cmdOK.Enabled = True Then
            ' Reuses the OK logic, so a double-click on a folder does nothing.
            Call Me.cmdOK_Click(Me.tvProcess, System.EventArgs.Empty)
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        If TypeOf Me.tvProcess.SelectedNode.Tag Is K2Studio.Process Then
            Me.Value = Me.tvProcess.SelectedNode.FullPath
            ' Drops the root segment: in "Processes\Sales\Approve" the first backslash is at
            ' position 10, so Mid from 11 gives "Sales\Approve". That is the same form
            ' LoadProperties expects on the next open.
            Me.Value = Mid(Me.Value, InStr(Me.Value, "\", CompareMethod.Binary) + 1)
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        ' Value is left as it was, so the caller still sees the initial selection.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

End Class
