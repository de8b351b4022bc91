' Collects registered COM type libraries from the local machine's registry and shows them in a
' ListView. PopulateMyList calls ReadRegistry, which walks HKLM\SOFTWARE\Classes\TypeLib and fills
' three parallel ArrayLists with a library's name, its file path and the last segment of the key
' the name was read from. PopulateMyList then turns each collected index into a row with two
' subitems. Both methods share those lists and the str fields as scratch state, and lstCOM must be
' set before the call because errors are also reported as rows in it.
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Microsoft.VisualBasic

Public Class PopulateCOMList
    Public lstCOM As ListView
    Public myActiveXCollection As New Collection
    Dim oActiveXNames As New ArrayList
    Dim oActiveXPath As New ArrayList
    Dim oActiveXTypeLib As New ArrayList

    Dim strActiveXName As String = ""
    Dim strActiveXPath As String = ""
    Dim strActiveXTypeLib As String = ""


    Public Function PopulateMyList()
        Dim lvItem As ListViewItem
        Dim oVObject As Object
        Try
            ReadRegistry(Registry.LocalMachine, "SOFTWARE\Classes\TypeLib", "Count", oVObject)
            Dim ivar As Integer
            ' Each row has its own Try, so an entry that fails to convert or add is skipped and
            ' the rest still appear.
            For ivar = 0 To oActiveXNames.Count - 1

                Try

                    strActiveXName = ""
                    strActiveXPath = ""
                    strActiveXTypeLib = ""

                    strActiveXName = CType(oActiveXNames(ivar), String)
                    strActiveXPath = CType(oActiveXTypeLib(ivar), String)
                    strActiveXTypeLib = CType(oActiveXPath(ivar), String)
                    lvItem = lstCOM.Items.Add(strActiveXName)
                    lvItem.SubItems.Add(strActiveXPath)
                    lvItem.SubItems.Add(strActiveXTypeLib)
                Catch
                End Try


            Next
            lvItem = Nothing
            oVObject = Nothing
        Catch ex As Exception
        End Try

    End Function


    Public Sub ReadRegistry(ByVal ParentKey As RegistryKey, ByVal SubKey As String, ByVal ValueName As String, ByRef Value As Object)
        Try

            ' Opened read-only; a missing key ends up as one error row in lstCOM.
            Dim rKey As RegistryKey = ParentKey.OpenSubKey(SubKey, False)
            If rKey Is Nothing Then
                Throw New Exception("The registry key doesn't exist")
            End If
            Dim rKeySubNames() As String = rKey.GetSubKeyNames
            Dim lstTypeLib() As String
            Dim lstVersion() As String
            Dim lstTempTypeLib() As String
            Dim lstName() As String
            Dim rSubKey As RegistryKey
            Dim rSubKey1 As RegistryKey
            Dim rSubKey2 As RegistryKey
            Dim rSubKey3 As RegistryKey
            Dim i, j, k As Long
            For i = 0 To rKeySubNames.GetUpperBound(0)

                Try
                    strActiveXName = ""
                    strActiveXPath = ""
                    strActiveXTypeLib = ""
                    rSubKey = rKey.OpenSubKey(rKeySubNames.GetValue(i))

                    lstTypeLib = rSubKey.GetSubKeyNames

                    ' Only the first subkey of each entry is read, because every path through this
                    ' loop reaches an Exit For on its first pass.
                    For j = 0 To lstTypeLib.GetUpperBound(0)


                        rSubKey1 = rSubKey.OpenSubKey(lstTypeLib.GetValue(j))
                        lstVersion = rSubKey1.GetSubKeyNames
                        If IsNothing(rSubKey1.Name) Then
                            strActiveXTypeLib = ""
                        Else
                            ' Keeps the last segment of the full key name; for example,
                            ' ...\TypeLib\X\1.0 gives 1.0.
                            lstTempTypeLib = Split(rSubKey1.Name, "\")
                            strActiveXTypeLib = CType(lstTempTypeLib.GetValue(lstTempTypeLib.GetLength(0) - 1), String)
                        End If

                        ' The first subkey under it is taken, and its win32 subkey supplies the
                        ' path. If either is absent, a later read throws and the entry is dropped.
                        rSubKey2 = rSubKey1.OpenSubKey(lstVersion.GetValue(0))
                        lstName = rSubKey2.GetSubKeyNames
                        rSubKey3 = rSubKey2.OpenSubKey("win32")

                        ' The key's default value is the display name. A missing or blank value
                        ' leaves strActiveXName empty, so the check after the loop does not record
                        ' the entry.
                        If IsNothing(rSubKey1.GetValue("")) Then
                            strActiveXName = ""
                            Exit For
                        ElseIf Trim(rSubKey1.GetValue("")) <> "" Then
                            strActiveXName = CType(rSubKey1.GetValue(""), String)
                            If IsNothing(rSubKey3.GetValue("")) Then
                                strActiveXPath = ""
                            Else
                                Dim lstTemp() As String
                                ' If the last segment has a dot, the whole value is kept.
                                ' Otherwise, when the segment before it has a dot, the last
                                ' segment is dropped: C:\Lib\a.dll\3 becomes C:\Lib\a.dll. With
                                ' neither, the path stays empty, and a dotless value without a
                                ' backslash throws.
                                lstTemp = Split(CType(rSubKey3.GetValue(""), String), "\")
                                If InStr(lstTemp.GetValue(lstTemp.GetUpperBound(0)).ToString, ".") > 0 Then
                                    strActiveXPath = CType(rSubKey3.GetValue(""), String)
                                Else
                                    If InStr(lstTemp.GetValue(lstTemp.GetUpperBound(0) - 1).ToString, ".") > 0 Then
                                        Dim tstr As String = ""
                                        For k = 0 To lstTemp.GetUpperBound(0) - 1
                                            tstr += lstTemp.GetValue(k) & "\"
                                        Next
                                        If tstr.Length > 0 Then
                                            strActiveXPath = Left(tstr, tstr.Length - 1)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        Exit For
                    Next
                    ' Only entries with a non-blank name are recorded, and all three lists are
                    ' appended together so that an index refers to the same entry in each.
                    If strActiveXName.Trim.Length > 0 Then
                        oActiveXNames.Add(strActiveXName.Trim)
                        oActiveXPath.Add(strActiveXPath.Trim)
                        oActiveXTypeLib.Add(strActiveXTypeLib.Trim)
                    End If
                Catch

                Finally
                    ' Runs on success and failure alike, closing whichever keys were opened.
                    ' Resetting them to Nothing stops a key from one entry being closed again
                    ' during the next.
                    If rSubKey3 IsNot Nothing Then rSubKey3.Close()
                    If rSubKey2 IsNot Nothing Then rSubKey2.Close()
                    If rSubKey1 IsNot Nothing Then rSubKey1.Close()
                    If rSubKey IsNot Nothing Then rSubKey.Close()
                    rSubKey3 = Nothing
                    rSubKey2 = Nothing
                    rSubKey1 = Nothing
                    rSubKey = Nothing
                End Try
            Next
            rKey.Close()
            rKey = Nothing
            rSubKey = Nothing
            rSubKey1 = Nothing
            rSubKey2 = Nothing
            rSubKey3 = Nothing

        Catch ex As Exception
            lstCOM.Items.Add("Error occurs in ReadRegistry" & ex.Message)
        End Try
    End Sub

End Class
