' Adds or edits one string table entry, a name and its replacement value, on the export server of
' a process's project whose trimmed name matches ExportServerName ignoring case, and can apply the
' change to every server in oExportServers. The constructor finds the server and its table, loads
' the entry when editing, and fills the text boxes through PopulateForm. OK runs ValidateForm and
' then SaveStringTableEntry, and closes with DialogResult.OK only when both return True.
Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports K2Studio

Public Class StringTableFieldDetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Read only when chkUpdateEntryForAllServers is checked; this class never assigns it, so the
    ''' caller must set it before OK, or saving reports that no export servers were found.
    ''' </summary>
    Public oExportServers As K2Studio.ExportServers
    Private oExportServer As K2Studio.ExportServer
    Private oStringTable As K2Studio.StringTable
    Public oStringTableEntry As K2Studio.StringTableEntry
    ''' <summary>
    ''' Holds the entry's name as it was before editing. ValidateForm skips it in the duplicate
    ''' check, and the all-servers edit looks entries up by it.
    ''' </summary>
    Private CurrentName As String = ""
    Private bAdd As Boolean = False

    Public Sub New(ByVal oProcess As K2Studio.Process, ByVal ExportServerName As String, ByVal Add As Boolean, Optional ByVal StringTableEntryName As String = "")
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Try
            If Not IsNothing(oProcess) Then
                bAdd = Add
                CurrentName = StringTableEntryName

                If oProcess.Project.ExportServers.Count > 0 Then
                    ' The loop never stops early, so if several servers match, the last match is
                    ' the one kept.
                    For ExportServerCount As Int32 = 0 To oProcess.Project.ExportServers.Count - 1
                        If oProcess.Project.ExportServers.Item(ExportServerCount).Name.Trim.ToUpper = ExportServerName.Trim.ToUpper Then
                            oExportServer = oProcess.Project.ExportServers.Item(ExportServerCount)
                            oStringTable = oExportServer.StringTable

                            If Not bAdd Then oStringTableEntry = oStringTable.Item(CurrentName)
                        End If
                    Next
                End If

                PopulateForm()
            End If

        Catch ex As Exception
            ' Errors are only shown, so the dialog still opens with whatever was loaded.
            MsgBox(ex.Message, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "K2.net Studio")
        End Try
    End Sub

#Region " Methods "
    Public Sub PopulateForm()
        Try
            If Not IsNothing(oExportServer) Then
                txtExportServerName.Text = oExportServer.Name
                txtExportServerName.ReadOnly = True
            End If

            ' For an add, or an edit whose entry was not loaded, both boxes are cleared.
            If Not bAdd And Not IsNothing(oStringTableEntry) Then
                txtValue.Text = oStringTableEntry.Name
                txtReplaceWith.Text = oStringTableEntry.Value
            Else
                txtValue.Text = ""
                txtReplaceWith.Text = ""
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "K2.net Studio")
        End Try
    End Sub

    Public Function ValidateForm() As Boolean
        If txtValue.Text.Trim.Length = 0 Then
            MsgBox("Please enter a Name.", MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "K2.net Studio")
            txtValue.Focus()
            Return False
        End If

        ' Names are compared trimmed and in upper case against the selected server's table only.
        ' Editing "Host" and typing " host " matches only the entry's own name, so it passes;
        ' typing "PORT" when "Port" exists fails.
        For StringTableEntryCount As Int32 = 0 To oStringTable.Count - 1
            If oStringTable.Item(StringTableEntryCount).Name.Trim.ToUpper = txtValue.Text.Trim.ToUpper And Not oStringTable.Item(StringTableEntryCount).Name.Trim.ToUpper = CurrentName.Trim.ToUpper Then
                MsgBox("A String Table entry with this Name already exists, please enter a new Name.", MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "K2.net Studio")
                txtValue.Focus()
                Return False
            End If
        Next

        Return True
    End Function

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            ' AndAlso means saving runs only after validation passes; a failed save leaves the
            ' dialog open.
            If (ValidateForm() AndAlso SaveStringTableEntry()) Then
                DialogResult = DialogResult.OK
                Close()
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "K2.net Studio")
        End Try
    End Sub

    Public Function SaveStringTableEntry() As Boolean
        Try
            If chkUpdateEntryForAllServers.Checked Then
                If Not IsNothing(oExportServers) Then
                    For ExportServerCount As Int32 = 0 To oExportServers.Count - 1
                        Dim oStringTable As K2Studio.StringTable = oExportServers.Item(ExportServerCount).StringTable

                        If bAdd Then
                            Try
                                ' After the loop, oStringTableEntry refers to the entry added to
                                ' the last server.
                                oStringTableEntry = oStringTable.Add(txtValue.Text.Trim, txtReplaceWith.Text.Trim)

                            Catch ex As Exception
                                ' This depends on the exact exception text. On a duplicate name,
                                ' the existing entry is removed and added again, so the add
                                ' overwrites it with the new value. Any other error is rethrown to
                                ' the outer handler, and servers that were already processed keep
                                ' their changes.
                                If ex.Message.Trim = "Item already exists in collection" Then
                                    oStringTable.Remove(txtValue.Text.Trim)
                                    oStringTableEntry = oStringTable.Add(txtValue.Text.Trim, txtReplaceWith.Text.Trim)
                                Else
                                    Throw New Exception(ex.Message)
                                End If
                            End Try

                        Else
                            Dim oExistingEntry As K2Studio.StringTableEntry = Nothing
                            Try
                                ' Servers with no entry under the original name are skipped.
                                ' Failures while renaming or updating go to the outer handler.
                                oExistingEntry = oStringTable.Item(CurrentName.Trim)

                            Catch ex As Exception
                            End Try

                            ' A server whose table has no entry under the original name is left
                            ' unchanged.
                            If Not IsNothing(oExistingEntry) Then
                                oStringTableEntry = oExistingEntry
                                oStringTableEntry.Name = txtValue.Text.Trim
                                oStringTableEntry.Value = txtReplaceWith.Text.Trim
                            End If
                        End If
                    Next
                Else
                    Throw New Exception("No Export servers were found.")
                End If

            ElseIf bAdd Then
                oStringTableEntry = oStringTable.Add(txtValue.Text.Trim, txtReplaceWith.Text.Trim)
            Else
                ' A single-server edit changes, in place, the entry object that the constructor
                ' loaded.
                oStringTableEntry.Name = txtValue.Text.Trim
                oStringTableEntry.Value = txtReplaceWith.Text.Trim
            End If

            ' Returning True lets cmdOK_Click set the result and close the dialog.
            Return True

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "K2.net Studio")
            Return False
        End Try
    End Function

#End Region

End Class
