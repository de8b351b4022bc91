' Keeps a ListView of chosen references and moves referenced files between a workspace folder and
' its TempLib subfolder. AddFileToList adds a row of name, type label and file name unless the
' name is already listed, and RemoveFile deletes one file. CopyFilesToTempLib stashes the files
' named in a ReferencesCollection into TempLib. CopyFilesToBin later restores whatever TempLib
' holds into the workspace, so it relies on CopyFilesToTempLib having run with the same path.
Imports System.Windows.Forms
Imports System.IO

Public Class SelectedList
    Public oSelectedList As ListView
    Public Enum FileType
        NET = 1
        COM = 2
        FILE = 3
    End Enum
    Public Function AddFileToList(ByVal strName As String, ByVal strFileName As String, ByVal FileType As FileType)
        Dim lvItem As New ListViewItem
        ' Compares against the first column without regard to case or surrounding spaces; a match
        ' leaves the list unchanged.
        For Each lvItem In oSelectedList.Items
            If Trim(strName.ToUpper) = Trim(lvItem.SubItems(0).Text.ToUpper) Then
                Exit Function
            End If
        Next
        Dim strType As String
        Select Case FileType
            Case SelectedList.FileType.NET
                strType = ".NET"
            Case SelectedList.FileType.COM
                strType = "COM"
            Case SelectedList.FileType.FILE
                strType = "File"
        End Select
        lvItem = oSelectedList.Items.Add(strName)
        lvItem.SubItems.Add(strType)
        lvItem.SubItems.Add(strFileName)
        lvItem = Nothing
    End Function

    Public Function RemoveFile(ByVal strPath As String, ByVal strFile As String) As Boolean
        Dim fileLiabrary As File
        Dim strFilePath As String = strPath & "\" & strFile
        ' Returns True when the file is missing, deleted or fails to delete. Only an error outside
        ' the inner Try returns False and shows a message.
        Try
            If System.IO.File.Exists(strFilePath) Then
                Try
                    System.IO.File.Delete(strFilePath)
                    RemoveFile = True
                Catch ex1 As Exception
                    RemoveFile = True
                End Try
            Else
                RemoveFile = True
            End If
        Catch ex As Exception
            RemoveFile = False
            MsgBox(ex.Message, vbInformation, "K2.net Studio")
        End Try
        fileLiabrary = Nothing
    End Function
    ' Copies files from the workspace to the TempLib directory.
    Public Sub CopyFilesToTempLib(ByVal strPath As String, ByVal oCollection As ReferencesCollection)

        Dim iVar As Integer
        Dim di As DirectoryInfo
        Dim fi As FileInfo
        Dim fileLiabrary As File
        Dim oArrayList As New ArrayList
        ' TempLib always sits directly under strPath, and CopyFilesToBin uses the same rule to
        ' find it.
        Dim strNewPath As String = strPath & "\TempLib"
        Try

            di = New DirectoryInfo(strNewPath)
            ' An existing TempLib is emptied in two passes: file paths are collected, then each is
            ' deleted. Failures are ignored, so a locked file stays and may be overwritten below.
            If Not di.Exists Then
                'Create TempLib directory
                di.Create()
            Else
                ' Remove all files
                Dim fiA As FileInfo
                For Each fiA In di.GetFiles("*.*")
                    Try
                        oArrayList.Add(fiA.FullName)
                    Catch

                    End Try

                Next
                fiA = Nothing
                di = Nothing


                For iVar = 0 To oArrayList.Count - 1
                    Try
                        System.IO.File.Delete(oArrayList(iVar).ToString.Trim)
                    Catch
                    End Try
                Next
            End If
            ' Copy files from Workspace to TempLib
            For iVar = 0 To oCollection.Count - 1
                ' Names are taken relative to strPath. A name with no file there is skipped
                ' without notice, and a failed copy shows a message and moves on to the next.
                If System.IO.File.Exists(strPath & "\" & oCollection(iVar).Name) Then
                    fi = New FileInfo(strPath & "\" & oCollection(iVar).Name)
                    Try
                        ' A file left over in TempLib under the same name is overwritten.
                        fi.CopyTo(strNewPath & "\" & oCollection(iVar).Name, True)
                    Catch ex1 As Exception
                        MsgBox(ex1.Message, vbInformation, "K2.net Studio")
                    End Try
                End If
            Next

        Catch ex As Exception

            MsgBox(ex.Message, vbInformation, "K2.net Studio")
        End Try
        di = Nothing
        fi = Nothing
        fileLiabrary = Nothing

    End Sub
    Public Sub CopyFilesToBin(ByVal strPath As String)
        Dim di As DirectoryInfo
        Dim fi As FileInfo
        Dim fileLiabrary As File
        Dim strNewPath As String = strPath & "\TempLib"
        Try
            ' Only top-level files are deleted, and this happens even when TempLib does not exist,
            ' which leaves the workspace without those files.
            di = New DirectoryInfo(strPath)
            If di.Exists Then
                ' Empty workspace first
                Dim fiA As FileInfo
                For Each fiA In di.GetFiles("*.*")
                    Try
                        System.IO.File.Delete(fiA.FullName)
                    Catch
                    End Try
                Next
            End If
            di = Nothing
            di = New DirectoryInfo(strNewPath)
            If di.Exists Then
                ' First, copy to workspace
                Dim fiA As FileInfo
                Dim blnCopyFailed As Boolean = False
                ' Copies overwrite existing files. A single failure is recorded so that TempLib is
                ' kept below, while files already restored stay in the workspace.
                For Each fiA In di.GetFiles("*.*")
                    Try
                        fiA.CopyTo(strPath & "\" & fiA.Name, True)
                    Catch ex1 As Exception
                        blnCopyFailed = True
                        MsgBox(ex1.Message, vbInformation, "K2.net Studio")
                    End Try

                Next
                fiA = Nothing
                ' Second, empty TempLib when every file was copied back
                If Not blnCopyFailed Then
                    For Each fiA In di.GetFiles("*.*")
                        Try
                            System.IO.File.Delete(fiA.FullName)
                        Catch

                        End Try
                    Next
                End If

            End If

            di = Nothing
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, "K2.net Studio")
        End Try
        di = Nothing
        fi = Nothing
        fileLiabrary = Nothing
    End Sub
End Class
