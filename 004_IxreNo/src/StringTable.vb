' Execute copies the project's export servers into wrapper objects, shows them in frmStringSheet
' and calls Save only when the dialog returns OK. Save relies on m_Project and
' frmStringSheet.oExportServers set by Execute, so it runs only after Execute. Exceptions in
' either step end in a message box, not a rethrow.
Imports System.Collections.Generic

Imports K2Studio
Public Class StringTable
    Private m_Project As K2Studio.Project
    Private frmStringSheet As New frmStringSheet

    Public Function Execute(ByVal project As K2Studio.Project)

        Try
            m_Project = project

            Dim oExportServers As IxreNo.ExportServers = New IxreNo.ExportServers(m_Project.ExportServers)
            frmStringSheet.oExportServers = oExportServers

            If (frmStringSheet.ShowDialog() = DialogResult.OK) Then
                Save()
                frmStringSheet.Close()
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try

    End Function

    Private Sub Save()
        Try
            Dim exportsserver As K2Studio.ExportServer
            Dim oStringTableEntry As StringTableEntry
            Dim oExportServer As ExportServer
            Dim x As Integer
            Dim exportservers As K2Studio.ExportServers = m_Project.ExportServers()

            If (Not IsNothing(frmStringSheet.oExportServers)) Then
                For Each oExportServer In frmStringSheet.oExportServers.ExportServers.Values
                    exportsserver = Nothing
                    exportsserver = exportservers.Item(oExportServer.Name)

                    If (Not IsNothing(exportsserver)) Then
                        ' Removing from the last index down keeps the remaining indexes valid
                        ' while the table empties, so the old entries are all replaced by the
                        ' edited set.
                        For x = exportsserver.StringTable.Count - 1 To 0 Step -1
                            exportsserver.StringTable.Remove(x)
                        Next

                        For Each oStringTableEntry In oExportServer.StringTableEntries.Values
                            ' Names and values are trimmed on the way back, although the copies
                            ' held them untrimmed.
                            exportsserver.StringTable.Add(oStringTableEntry.Name.Trim, oStringTableEntry.ReplaceWith.Trim)
                        Next

                    End If

                Next
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try

    End Sub

End Class
