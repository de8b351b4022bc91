' Shows a dialog listing the activities of one process from a running K2Studio solution so the
' user can pick one. The caller sets Solution, Project and Process, and may set Activity, URL and
' EventName, before showing the form. On Load, LoadActivityList builds a tree with the process as
' root and its activities as children. OK accepts only an activity node. If the client-event box
' is checked, the values are passed to frmCreateEvent, and this form closes with OK only if that
' dialog also returns OK; Activity then holds the chosen name for the caller.
Imports System.Windows.Forms

Public Class frmActivity
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Dim imglist As ImageList.ImageCollection
        ' Index 0 is the process icon and index 1 is the activity icon; the ImageIndex values set
        ' in LoadActivityList depend on this order.
        With Me.imlActivity
            imglist = .Images
            imglist.Clear()
            imglist.Add(New System.Drawing.Icon(Me.GetType(), "process.ico"))
            imglist.Add(New System.Drawing.Icon(Me.GetType(), "activity3.ico"))
        End With
    End Sub

    ''' <summary>
    ''' Backing fields filled by the caller before the form is shown; none are validated.
    ''' </summary>
    Private _solution As String
    Private _project As String
    Private _process As String
    Private _activity As String
    Private _url As String
    Private _eventName As String

    Public Property Solution() As String
        Get
            Solution = _solution
        End Get
        Set(ByVal Value As String)
            _solution = Value
        End Set
    End Property

    Public Property Project() As String
        Get
            Project = _project
        End Get
        Set(ByVal Value As String)
            _project = Value
        End Set
    End Property

    Public Property Process() As String
        Get
            Process = _process
        End Get
        Set(ByVal Value As String)
            _process = Value
        End Set
    End Property

    Public Property Activity() As String
        Get
            Activity = _activity
        End Get
        Set(ByVal Value As String)
            _activity = Value
        End Set
    End Property

    Public Property URL() As String
        Get
            URL = _url
        End Get
        Set(ByVal Value As String)
            _url = Value
        End Set
    End Property

    Public Property EventName() As String
        Get
            EventName = _eventName
        End Get
        Set(ByVal Value As String)
            _eventName = Value
        End Set
    End Property

    ''' <summary>
    ''' Looks up the solution by name among the running K2Studio instances, then the project, then
    ''' walks process folders. Any exception during the lookup is swallowed, so the tree may end up
    ''' with only its root node.
    ''' </summary>
    Private Sub LoadActivityList(ByVal Solution As String, ByVal ProjectName As String, ByVal ProcessName As String)
        Dim objProcessFolder As K2Studio.ProcessFolder
        Dim objProject As K2Studio.Project

        Dim objProcess As K2Studio.Process
        Dim tvProcess, tvNode As TreeNode

        Dim lstRunningK2Studio As Microsoft.VisualBasic.Collection

        Dim o As K2Studio.Solution

        Dim lstActivities As ArrayList
        Dim objActivity As Object

        Try

            '/ erase the process collection, just in case
            CommonFunctions.ProcessList = New Microsoft.VisualBasic.Collection

            lstRunningK2Studio = New Collection
            lstActivities = New ArrayList

            lstRunningK2Studio = SourceCode.K2SmartForms.K2StudioROT.GetRunningK2Studio

            If lstRunningK2Studio.Count > 0 Then
                o = lstRunningK2Studio.Item(Solution)

                If Not o Is Nothing Then
                    objProject = o.Projects.Item(ProjectName)

                    If Not objProject Is Nothing Then

                        objProcessFolder = objProject.ProcessFolder

                        ' ProcessName may be a backslash path. For example, "Sales\Orders\Approve"
                        ' walks into folder "Sales", then "Orders", and leaves "Approve" as the
                        ' name to match.
                        If InStr(ProcessName, "\") > 0 Then
                            Dim parts() As String
                            Dim part As Integer
                            parts = ProcessName.Split("\"c)

                            ' Stops at Length - 2 so the last part is treated as the process name,
                            ' not as a folder.
                            For part = 0 To parts.Length - 2
                                objProcessFolder = objProcessFolder.ProcessFolders.Item(parts(part))
                            Next

                            CommonFunctions.LoadProcesses(objProcessFolder)
                            ProcessName = parts(parts.Length - 1)
                        Else
                            CommonFunctions.LoadProcesses(objProcessFolder)
                        End If

                    End If
                End If

            End If
        Catch ex As Exception
        End Try

        ' The VB Collection is indexed from 1, while Activities is indexed from 0; only the first
        ' process whose name matches is used.
        For i As Integer = 1 To CommonFunctions.ProcessList.Count
            If CommonFunctions.ProcessList.Item(i).Name = ProcessName Then
                objProcess = CommonFunctions.ProcessList.Item(i)

                For t As Integer = 0 To objProcess.Activities.Count - 1
                    lstActivities.Add(objProcess.Activities.Item(t).Name)
                Next

                Exit For
            End If
        Next

        ' Uses the Process property rather than the stripped ProcessName, so the root shows the
        ' full path the caller passed in.
        If Process <> "" Then
            tvProcess = tvActivity.Nodes.Add(Process)
            tvProcess.Tag = "ROOT"
            tvProcess.ImageIndex = 0
            tvProcess.SelectedImageIndex = 0

            ' Activities are added in alphabetical order. The node matching a preset Activity is
            ' selected, which raises AfterSelect and enables OK.
            lstActivities.Sort()
            For Each objActivity In lstActivities
                tvNode = tvProcess.Nodes.Add(objActivity)
                With tvNode
                    .Tag = "ACTIVITY"
                    .ImageIndex = 1
                    .SelectedImageIndex = 1
                End With

                If tvNode.Text = Activity Then
                    tvActivity.SelectedNode = tvNode
                End If

            Next
            tvActivity.ExpandAll()
        End If

        ' Drops the references to the K2Studio objects once the tree is built.
        If Not o Is Nothing Then
            o = Nothing
        End If

        If Not objProject Is Nothing Then
            objProject = Nothing
        End If

        If Not objProcessFolder Is Nothing Then
            objProcessFolder = Nothing
        End If

        If Not objProcess Is Nothing Then
            objProcess = Nothing
        End If
    End Sub

    Private Sub frmActivity_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = Solution & "." & Project & "." & Process

        LoadActivityList(Solution, Project, Process)

        Me.Refresh()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' The root node is tagged "ROOT", so clicking OK on it does nothing.
        If Me.tvActivity.SelectedNode.Tag = "ACTIVITY" Then
            Activity = Me.tvActivity.SelectedNode.Text

            If cbClientEvent.Checked = True Then
                Dim frmEvent As New frmCreateEvent

                frmEvent.Solution = Solution
                frmEvent.Project = Project
                frmEvent.Process = Process
                frmEvent.Activity = Activity
                frmEvent.URL = URL
                frmEvent.EventName = EventName

                frmEvent.ShowDialog()

                ' If the event dialog is cancelled, this form stays open so another activity can
                ' be chosen. The event form is disposed explicitly because ShowDialog does not
                ' dispose it.
                If frmEvent.DialogResult = DialogResult.OK Then
                    DialogResult = DialogResult.OK
                    Me.Close()
                End If
                frmEvent.Dispose()
            Else
                Activity = Me.tvActivity.SelectedNode.Text

                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub

    Private Sub tvActivity_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvActivity.AfterSelect
        ' Keeps OK and the client-event option enabled only while an activity node is selected.
        If tvActivity.SelectedNode.Tag = "ACTIVITY" Then
            cmdOK.Enabled = True
            cbClientEvent.Enabled = True
        Else
            cmdOK.Enabled = False
            cbClientEvent.Enabled = False
        End If
    End Sub

    Private Sub tvActivity_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvActivity.DoubleClick
        ' A double-click acts as OK only when an activity node is selected.
        If cmdOK.Enabled Then
            cmdOK_Click(tvActivity, EventArgs.Empty)
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Returns Cancel so the caller knows to ignore Activity.
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub
End Class
