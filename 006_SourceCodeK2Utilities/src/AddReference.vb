' Helpers for a K2Studio project: finding the running assembly's folder, adding or removing a
' project reference by name, copying a file into the project's reference folder, and writing
' content to a temporary file. Errors are shown in a message box or swallowed, so callers get an
' empty string or Nothing rather than an exception. Shorter overloads pass default arguments to
' the fuller versions.
Imports System.Reflection

Public Class AddReference

    Public Function GetExecutingAssemblyPath() As String
        Dim strPath As String
        Dim intCount As Integer
        Dim strExePath As String
        Try

            strExePath = System.Reflection.Assembly.GetExecutingAssembly.Location
            Dim strFilePath() As String = strExePath.Split(New Char() {"\"c, "/"c})
            ' The loop stops before the last segment, which drops the file name, and also skips
            ' any segment ending in DLL. For example, "C:\Tools\K2\Util.dll" splits into C:,
            ' Tools, K2, Util.dll; the first three build "C:\Tools\K2\", and the trailing
            ' backslash is then cut off.
            For intCount = 0 To strFilePath.GetUpperBound(0) - 1
                'If the last 3 char = DLL then exclude it from the path
                If Right(strFilePath(intCount), 3).Trim.ToUpper() <> "DLL" Then
                    strPath = strPath & strFilePath(intCount) & "\"
                End If
            Next
            If strPath.Length > 0 Then
                GetExecutingAssemblyPath = Left(strPath, strPath.Length - 1)
            Else
                GetExecutingAssemblyPath = ""
            End If


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
            GetExecutingAssemblyPath = ""
        End Try

    End Function


    Public Function AddReference(ByVal strRefName As String, ByVal oK2Proj As K2Studio.Project, ByVal bUseGAC As Boolean) As Object
        ' Passes an empty full name. Neither overload assigns a return value, so callers always
        ' get Nothing.
        AddReference(strRefName, oK2Proj, bUseGAC, "")
    End Function


    Public Function AddReference(ByVal strRefName As String, ByVal oK2Proj As K2Studio.Project, ByVal bUseGAC As Boolean, ByVal strFullName As String) As Object
        Try
            Dim oRefs As K2Studio.References
            Dim oReference As K2Studio.Reference

            oRefs = oK2Proj.References

            Try
                ' If the lookup returns Nothing or throws, the reference is added with the given
                ' full name and GAC flag. An existing reference is left unchanged.
                oReference = oRefs.Item(strRefName)
                If IsNothing(oReference) Then oReference = oRefs.Add(strRefName, strFullName, bUseGAC)
            Catch
                If IsNothing(oReference) Then
                    oReference = oRefs.Add(strRefName, strFullName, bUseGAC)
                Else
                    'already exists, do nothing
                    Exit Function
                End If
            End Try

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Function

    Public Function RemoveReference(ByVal strRefName As String, ByVal oK2Proj As K2Studio.Project) As Object
        Try
            Dim oRefs As K2Studio.References
            Dim strX As String

            oRefs = oK2Proj.References
            Dim intItem As Integer
            ' Names are matched without regard to case, and only the first match is removed. Exit
            ' For stops the loop from indexing into the collection after it has shrunk. Any error
            ' is ignored.
            For intItem = 0 To oRefs.Count - 1
                strX = oRefs.Item(intItem).Name
                If oRefs.Item(intItem).Name.ToUpper = strRefName.ToUpper Then
                    oRefs.Remove(intItem)
                    Exit For
                End If
            Next

        Catch
        End Try
    End Function

    Public Sub CopyFilesToBin(ByVal strSourcePath As String, ByVal strFileName As String, ByVal K2Proj As K2Studio.Project)
        ' This overload never overwrites an existing file in the reference folder.
        CopyFilesToBin(strSourcePath, strFileName, K2Proj, False)
    End Sub

    Public Sub CopyFilesToBin(ByVal strSourcePath As String, ByVal strFileName As String, ByVal K2Proj As K2Studio.Project, ByVal overWrite As Boolean)
        Dim oBin As System.IO.DirectoryInfo
        Dim oFile As System.IO.File
        ' The target is the project's ReferenceFolder, and the copy runs only if that folder
        ' exists. A failed copy, such as the file already existing when overWrite is False, is
        ' ignored silently.
        Dim oBinPath As String = K2Proj.References.ReferenceFolder
        Try
            oBin = New System.IO.DirectoryInfo(oBinPath)

            If oBin.Exists Then
                'copy the file here
                Try
                    System.IO.File.Copy(strSourcePath & "\" & strFileName, oBinPath & "\" & strFileName, overWrite)
                Catch

                End Try

            End If

            oBin = Nothing
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
        oBin = Nothing
        oFile = Nothing
    End Sub

    Public Function CreateTempFile(ByVal strTempPath As String, ByVal objContent As Object, ByRef strIEPath As String, ByVal strFileName As String) As String
        Dim f As System.IO.FileStream
        Dim sw As System.IO.StreamWriter
        Dim oKey As Microsoft.Win32.RegistryKey
        Dim oFolder As System.IO.DirectoryInfo

        Try

            ' Fills the ByRef strIEPath with the IE install path plus IEXPLORE.EXE. It is left
            ' unchanged if the key is missing.
            oKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("software\microsoft\IE Setup\Setup")
            If Not IsNothing(oKey) Then
                strIEPath = oKey.GetValue("Path", "") & "\IEXPLORE.EXE"
                oKey.Close()
            End If

            If strTempPath.Trim.Length > 0 Then
                If Right(strTempPath, 1) <> "\" Then strTempPath = strTempPath & "\"
            Else
                ' With no temp path given, this drops the last 15 characters of the assembly
                ' location and appends "Temp\". The folder lands beside the assembly only when the
                ' assembly's file name is exactly 15 characters long.
                strTempPath = Left(Reflection.Assembly.GetExecutingAssembly.Location, Reflection.Assembly.GetExecutingAssembly.Location.Length - 15) & "Temp\"
            End If

            oFolder = New System.IO.DirectoryInfo(strTempPath)

            If Not oFolder.Exists Then oFolder.Create()

            ' Deleting first makes the new content replace the old file rather than add to it.
            If System.IO.File.Exists(strTempPath & strFileName) Then System.IO.File.Delete(strTempPath & strFileName)

            'Create file and load contents
            f = System.IO.File.Create(strTempPath & strFileName)
            sw = New System.IO.StreamWriter(f)
            sw.Write(objContent)
            sw.Close()
            f.Close()

            ' Returns the full file path on success, and an empty string if the file is missing or
            ' any step throws.
            If System.IO.File.Exists(strTempPath & strFileName) Then
                CreateTempFile = strTempPath & strFileName
            Else
                CreateTempFile = ""
            End If

        Catch ex As Exception
            CreateTempFile = ""
        End Try

    End Function
End Class
