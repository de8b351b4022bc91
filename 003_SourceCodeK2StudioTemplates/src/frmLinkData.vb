' Runs a modal dialog that adds or edits one IPC data link, pairing a process data field with an
' IPC data field and a direction. Execute fills the two combo boxes from the supplied collections,
' pre-fills them in Edit mode, and then blocks in ShowDialog. The OK handler checks the entries
' with IsValid, getFieldType and IpcItemExsists before writing them into m_DataLink. m_DataLinks
' is only read, for the duplicate check. EditIpcItem keeps the edited link's original IPC value so
' that leaving it unchanged is not flagged as a duplicate.
Option Strict On
Option Explicit On 


Friend Class frmLinkData
    Inherits System.Windows.Forms.Form

    Private m_DataLink As cIpcDataLink
    Private m_DataLinks As cIpcDataLinks
    Private m_Action As BuildAction
    ''' <summary>
    ''' Holds the IPC value the link had when it was opened for Edit. It stays empty in Add mode, so
    ''' any matching entry counts as a duplicate there.
    ''' </summary>
    Private EditIpcItem As String = ""

    Public Enum BuildAction

        Add
        Edit

    End Enum

    Private Enum FieldType
        DataFields
        XmlFields
    End Enum


#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    Public Sub Execute(ByVal ThisProcessData As Collection, ByVal IpcProcessData As Collection, ByVal Action As BuildAction, ByRef oDataLinks As cIpcDataLinks, ByRef oDataLink As cIpcDataLink)

        m_Action = Action
        m_DataLink = oDataLink
        m_DataLinks = oDataLinks
        Dim strVal As String

        If ThisProcessData Is Nothing = False Then
            For Each strVal In ThisProcessData
                Me.cboProcData.Items.Add(strVal)
            Next
        End If

        If IpcProcessData Is Nothing = False Then
            For Each strVal In IpcProcessData
                Me.cboIpcData.Items.Add(strVal)
            Next
        End If

        If m_Action = BuildAction.Edit Then
            Me.cboProcData.Text = oDataLink.ProcessData
            Me.cboIpcData.Text = oDataLink.IPCData
            EditIpcItem = oDataLink.IPCData
            ' The enum name InOut is shown as In\Out, the same text cmdOK_Click maps back to
            ' DataDirection.InOut.
            Me.cboDirection.Text = oDataLink.Direction.ToString()
            If oDataLink.Direction.ToString = "InOut" Then
                Me.cboDirection.Text = "In\Out"
            End If

        End If

        ' Blocks until cmdOK_Click or cmdCancel_Click closes the form.
        Me.ShowDialog()

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Application.DoEvents()

        If Me.cboProcData.Text = "" Then
            MsgBox("Please select process data", MsgBoxStyle.Information, "K2.net Studio")
            Me.cboProcData.Focus()
            Exit Sub
        Else
            If IsValid(Me.cboProcData.Text) = False Then

                MsgBox("Data field must be in format:                      " & vbCrLf & _
                        "    Process.DataFields(""FieldName"") or " & vbCrLf & _
                        "    Process.XmlFields(""FieldName"") or " & vbCrLf & _
                        "    Activity.DataFields(""FieldName"") or " & vbCrLf & _
                        "    Activity.XmlFields(""FieldName"")" & vbCrLf _
                        , MsgBoxStyle.Information, "K2.net Studio")
                Me.cboProcData.Focus()
                Exit Sub

            End If
        End If

        If Me.cboIpcData.Text = "" Then
            MsgBox("Please select IPC data", MsgBoxStyle.Information, "K2.net Studio")
            Me.cboIpcData.Focus()
            Exit Sub
        Else
            If IsValid(Me.cboIpcData.Text) = False Then

                MsgBox("Data field must be in format:                      " & vbCrLf & _
                        "    Process.DataFields(""FieldName"") or " & vbCrLf & _
                        "    Process.XmlFields(""FieldName"") or " & vbCrLf & _
                        "    Activity.DataFields(""FieldName"") or " & vbCrLf & _
                        "    Activity.XmlFields(""FieldName"")" & vbCrLf _
                        , MsgBoxStyle.Information, "K2.net Studio")
                Me.cboIpcData.Focus()
                Exit Sub

            End If
        End If

        ' Both sides must be the same kind. For example, Process.DataFields paired with
        ' Activity.XmlFields is rejected here.
        If Me.getFieldType(Me.cboProcData.Text) <> getFieldType(Me.cboIpcData.Text) Then

            MsgBox("Unable to match data fields with XML fields", MsgBoxStyle.Information, "K2.net Studio")
            Me.cboIpcData.Focus()
            Exit Sub

        End If

        If Me.cboDirection.Text = "" Then
            MsgBox("Please select a direction", MsgBoxStyle.Information, "K2.net Studio")
            Me.cboDirection.Focus()
            Exit Sub
        End If

        If IpcItemExsists(Me.cboIpcData.Text, EditIpcItem) Then
            MsgBox("IPC Data already selected", MsgBoxStyle.Information, "K2.net Studio")
            Me.cboIpcData.Focus()
            Exit Sub
        End If

        ' Set before the link is written. If the direction text matches none of the three cases
        ' below, the link's Direction is left as it was.
        Me.DialogResult = DialogResult.OK

        m_DataLink.ProcessData = Me.cboProcData.Text
        m_DataLink.IPCData = Me.cboIpcData.Text

        Select Case Me.cboDirection.Text

            Case "In"
                m_DataLink.Direction = cIpcDataLink.DataDirection.In
            Case "Out"
                m_DataLink.Direction = cIpcDataLink.DataDirection.Out
            Case "In\Out"
                m_DataLink.Direction = cIpcDataLink.DataDirection.InOut

        End Select

        Me.Close()

    End Sub

    ''' <summary>
    ''' Case-insensitive prefix check. A string shorter than the prefix being tested makes Substring
    ''' throw, and the exception is caught as False. The checks run in order with lengths 17, 18, 19
    ''' and 18, so text shorter than 19 characters that is not a process field fails before the
    ''' activity.xmlfields test is reached.
    ''' </summary>
    Private Function IsValid(ByVal FieldDisplay As String) As Boolean

        Try

            If FieldDisplay.Substring(0, 17).ToLower() = "process.xmlfields" Then
                Return True
            End If

            If FieldDisplay.Substring(0, 18).ToLower() = "process.datafields" Then
                Return True
            End If

            If FieldDisplay.Substring(0, 19).ToLower() = "activity.datafields" Then
                Return True
            End If

            If FieldDisplay.Substring(0, 18).ToLower() = "activity.xmlfields" Then
                Return True
            End If

            Return False

        Catch ex As Exception

            Return False

        End Try

    End Function

    ''' <summary>
    ''' DataFields is tested first. Text containing neither word falls off the end and returns the
    ''' enum default, DataFields, but IsValid has already ruled that case out by the time this is
    ''' called.
    ''' </summary>
    Private Function getFieldType(ByVal FieldDisplay As String) As FieldType

        If InStr(FieldDisplay.ToLower, "datafields") > 0 Then
            Return FieldType.DataFields
        End If

        If InStr(FieldDisplay.ToLower, "xmlfields") > 0 Then
            Return FieldType.XmlFields
        End If

    End Function

    ''' <summary>
    ''' Closes without writing anything to m_DataLink.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Compares case-insensitively against every existing link. A match is ignored only when the
    ''' new text equals EditIpcItem exactly, so an edited link that keeps its own value passes. In
    ''' Add mode EditIpcItem is empty, so any match returns True.
    ''' </summary>
    Private Function IpcItemExsists(ByVal NewIPCDataItem As String, ByVal OldIpcItem As String) As Boolean

        For Each oKeyData As cIpcDataLink In m_DataLinks

            '--Make sure the keydata is not already there.

            If NewIPCDataItem.ToUpper() = oKeyData.IPCData.ToUpper Then
                If EditIpcItem <> NewIPCDataItem Then
                    Return True
                End If
            End If

        Next

        Return False

    End Function

End Class
