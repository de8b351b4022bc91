''' <summary>
''' A dialog that adds a client event with an HTTP link to one activity of a process in an already
''' running K2 Studio. The caller sets the Solution, Project, Process, Activity, URL and EventName
''' properties before the form is shown, because Load copies them into the controls only once.
''' Create calls CreateClientEvent, which finds the solution and project among the running studio's
''' open items and fills the shared CommonFunctions.ProcessList from the right process folder. It
''' then finds the activity, adds and configures the event, and saves the process, project and
''' solution. The dialog result tells the caller whether the event was created (OK) or not (Cancel).
''' </summary>
Public Class frmCreateEvent
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These backing fields are read only in Load, so changing them after the form has loaded does
    ''' not update the controls.
    ''' </summary>
    Private _solution As String
    Private _project As String
    Private _process As String
    Private _activity As String
    Private _url As String
    Private _eventName As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Solution name
    ''' </summary>
    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(ByVal Value As String)
            _solution = Value
        End Set
    End Property
    ''' <summary>
    ''' Project name
    ''' </summary>
    Public Property Project() As String
        Get
            Return _project
        End Get
        Set(ByVal Value As String)
            _project = Value
        End Set
    End Property
    ''' <summary>
    ''' Process name
    ''' </summary>
    Public Property Process() As String
        Get
            Return _process
        End Get
        Set(ByVal Value As String)
            _process = Value
        End Set
    End Property
    ''' <summary>
    ''' Activity name
    ''' </summary>
    Public Property Activity() As String
        Get
            Return _activity
        End Get
        Set(ByVal Value As String)
            _activity = Value
        End Set
    End Property
    ''' <summary>
    ''' URL of the client event
    ''' </summary>
    Public Property URL() As String
        Get
            Return _url
        End Get
        Set(ByVal Value As String)
            _url = Value
        End Set
    End Property
    ''' <summary>
    ''' Name of the event to be created
    ''' </summary>
    Public Property EventName() As String
        Get
            Return _eventName
        End Get
        Set(ByVal Value As String)
            _eventName = Value
        End Set
    End Property
    ''' <summary>
    ''' Cancel button event
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' On a form shown with ShowDialog, setting DialogResult already closes it; the Close call
        ' also covers a form shown without ShowDialog.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Creates the client event definition for the activity
    ''' </summary>
    Private Function CreateClientEvent() As Boolean
        Dim tmpEvent As K2Studio.Event
        Dim tmpActivity As K2Studio.Activity
        Dim tmpProcess As K2Studio.Process
        Dim tmpProject As K2Studio.Project
        Dim tmpSolution As K2Studio.Solution
        Dim tmpColl As Collection
        Dim tmpProcesses As ArrayList
        Dim tmpFolder As K2Studio.ProcessFolder
        Dim tmpCount As Integer
        Dim tmpName As String
        Dim tmpArray As Array

        tmpColl = New Collection
        tmpProcesses = New ArrayList
        Try
            ' The shared list is reset so that processes from an earlier call cannot match; the
            ' search loop below reads it after LoadProcesses runs.
            CommonFunctions.ProcessList = New Collection
            tmpName = Process
            ' If no studio is running, the list stays empty, no activity is found and the function
            ' returns its default of False.
            tmpColl = K2StudioROT.GetRunningK2Studio
            If tmpColl.Count > 0 Then 'K2 Studio is already running
                tmpSolution = tmpColl.Item(Solution)
                If Not tmpSolution Is Nothing Then
                    tmpProject = tmpSolution.Projects.Item(Project)
                    If Not tmpProject Is Nothing Then
                        tmpFolder = tmpProject.ProcessFolder
                        ' Process may be a folder path. For example, "Orders\Approvals\Review"
                        ' splits into three parts: the loop steps into the subfolders "Orders" and
                        ' then "Approvals", loads the processes from that folder, and "Review"
                        ' becomes the name to match.
                        If InStr(tmpName, "\") > 0 Then
                            tmpArray = tmpName.Split("\"c)
                            For tmpCount = 0 To tmpArray.Length - 2
                                tmpFolder = tmpFolder.ProcessFolders.Item(tmpArray(tmpCount))
                            Next
                            Call CommonFunctions.LoadProcesses(tmpFolder)
                            tmpName = tmpArray(tmpArray.Length - 1)
                        Else
                            Call CommonFunctions.LoadProcesses(tmpFolder)
                        End If
                    End If
                End If
            End If
            ' Collection indexes start at 1. The loop does not stop at the first match, so the
            ' last process with the same name wins.
            For tmpCount = 1 To CommonFunctions.ProcessList.Count
                If CommonFunctions.ProcessList.Item(tmpCount).Name = tmpName Then
                    tmpProcess = CommonFunctions.ProcessList.Item(tmpCount)
                    tmpActivity = tmpProcess.Activities.Item(Activity)
                End If
            Next
            ' If no activity was found, nothing is created or saved and the result stays False.
            If Not tmpActivity Is Nothing Then
                Dim tmpClientEvent As Object
                Dim tmpClientEventData As Object
                Dim tmpRuleName As String
                Dim tmpDescription As String
                tmpRuleName = ""
                tmpDescription = ""
                ' The template objects are declared As Object, so Execute, HttpLink, XML and
                ' GenerateEventCode are bound at run time.
                tmpClientEvent = New SourceCode.K2StudioTemplates.ClientEvent
                tmpClientEventData = New SourceCode.K2StudioPropertyTemplates.ClientEventObject
                ' The event takes its name from the text box, not the EventName property, so a
                ' name edited in the dialog is the one used.
                tmpEvent = tmpActivity.Events.AddClientEvent(txtEventName.Text)
                tmpClientEvent.Execute(tmpEvent)
                tmpClientEventData.HttpLink = True
                ' A serial-number placeholder is appended, so "Form.aspx" becomes
                ' "Form.aspx?sn={SERIALNO}".
                tmpClientEventData.HttpURL = txtURL.Text & "?sn={SERIALNO}"
                ' The template settings are stored as XML on the event's code item before its code
                ' is generated against the project.
                tmpEvent.CodeItem.PropertyTemplate.Data = tmpClientEventData.XML
                tmpEvent.CodeItem.Code = tmpClientEventData.GenerateEventCode(tmpProject)
                ' Saving runs from the innermost item outward: process, then project, then
                ' solution.
                tmpProcess.Save()
                tmpProject.Save()
                tmpSolution.Save()
                If Not tmpClientEvent Is Nothing Then tmpClientEvent = Nothing
                CreateClientEvent = True
            End If
        Catch oExcept As Exception
            ' The error is shown to the user and False is returned, so the caller sets
            ' DialogResult to Cancel.
            MsgBox(oExcept.Message, MsgBoxStyle.Information, "Create Client Event")
            CreateClientEvent = False
        Finally
            ' All references to studio objects are released whether or not creation succeeded.
            If Not tmpEvent Is Nothing Then tmpEvent = Nothing
            If Not tmpActivity Is Nothing Then tmpActivity = Nothing
            If Not tmpProcess Is Nothing Then tmpProcess = Nothing
            If Not tmpProject Is Nothing Then tmpProject = Nothing
            If Not tmpSolution Is Nothing Then tmpSolution = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Fill the form with the state variables from the smart object client event
    ''' </summary>
    Private Sub frmCreateEvent_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles MyBase.Load
        ' Solution, project, process and activity are shown as labels, while URL and event name go
        ' into text boxes that the user can edit before creating.
        lblSolution.Text = Me.Solution
        lblProject.Text = Me.Project
        lblProcess.Text = Me.Process
        lblActivity.Text = Me.Activity
        txtURL.Text = Me.URL
        txtEventName.Text = Me.EventName
    End Sub
    ''' <summary>
    ''' Create the client event
    ''' </summary>
    Private Sub cmdCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCreate.Click
        Try
            ' Setting DialogResult to OK or to Cancel closes the dialog, so any attempt to create
            ' ends the dialog.
            If Me.CreateClientEvent Then
                MsgBox("Client Event created successfully.", MsgBoxStyle.Information, "Create Client Event")
                Me.DialogResult = DialogResult.OK
            Else
                Me.DialogResult = DialogResult.Cancel
            End If
        Catch oExcept As Exception
            MsgBox(oExcept.Message, MsgBoxStyle.Information, "Create Client Event")
        End Try
    End Sub

End Class
