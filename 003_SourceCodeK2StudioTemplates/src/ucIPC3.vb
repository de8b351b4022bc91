' A wizard page that edits the links between this process's fields and the fields of another
' process chosen at design time, and lets the user pick a folio expression. PopulateUserControl
' fills the list view from myDataLinks and clears the links when the chosen process has changed.
' It also rebuilds ThisProcessData and IpcProcessData as field-expression strings, taking the
' second set from the target process found through its project and folder path. The Add, Edit,
' Remove and AutoLink handlers change myDataLinks and the list rows together, matching each row to
' its link by the IPC data text. PopulateUserControl must run before Add, Edit or AutoLink can
' offer any fields, because those handlers read the two collections it builds.
#Region "Imports"

Imports SourceCode.K2Utilities
Imports SourceCode.K2Utilities.TemplateController

#End Region

Partial Public Class ucIPC3
    Implements ITemplateItem

#Region "Properties & Declarations"

    ''' <summary>
    ''' Shared wizard state: folio, previous and current process path, code option and the K2 event
    ''' whose activity and process supply the fields.
    ''' </summary>
    Private myData As cIpcData
    ''' <summary>
    ''' Links shown in lvDataLink; every handler that changes a row also changes this list so the
    ''' two stay in step.
    ''' </summary>
    Private myDataLinks As cIpcDataLinks
    ''' <summary>
    ''' Expression strings such as Activity.DataFields("Name"), rebuilt by PopulateUserControl and
    ''' Nothing until it runs.
    ''' </summary>
    Friend ThisProcessData As Collection
    Friend IpcProcessData As Collection
    ''' <summary>
    ''' Only gates the message box in PopulateUserControl; the button handlers always report errors.
    ''' </summary>
    Public ReportError As Boolean = True

    ''' <summary>
    ''' Last mouse position in list-view client coordinates, used by the double-click handler to
    ''' find the row under the cursor.
    ''' </summary>
    Private MouseX As Integer
    Private MouseY As Integer

#End Region

    ''' <summary>
    ''' Use this overload before PopulateUserControl or SaveData, since the parameterless one leaves
    ''' myData and myDataLinks unset.
    ''' </summary>
    Sub New(ByVal Data As cIpcData, ByVal DataLinks As cIpcDataLinks)
        myData = Data
        myDataLinks = DataLinks
        InitializeComponent()
    End Sub
    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Public Methods"
    ''' <summary>
    ''' Saves the folio and accepts the page unconditionally; ErrorMessage is left unchanged.
    ''' </summary>
    Public Function IsValid(ByRef ErrorMessage As String) As Boolean Implements ITemplateItem.IsValid
        SaveData()
        Return True
    End Function
    Public Sub SaveData()
        myData.Folio = txtFolio.Text
    End Sub

    Dim m_SkipME As Boolean
    Public Property SkipMe() As Boolean Implements ITemplateItem.SkipMe
        Get
            Return m_SkipME
        End Get
        Set(ByVal Value As Boolean)
            m_SkipME = Value
        End Set
    End Property

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Try
            Dim HS As New frmLinkData
            Dim DL As New cIpcDataLink
            ' The new link DL is added to myDataLinks and to the list only if the dialog closes
            ' with OK.
            HS.Execute(ThisProcessData, IpcProcessData, frmLinkData.BuildAction.Add, myDataLinks, DL)
            If HS.DialogResult = Windows.Forms.DialogResult.OK Then
                myDataLinks.Add(DL)
                Dim LI As ListViewItem = lvDataLink.Items.Add(DL.ProcessData)
                LI.SubItems.Add(DL.IPCData)
                ' The direction is compared in upper case so the InOut value shows as "In/Out";
                ' any other value, such as In, shows its enum name.
                If DL.Direction.ToString.ToUpper = "INOUT" Then
                    LI.SubItems.Add("In/Out")
                Else
                    LI.SubItems.Add(DL.Direction.ToString)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        ToggleEditRemove()
    End Sub

    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click
        Try
            If lvDataLink.SelectedItems.Count > 0 Then
                ' Only the first selected row is edited, even when several are selected.
                Dim li As Short = lvDataLink.SelectedIndices(0)
                Dim HS As New frmLinkData
                ' The link is found by the row's IPC data text, so the row order need not match
                ' the order of myDataLinks.
                Dim DL As cIpcDataLink = FindDataLink(lvDataLink.Items(li).SubItems(1).Text)
                HS.Execute(ThisProcessData, IpcProcessData, frmLinkData.BuildAction.Edit, myDataLinks, DL)
                If HS.DialogResult = Windows.Forms.DialogResult.OK Then
                    ' After OK, the row is rewritten from DL, so whatever the dialog changed on
                    ' that link shows up here.
                    lvDataLink.Items(li).Text = DL.ProcessData
                    lvDataLink.Items(li).SubItems(1).Text = DL.IPCData
                    If DL.Direction.ToString = "InOut" Then
                        lvDataLink.Items(li).SubItems(2).Text = "In/Out"
                    Else
                        lvDataLink.Items(li).SubItems(2).Text = DL.Direction.ToString
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        ToggleEditRemove()
    End Sub

    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        If lvDataLink.SelectedItems.Count > 0 Then
            Dim li As Short
            ' Walking the selected indices from last to first keeps the remaining indices valid
            ' after each RemoveAt; with rows 1 and 3 selected, row 3 goes first, and row 1 is
            ' still at index 0 of the shrinking selection.
            For WhereTo As Int16 = lvDataLink.SelectedItems.Count - 1 To 0 Step -1
                li = lvDataLink.SelectedIndices(WhereTo)
                RemoveDataLink(lvDataLink.Items(li).SubItems(1).Text)
                lvDataLink.Items.RemoveAt(li)
            Next
        End If
        ToggleEditRemove()
    End Sub

    ''' <summary>
    ''' Returns the first link whose IPCData equals Key, ignoring case and surrounding spaces, or
    ''' Nothing if there is none.
    ''' </summary>
    Private Function FindDataLink(ByVal Key As String) As cIpcDataLink
        For I As Integer = 0 To myDataLinks.Count - 1
            If myDataLinks.Item(I).IPCData.ToUpper.Trim = Key.ToUpper.Trim Then Return myDataLinks.Item(I)
        Next
        Return Nothing
    End Function

    Private Sub RemoveDataLink(ByVal Key As String)
        For I As Integer = 0 To myDataLinks.Count - 1
            ' Exit For stops after the first match, so at most one link is removed per call, and
            ' the loop never runs past the end of the shortened list.
            If myDataLinks.Item(I).IPCData.ToUpper.Trim = Key.ToUpper.Trim Then myDataLinks.RemoveAt(I) : Exit For
        Next
    End Sub

    Public Sub PopulateUserControl()
        Try
            Try
                ' The inner Try lets the field setup below continue even if filling the list
                ' fails.
                lvDataLink.Items.Clear()
                For Each DL As cIpcDataLink In myDataLinks
                    Dim LI As ListViewItem = lvDataLink.Items.Add(DL.ProcessData)
                    LI.SubItems.Add(DL.IPCData)
                    If DL.Direction = cIpcDataLink.DataDirection.InOut Then
                        LI.SubItems.Add("In/Out")
                    Else
                        LI.SubItems.Add(DL.Direction.ToString)
                    End If
                Next
            Catch
            End Try
            ToggleEditRemove()

            ' If the process path differs from the one last shown, for example "Proj\ProcA" then
            ' "Proj\ProcB", the existing links name the old process's fields, so both the rows and
            ' the links are dropped.
            If myData.PreviousProcessName.ToUpper <> myData.ProcessDesignTime.DesignValue.ToUpper Then
                lvDataLink.Items.Clear()
                myDataLinks.Clear()
            End If

            myData.PreviousProcessName = myData.ProcessDesignTime.DesignValue

            ThisProcessData = New Collection
            IpcProcessData = New Collection
            txtFolio.Items.Clear()
            ' "None" is always the first folio choice; only data fields, not XML fields, are added
            ' after it.
            txtFolio.Items.Add("None")
            Dim Activity As K2Studio.Activity = myData.K2Event.Activity

            Dim DataFields As K2Studio.DataFields = Activity.DataFields
            Dim XmlFields As K2Studio.XmlFields = Activity.XmlFields
            Dim I As Integer

            For I = 0 To DataFields.Count - 1
                ThisProcessData.Add("Activity.DataFields(""" & DataFields.Item(I).Name & """" & ")", Nothing, Nothing, Nothing)
                txtFolio.Items.Add("Activity.DataFields(""" & DataFields.Item(I).Name & """" & ")")
            Next

            For I = 0 To XmlFields.Count - 1
                ThisProcessData.Add("Activity.XmlFields(""" & XmlFields.Item(I).Name & """" & ")", Nothing, Nothing, Nothing)
            Next

            Dim Process As K2Studio.Process = myData.K2Event.Activity.Process
            DataFields = Process.DataFields
            XmlFields = Process.XmlFields

            For I = 0 To DataFields.Count - 1
                ThisProcessData.Add("Process.DataFields(""" & DataFields.Item(I).Name & """" & ")", Nothing, Nothing, Nothing)
                txtFolio.Items.Add("Process.DataFields(""" & DataFields.Item(I).Name & """" & ")")
            Next

            For I = 0 To XmlFields.Count - 1
                ThisProcessData.Add("Process.XmlFields(""" & XmlFields.Item(I).Name & """" & ")", Nothing, Nothing, Nothing)
            Next

            Dim PF As K2Studio.ProcessFolder = myData.K2Event.Activity.Project.ProcessFolder
            ' The design value is a path: the first segment names the project, middle segments
            ' name nested folders and the last names the process. For "Proj\F1\F2\Proc", the loop
            ' walks F1 and F2.
            Dim Folders As String() = myData.ProcessDesignTime.DesignValue.Split("\"c)
            PF = myData.K2Event.Application.Solution.Projects.Item(Folders(0)).ProcessFolder
            For I = 1 To Folders.GetUpperBound(0) - 1
                PF = GetProcessFolder(PF, Folders(I))
            Next
            Process = PF.Processes.Item(Folders(I))
            DataFields = Process.DataFields
            XmlFields = Process.XmlFields

            ' The folio text is set only after the choices are loaded.
            txtFolio.Text = myData.Folio

            For I = 0 To DataFields.Count - 1
                ' Only process-level fields of the target are offered, so activity expressions on
                ' this side never find an IPC match.
                IpcProcessData.Add("Process.DataFields(""" & DataFields.Item(I).Name & """" & ")", Nothing, Nothing, Nothing)
            Next
            For I = 0 To XmlFields.Count - 1
                IpcProcessData.Add("Process.XmlFields(""" & XmlFields.Item(I).Name & """" & ")", Nothing, Nothing, Nothing)
            Next
            ToggleEditRemove()
        Catch ex As Exception
            If ReportError Then
                MsgBox(ex.Message, MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "K2.net Studio")
            End If
        End Try
    End Sub
    Private Function GetProcessFolder(ByVal ProcessFolder As K2Studio.ProcessFolder, ByVal Name As String) As K2Studio.ProcessFolder
        Return ProcessFolder.ProcessFolders.Item(Name)
    End Function

    Private Sub lvDataLink_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvDataLink.MouseMove
        MouseX = e.X
        MouseY = e.Y
    End Sub

    ''' <summary>
    ''' Double-clicking a row opens the editor; clicks on empty space do nothing.
    ''' </summary>
    Private Sub lvDataLink_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvDataLink.DoubleClick
        Dim X As Integer = Me.PointToClient(New Point(MouseX, MouseY)).X
        Dim Y As Integer = Me.PointToClient(New Point(MouseX, MouseY)).Y
        Dim LI As ListViewItem = lvDataLink.GetItemAt(MouseX, MouseY)
        If Not LI Is Nothing Then cmdEdit_Click(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Runs only while the list is enabled: one selected row enables Edit and Remove, several
    ''' enable only Remove, and none disables both.
    ''' </summary>
    Public Sub ToggleEditRemove()
        If lvDataLink.Enabled = True Then
            If lvDataLink.Items.Count <= 0 Then
                cmdEdit.Enabled = False
                cmdRemove.Enabled = False
            ElseIf lvDataLink.SelectedItems.Count = 1 Then
                cmdEdit.Enabled = True
                cmdRemove.Enabled = True
            ElseIf lvDataLink.SelectedItems.Count > 1 Then
                cmdEdit.Enabled = False
                cmdRemove.Enabled = True
            Else    '0 Items Selected
                cmdEdit.Enabled = False
                cmdRemove.Enabled = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Links each expression of this process to an identical expression in the target, ignoring
    ''' case, as an InOut link. For example, Process.DataFields("Amount") on both sides gets linked
    ''' unless a link to that IPC field already exists.
    ''' </summary>
    Private Sub cmdAutoLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAutoLink.Click
        Try
            If Not ThisProcessData Is Nothing Then
                For Each ProcessData As String In ThisProcessData
                    Dim IPCData As String
                    If Not IpcProcessData Is Nothing Then
                        For Each IPCData In IpcProcessData
                            If ProcessData.ToUpper = IPCData.ToUpper Then
                                ' If the matching IPC field is already linked, this expression is
                                ' skipped and the next one is tried.
                                If IpcItemExsists(IPCData) Then Exit For
                                Dim DL As New cIpcDataLink
                                DL.ProcessData = ProcessData
                                DL.IPCData = IPCData
                                DL.Direction = cIpcDataLink.DataDirection.InOut
                                myDataLinks.Add(DL)
                                Dim LI As New ListViewItem
                                LI.Text = DL.ProcessData
                                LI.SubItems.Add(DL.IPCData)
                                LI.SubItems.Add("In/Out")
                                lvDataLink.Items.Add(LI)
                                Exit For
                            End If
                        Next
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        lvDataLink.Refresh()
        ToggleEditRemove()
    End Sub

    ''' <summary>
    ''' Case-insensitive like FindDataLink, but without trimming spaces.
    ''' </summary>
    Private Function IpcItemExsists(ByVal NewIPCDataItem As String) As Boolean
        For Each DL As cIpcDataLink In myDataLinks
            If NewIPCDataItem.ToUpper = DL.IPCData.ToUpper Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Builds the expression text for a field, using Name for data fields and xPath for XML fields;
    ''' any other K2Type gives Nothing.
    ''' </summary>
    Private Function DisplayOpperhand(ByVal K2DataField As DataField) As String
        Select Case K2DataField.K2Type
            Case DataField.K2TypeEnum.ActivityDataField
                Return "Activity.DataFields(""" & K2DataField.Name & """" & ")"
            Case DataField.K2TypeEnum.ActivityXmlField
                Return "Activity.XmlFields(""" & K2DataField.xPath & """" & ")"
            Case DataField.K2TypeEnum.ProcessDataField
                Return "Process.DataFields(""" & K2DataField.Name & """" & ")"
            Case DataField.K2TypeEnum.ProcessXmlField
                Return "Process.XmlFields(""" & K2DataField.xPath & """" & ")"
        End Select
    End Function

    ''' <summary>
    ''' Each header click flips the sort direction and sorts by the clicked column.
    ''' </summary>
    Private Sub lvDataLink_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvDataLink.ColumnClick
        If lvDataLink.Sorting = Windows.Forms.SortOrder.Ascending Then
            lvDataLink.ListViewItemSorter = New ListViewItemComparerDesc(e.Column)
            lvDataLink.Sorting = Windows.Forms.SortOrder.Descending
        Else
            lvDataLink.ListViewItemSorter = New ListViewItemComparerAsc(e.Column)
            lvDataLink.Sorting = Windows.Forms.SortOrder.Ascending
        End If
        lvDataLink.Sort()
    End Sub

    Private Sub lvDataLink_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvDataLink.SelectedIndexChanged
        ToggleEditRemove()
    End Sub

    ''' <summary>
    ''' Keeps the folio in myData current without waiting for SaveData.
    ''' </summary>
    Private Sub txtFolio_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFolio.SelectedIndexChanged
        myData.Folio = txtFolio.Text
    End Sub

    ''' <summary>
    ''' Enabling marks the event as designed through this page ("GUI"), and disabling marks it as
    ''' code ("CODE"). The later ToggleEditRemove call only narrows Edit and Remove while the page
    ''' is enabled.
    ''' </summary>
    Public Sub ToggleMe(ByVal Enable As Boolean)
        txtFolio.Enabled = Enable
        cmdAdd.Enabled = Enable
        cmdAutoLink.Enabled = Enable
        cmdEdit.Enabled = Enable
        cmdRemove.Enabled = Enable
        lvDataLink.Enabled = Enable
        ToggleEditRemove()
        If Enable = True Then
            myData.CodeOption = "GUI"
        Else
            myData.CodeOption = "CODE"
        End If
    End Sub

    ''' <summary>
    ''' A disabled list takes the control's background so it looks inactive.
    ''' </summary>
    Private Sub lvDataLink_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvDataLink.EnabledChanged
        If lvDataLink.Enabled Then
            lvDataLink.BackColor = Color.White
        Else
            lvDataLink.BackColor = Me.BackColor
        End If
    End Sub

#End Region

End Class
