' A Windows Forms user control that lets the template controller collect and check settings for an
' IPC event: server, port, target process, and whether the call is synchronous or asynchronous.
' PopulateUserControl fills the text boxes and option buttons from the shared cIpcData object.
' IsValid checks the input, confirms that the process exists in the open solution, and then calls
' SaveData to write the values back. The field buttons and the process design-time value both
' depend on the event's activity in myData, so myData must be set before the control loads.
Imports SourceCode.K2Utilities.TemplateController
Imports SourceCode.K2Utilities
Partial Public Class ucIPC2
    Implements ITemplateItem

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        IsBusy = True
        InitializeComponent()
        IsBusy = False
        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Sub New(ByVal Data As cIpcData)
        MyBase.New()
        myData = Data

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Shared data object that this control reads from and writes to; every method below
    ''' dereferences it.
    ''' </summary>
    Private myData As cIpcData

    ''' <summary>
    ''' When True, txtProcess_TextChanged leaves the design-time data alone.
    ''' </summary>
    Private IsBusy As Boolean = False

#Region "Controller Methods"

    ''' <summary>
    ''' Checks the port, then the process text, then whether the process exists. Data is saved only
    ''' if every check passes. Each failure sets ErrorMessage, resets the cursor and focuses the bad
    ''' field, then exits, so the function returns the default False.
    ''' </summary>
    Public Function IsValid(ByRef ErrorMessage As String) As Boolean Implements SourceCode.K2Utilities.TemplateController.ITemplateItem.IsValid
        'If the data in the item is correct then return true.  If not then 
        'return false and set focus on the item containing the
        'invalid data.
        If Len(Trim(Me.txtPort.Text)) = 0 Then
            ErrorMessage = "Please specify a port"
            Me.Cursor = Cursors.Default
            txtPort.Focus()
            Exit Function
        ElseIf Me.txtPort.Text.IndexOf("[{") < 0 AndAlso Not IsNumeric(Trim(txtPort.Text)) Then
            ErrorMessage = "Port must be numeric"
            Me.Cursor = Cursors.Default
            txtPort.Focus()
            Exit Function
        End If

        If Len(Trim(Me.txtProcess.Text)) = 0 Then
            ErrorMessage = "Please specify a process"
            Me.Cursor = Cursors.Default
            txtProcess.Focus()
            Exit Function
        Else

            ' Without "[{", the text needs at least one backslash, so "Proj" fails and "Proj\Proc"
            ' passes.
            If Me.txtProcess.Text.IndexOf("[{") < 0 Then
                Dim Temp() As String = txtProcess.Text.Split("\")
                If Temp.GetUpperBound(0) < 1 Then
                    ErrorMessage = "The process must be in the format Project\[Folder\]Process"
                    Me.Cursor = Cursors.Default
                    txtProcess.Focus()
                    Exit Function
                End If
            End If

            myData.ProcessDesignTime.K2Process = CType(myData.K2Event, K2Studio.IEvent).Activity.Process
            If myData.Process.Display <> txtProcess.Text Then
                ' Splits the path into its parts. For example, "Proj\A\B\Proc" gives Project
                ' "Proj", Process "Proc" and ProcessFolder "A\B\". The folder keeps a trailing
                ' backslash, which the Display built in cmdBrowseProcesses_Click depends on.
                If Me.txtProcess.Text.IndexOf("[{") < 0 Then
                    Dim Temp() As String = txtProcess.Text.Split("\")
                    myData.Process.Project = Temp(0)
                    myData.Process.Process = Temp(Temp.GetUpperBound(0))
                    myData.Process.ProcessFolder = ""
                    Dim i As Integer
                    For i = 1 To Temp.GetUpperBound(0) - 1
                        myData.Process.ProcessFolder += Temp(i) & "\"
                    Next
                End If
                myData.Process.Display = txtProcess.Text
            End If

            Try
                ' Any failure during the lookup is reported as a missing process.
                ProcessExist()
            Catch ex As Exception
                ErrorMessage = "Process does not exist"
                Me.Cursor = Cursors.Default
                txtProcess.Focus()
                Exit Function
            End Try

            SaveData()
            Return True
        End If
    End Function
    ''' <summary>
    ''' Walks the solution along DesignValue: project, then each folder, then the process. Any
    ''' failed lookup is rethrown as a single "Process does not exist" exception.
    ''' </summary>
    Public Sub ProcessExist()
        Try
            Dim Temp() As String = myData.ProcessDesignTime.DesignValue.Split("\")
            Dim myProcFldr As K2Studio.ProcessFolder
            myProcFldr = CType(CType(myData.K2Event, K2Studio.IEvent).Application, K2Studio.IApplication).Solution.Projects.Item(Temp(0)).ProcessFolder
            Dim i As Integer
            For i = 1 To Temp.GetUpperBound(0) - 1
                myProcFldr = myProcFldr.ProcessFolders.Item(Temp(i))
            Next
            Dim myProcess As K2Studio.Process
            ' After the loop, i equals the upper bound, so it indexes the last part. For
            ' "Proj\F1\Proc", the loop moves into F1 and i ends at 2, giving "Proc". For
            ' "Proj\Proc", the loop does not run and i stays 1.
            myProcess = myProcFldr.Processes.Item(Temp(i))

        Catch ex As Exception
            Throw New Exception("Process does not exist")
        End Try
    End Sub
    Public Sub SaveData()
        myData.Server = Me.txtServer.Text
        myData.Port = Me.txtPort.Text
        ' Called before reading cmdProcess so the button is bound to the current process and text
        ' box.
        InitButttons()
        myData.ProcessDesignTime.SetData(cmdProcess.GetDesignFieldReturnDF(myData.ProcessDesignTime.XPath))

        If optSynchronous.Checked Then
            myData.Synchronous = True
        Else
            myData.Synchronous = False
        End If
    End Sub
    Private m_SkipME As Boolean
    Public Property SkipMe() As Boolean Implements SourceCode.K2Utilities.TemplateController.ITemplateItem.SkipMe
        'This is where you tell template controller whether to skip showing 
        'this Control or not
        Get
            Return m_SkipME
        End Get
        Set(ByVal Value As Boolean)
            m_SkipME = Value

        End Set
    End Property

    Public Sub PopulateUserControl()

        'This method will be called by the Template Controller when you are
        'suppose to populate the UserControl 
        Try
            ' Blank stored values leave the designer's default text in place.
            If myData.Server <> "" Then Me.txtServer.Text = myData.Server
            If myData.Port <> "" Then Me.txtPort.Text = myData.Port

            If myData.Synchronous Then
                optSynchronous.Checked = True
            Else
                optASynchronous.Checked = True

            End If

            ' Prefers the stored design-time display text. If it is blank, the process display is
            ' used and copied into it so both agree.
            If Trim(myData.ProcessDesignTime.DisplayValue) = "" Then
                Me.txtProcess.Text = myData.Process.Display
                myData.ProcessDesignTime.DisplayValue = myData.Process.Display
            Else
                Me.txtProcess.Text = myData.ProcessDesignTime.DisplayValue
            End If

        Catch ex As Exception
            ' Errors are shown to the user instead of being passed back to the template
            ' controller.
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try


    End Sub


#End Region

    Private Sub cmdBrowseProcesses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseProcesses.Click
        Try
            Using myfrmBrowse As New frmBrowseProcesses
            Dim myDataLink As New cIpcDataLink
            With myfrmBrowse
                .Execute(CType(CType(myData.K2Event, K2Studio.IEvent).Application, K2Studio.IApplication).Solution)

                If .DialogResult = DialogResult.OK Then
                    ' Display is rebuilt as Project\Folder\Process. This relies on ProcessFolder
                    ' being empty or ending in a backslash.
                    myData.Process = .SelectedNode
                    myData.Process.Display = myData.Process.Project & "\" & myData.Process.ProcessFolder & myData.Process.Process
                    txtProcess.Text = myData.Process.Display
                    myData.ProcessDesignTime.SetData(cmdProcess.GetDesignFieldReturnDF(myData.ProcessDesignTime.XPath))
                End If
            End With
            End Using

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    Public Sub ToggleMe(ByVal Enable As Boolean)

        Dim c As Control
        For Each c In Me.Controls
            If Not TypeOf c Is Label Then
                ' These three names are left in whatever enabled state they already have, and
                ' labels are skipped.
                If c.Name = "txtUser" Or c.Name = "txtPassword" Or c.Name = "txtDomain" Then

                Else
                    c.Enabled = Enable
                End If
            End If
        Next

    End Sub


    Private Sub ucIPC2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitButttons()
    End Sub

    ''' <summary>
    ''' Binds each field button to the event's process and its text box. Each button is limited to a
    ''' single field, with folio, activity and process fields hidden.
    ''' </summary>
    Private Sub InitButttons()
        cmdServer.K2Object = CType(CType(myData.K2Event, K2Studio.IEvent).Activity, K2Studio.IActivity).Process
        cmdServer.LinkedControl = txtServer
        cmdServer.MultipleField = False
        cmdServer.ShowFolio = False
        cmdServer.ShowActivityFields = False
        cmdServer.ShowProcessFields = False

        cmdPort.K2Object = CType(CType(myData.K2Event, K2Studio.IEvent).Activity, K2Studio.IActivity).Process
        cmdPort.LinkedControl = txtPort
        cmdPort.MultipleField = False
        cmdPort.ShowFolio = False
        cmdPort.ShowActivityFields = False
        cmdPort.ShowProcessFields = False

        cmdProcess.K2Object = CType(CType(myData.K2Event, K2Studio.IEvent).Activity, K2Studio.IActivity).Process
        cmdProcess.LinkedControl = txtProcess
        cmdProcess.MultipleField = False
        cmdProcess.ShowFolio = False
        cmdProcess.ShowActivityFields = False
        cmdProcess.ShowProcessFields = False

        myData.ProcessDesignTime.K2Process = CType(myData.K2Event, K2Studio.IEvent).Activity.Process
    End Sub

    Private Sub txtProcess_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtProcess.TextChanged
        Try
            ' Errors while updating the design-time data are ignored, so typing is never
            ' interrupted.
            If Not IsBusy Then myData.ProcessDesignTime.SetData(cmdProcess.GetDesignFieldReturnDF(myData.ProcessDesignTime.XPath))
        Catch ex As Exception

        End Try
    End Sub

End Class
