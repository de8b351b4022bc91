''' <summary>
''' Lets the user pick activities of one K2 Studio process as checkable tree nodes and writes the
''' picks back into a web DropDownList. The caller sets Solution, Project, Process and
''' DropDownControl before showing the form. On Load, LoadActivityList finds the named solution
''' among the running Studio instances, walks to the process and fills the tree with its activity
''' names. LoadCurrentValues then checks nodes already present in the drop-down. OK replaces the
''' drop-down items with the checked node texts, while Cancel leaves the drop-down untouched.
''' </summary>
Public Class frmSelectGotoActivities

	Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

		'Add any initialization after the InitializeComponent() call
        With imlActivity.Images
            .Clear()
            ' This is the only image, so every node uses index 0.
            .Add(New System.Drawing.Icon(Me.GetType, "activity3.ico"))
        End With

	End Sub

    Private _solution As String
    Private _project As String
    Private _process As String
    Private _activity As String
    ''' <summary>
    ''' Must be set before the form loads, since LoadCurrentValues reads its Items without a null
    ''' check.
    ''' </summary>
    Private _control As System.Web.UI.WebControls.DropDownList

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

    Public Property Process() As String
        Get
            Return _process
        End Get
        Set(ByVal Value As String)
            _process = Value
        End Set
    End Property

    Public Property [Activity]() As String
        Get
            Return _activity
        End Get
        Set(ByVal Value As String)
            _activity = Value
        End Set
    End Property

    Public Property DropDownControl() As System.Web.UI.WebControls.DropDownList
        Get
            Return _control
        End Get
        Set(ByVal Value As System.Web.UI.WebControls.DropDownList)
            _control = Value
        End Set
    End Property

    Private Sub LoadActivityList(ByVal Solution As String, ByVal ProjectName As String, ByVal ProcessName As String)

        Dim objProject As K2Studio.Project
        Dim objProcess As K2Studio.Process
        Dim processFolder As K2Studio.ProcessFolder
        Dim ws As K2Studio.Solution
        Dim wsColl As New Collection
        Dim objTmp As Object
        Dim i As Integer
        Dim collProcess As Collections.ArrayList
        Dim node1 As System.Windows.Forms.TreeNode
        Dim arrProcessFolderPath() As String

        collProcess = New Collections.ArrayList

        'Retourne la collection composée de toutes
        'les instance de Studio en cours d'éxécution
        'à la machine locale
        wsColl = New Microsoft.VisualBasic.Collection

        ' Resets the shared list, so the name search below only sees processes loaded by this
        ' call.
        CommonFunctions.ProcessList = New Microsoft.VisualBasic.Collection

        wsColl = K2StudioROT.GetRunningK2Studio()

        ' ON boucle pour toutes les instances récupérées par la méthode GETRUNNINGS2STUDIO
        If wsColl.Count > 0 Then
            'Récupére la solution passée en paramètre
            Try
                ' The running instances are looked up by solution name as the key; a missing key
                ' throws and is turned into Nothing.
                ws = CType(wsColl(Solution), K2Studio.Solution)
            Catch
                ws = Nothing
            End Try
            If Not ws Is Nothing Then
                'Récupére le projet auquel le processus appartient
                Try 'to get the project from this solution - thus producing a 'pseudo' solution
                    objProject = ws.Projects.Item(ProjectName)
                Catch
                    objProject = Nothing
                End Try
                If Not objProject Is Nothing Then
                    processFolder = objProject.ProcessFolder
                    ' A backslash makes the name a folder path: for "A\B\Proc", folders A then B
                    ' are entered, and "Proc" becomes the process name searched for.
                    If InStr(ProcessName, "\") > 0 Then
                        arrProcessFolderPath = ProcessName.Split("\")
                        Try
                            For i = 0 To arrProcessFolderPath.Length - 2
                                processFolder = processFolder.ProcessFolders.Item(arrProcessFolderPath(i))
                            Next
                        Catch
                            ' Leaves the tree and its existing nodes as they are when any folder
                            ' on the path is missing.
                            Exit Sub
                        End Try
                        CommonFunctions.LoadProcesses(processFolder)
                        ProcessName = arrProcessFolderPath(arrProcessFolderPath.Length - 1)

                    Else ' ON LOADPROCESS  A LA RACINE
                        CommonFunctions.LoadProcesses(processFolder)
                    End If
                End If
            End If

        End If

        ' ON BOUCLE DANS L'ENSEMBLE DES PROCESSUS ET ON PREND LE PROCESSUS DONT LE NOM NOUS INTERESSE
        ' LE PARAMETRE NOM DE NOTRE PROCESSUS N'EXISTE QUE LORSQUE C'EST UN APPEL A UN PROCESSUS PAR 
        ' APPEL DE PROCESSUS.
        If Not (CommonFunctions.ProcessList Is Nothing) Then
            ' VisualBasic.Collection is 1-based, so the loop runs from 1 to Count.
            For i = 1 To CommonFunctions.ProcessList.Count
                ' The name comparison is exact and case-sensitive, and only the first match is
                ' used.
                If CommonFunctions.ProcessList.Item(i).Name = ProcessName Then
                    'Assigne au process désiré
                    objProcess = CommonFunctions.ProcessList.Item(i)
                    For itmpCount As Integer = 0 To objProcess.Activities.Count - 1
                        collProcess.Add(objProcess.Activities.Item(itmpCount).Name)
                    Next
                    Exit For
                End If
            Next
        End If

        ' This test uses the Process property, not the trimmed ProcessName, so the tree is rebuilt
        ' whenever the property is non-empty, even with no activities found.
        If Process <> "" Then

            If Not collProcess Is Nothing Then
                ' Activities appear alphabetically; duplicate names are kept as separate nodes.
                collProcess.Sort()

                tvActivity.Nodes.Clear()

                For Each objTmp In collProcess
                    node1 = tvActivity.Nodes.Add(objTmp)
                    node1.ImageIndex = 0
                    node1.SelectedImageIndex = 0
                Next
            End If
        End If

        If Not ws Is Nothing Then
            ws = Nothing
        End If
        If Not objProject Is Nothing Then
            objProject = Nothing
        End If
        If Not processFolder Is Nothing Then
            processFolder = Nothing
        End If
        If Not objProcess Is Nothing Then
            objProcess = Nothing
        End If
    End Sub

    Private Sub LoadCurrentValues()
        Dim itm As System.Web.UI.WebControls.ListItem
        Dim currentNode As System.Windows.Forms.TreeNode
        For Each itm In DropDownControl.Items
            For Each currentNode In tvActivity.Nodes
                ' Matching ignores case and surrounding spaces, so " review " in the drop-down
                ' checks a node named "Review".
                If itm.Text.Trim.ToUpper = currentNode.Text.Trim.ToUpper Then
                    currentNode.Checked = True
                End If
            Next
        Next
    End Sub

    Private Sub SetCurrentValues()
        ' Clearing first makes the drop-down hold exactly the checked nodes, in the tree's sorted
        ' order.
        DropDownControl.Items.Clear()
        Dim currentNode As System.Windows.Forms.TreeNode
        For Each currentNode In tvActivity.Nodes
            If currentNode.Checked Then
                DropDownControl.Items.Add(currentNode.Text)
            End If
        Next
    End Sub

    Private Sub frmActivity_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadActivityList(Solution, Project, Process)
        LoadCurrentValues()
        Me.Refresh()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        SetCurrentValues()
        ' Tells the caller that the drop-down items were replaced.
        DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' The drop-down was never modified, so cancelling keeps its original items.
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
