Imports System.Data
Imports System.IO
Imports Microsoft.Win32
Imports System.Web.Services.Description
Imports System.CodeDom
Imports System.CodeDom.Compiler
Imports System.Web.Services
Imports System.Xml.Serialization
Imports System.Web.Services.Protocols
Imports System.Windows.Forms

''' <summary>
''' Changes go to oTempRefCollection, a working copy. The caller's oK2ReferenceCollection is never
''' modified, and the copy reaches oCallingForm only through OK. The caller must set
''' oK2ReferenceCollection, strReferencePath and oCallingForm before the form loads.
''' </summary>
Public Class frmReferenceBrowser

    Inherits System.Windows.Forms.Form

    Private oPopulateCOMList As New PopulateCOMList
    Private oPopulateAssemblyList As New PopulateAssemblies
    Private oPopulateSelectionList As New SelectedList
    Private oPopulateWebServices As New SourceCode.K2Utilities.WebReference
    Private tlbimppath As RegistryKey
    Private strSDKInstallPath As String
    Private oFileSystem As File
    Private oFileInfo As FileInfo
    Private oTargetDirectoryInfo As DirectoryInfo
    Public oK2ReferenceCollection As ReferencesCollection
    Private oTempRefCollection As New ReferencesCollection
    Private oReference As ReferenceObject
    Public oCallingForm As ReferencesControl
    Public strReferencePath As String = ""

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#End Region

#Region " Form Initialization "

    Private Sub frmReferenceBrowser_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Cursor = Cursors.WaitCursor

            Dim i As Integer

            ' When strReferencePath is empty this becomes "\TempLib", at the root of the current
            ' drive.
            oTargetDirectoryInfo = New System.IO.DirectoryInfo(strReferencePath & "\TempLib")


            ' New objects are built so that edits and Cancel leave the caller's entries untouched.
            ' If oK2ReferenceCollection is Nothing, the Catch below shows the error and the lists
            ' stay unset.
            For i = 0 To oK2ReferenceCollection.Count - 1
                oReference = New ReferenceObject
                oReference.Name = oK2ReferenceCollection.Item(i).Name
                oReference.GAC = oK2ReferenceCollection.Item(i).GAC
                oReference.FullName = oK2ReferenceCollection.Item(i).FullName
                oTempRefCollection.Add(oReference)
            Next

            'Add headers to your list
            lstAssemblies.Columns.Add("Component Name", 200, HorizontalAlignment.Left)
            lstAssemblies.Columns.Add("Version", 100, HorizontalAlignment.Left)
            lstAssemblies.Columns.Add("Path", 200, HorizontalAlignment.Left)

            'Populate list with assemblies
            oPopulateAssemblyList.lstAssembly = lstAssemblies
            'Set update to true
            lstAssemblies.BeginUpdate()
            oPopulateAssemblyList.PopulateAssemblyList()
            lstAssemblies.EndUpdate()

            'Clean COM list
            lstCom.Items.Clear()
            'Add headers to com list
            lstCom.Columns.Add("Component Name", 200, HorizontalAlignment.Left)
            lstCom.Columns.Add("TypeLib Version", 100, HorizontalAlignment.Left)
            lstCom.Columns.Add("Path", 200, HorizontalAlignment.Left)
            oPopulateCOMList.lstCOM = lstCom

            'Populate list that holds references to be added to this project
            lstSelectedReferences.Columns.Add("Component Name", 200, HorizontalAlignment.Left)
            lstSelectedReferences.Columns.Add("Type", 100, HorizontalAlignment.Left)
            lstSelectedReferences.Columns.Add("Source", 200, HorizontalAlignment.Left)
            oPopulateSelectionList.oSelectedList = lstSelectedReferences

            oPopulateWebServices.CleanOutTempLib(strReferencePath)

            ' Kept for CopyCOMFile, which starts the importer from this folder.
            strSDKInstallPath = oPopulateWebServices.SDKBinFolder

            Cursor = Cursors.Default

        Catch ex As Exception
            Cursor = Cursors.Default
            MsgBox(ex.Message, 64, "K2.net Studio")
        End Try
    End Sub

#End Region

#Region " Form button events "

    ''' <summary>
    ''' Nothing reaches oCallingForm, so the caller's references stay as they were.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        'Release memory taken by this instance
        oPopulateCOMList = Nothing
        oPopulateAssemblyList = Nothing
        oPopulateSelectionList = Nothing
        oPopulateWebServices = Nothing

        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cmdSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSelect.Click

        'Establish what is the active tab
        Dim strName As String

        With TabControl1
            ' Tabs are told apart by Name. A tab whose Name matches none of these makes Select do
            ' nothing.
            strName = .TabPages.Item(.SelectedIndex).Name
        End With

        'This method let us know which list to assume our information from
        If strName = "tbNET" Then
            'Assemblies
            AddAssembliesToList()
        ElseIf strName = "tbCOM" Then
            'COM
            AddCOMToList()
        ElseIf strName = "tbWeb" Then
            'Web
            AddWebToList()
        End If

    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click

        'Open a file dialog that will filter to known file types
        FileDialog.Filter = "Component Files (*.dll;*.tlb;*.olb;*.ocx;*.exe)|*.dll;*.tlb;*.olb;*.ocx;*.exe;|All Files(*.*)|*.*;"
        FileDialog.Multiselect = True
        ' Cancelling leaves FileNames empty, its upper bound is -1, and the loop does not run.
        FileDialog.ShowDialog()

        Dim i As Int16
        Dim strName As String
        Dim strFilePath As String
        Dim strParts() As String

        'Read all the files that have been selected
        For i = 0 To CType(FileDialog.FileNames.GetUpperBound(0), Int16)
            strFilePath = CType(FileDialog.FileNames.GetValue(i), String)
            If Trim(strFilePath) <> "" Then
                ' "C:\Libs\Foo.dll" gives "Foo.dll".
                strParts = strFilePath.Split("\"c, "/"c)
                If (strParts.GetUpperBound(0) > 0) Then
                    strName = CType(strParts.GetValue(strParts.GetUpperBound(0)), String)
                End If
                AddFileToList(strFilePath, strName)
            End If
        Next

    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        ' On False the dialog stays open. Pressing OK again repeats every item, and
        ' AddItemToReference moves repeats to the end instead of doubling them.
        If (AddItemsToReference() = True) Then
            Try
                ' The working collection object itself is handed over, not a copy.
                oCallingForm.oRefCollection = oTempRefCollection
            Catch ex As Exception
                MsgBox(ex.Message, 64, "K2.net Studio")
            End Try

            'Release memory taken by this instance
            oPopulateCOMList = Nothing
            oPopulateAssemblyList = Nothing
            oPopulateSelectionList = Nothing
            oPopulateWebServices = Nothing

            DialogResult = DialogResult.OK
            Me.Close()
        Else
            Exit Sub
        End If

    End Sub

    Private Sub cmdRemoveReference_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRemoveReference.Click
        RemoveItemFromList()
    End Sub

    Private Sub cmdDiscover_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDiscover.Click

        ' With credentials on, all three fields are required and whitespace alone counts as empty.
        ' The untrimmed text is what gets passed on.
        If chkUseCredentials.Checked = True Then
            If txtUserName.Text.Trim.Length = 0 Then
                MsgBox("Please enter the user name", 64, "K2.net Studio")
                txtUserName.Focus()
                Exit Sub
            End If
            If txtPassword.Text.Trim.Length = 0 Then
                MsgBox("Please enter the password", 64, "K2.net Studio")
                txtPassword.Focus()
                Exit Sub
            End If
            If txtDomain.Text.Trim.Length = 0 Then
                MsgBox("Please enter the Domain", 64, "K2.net Studio")
                txtDomain.Focus()
                Exit Sub
            End If
        End If

        Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' Both labels are cleared first, because AddWebToList adds whatever lblFilePath holds. A
        ' stale result from an earlier discovery therefore cannot be added.
        lblFilePath.Text = ""
        lblName.Text = ""

        oPopulateWebServices.CreateWSDLFile(txtURL.Text, strReferencePath, chkUseCredentials.Checked, txtUserName.Text, txtPassword.Text, txtDomain.Text)
        lblFilePath.Text = oPopulateWebServices.strPFilePath
        lblName.Text = oPopulateWebServices.strPName

        Cursor = System.Windows.Forms.Cursors.Arrow

    End Sub

#End Region

#Region " Add and Remove Functions "

    Private Sub AddAssembliesToList()
        'This method grabs the selected items from the ASSEMBLY LIST and copy them
        'to the REFERENCE TO USE LIST

        Dim itmX As New ListViewItem
        Dim itmSub As New ListViewItem.ListViewSubItem
        With Me
            ' Sub-item 0 is the name and 2 the path, following the column order added in Load.
            ' Column reordering by the user changes only the display, not these indexes.
            For Each itmX In lstAssemblies.SelectedItems
                ' OK and the selected list are enabled only when at least one item was chosen.
                lstSelectedReferences.Enabled = True
                cmdOK.Enabled = True
                oPopulateSelectionList.AddFileToList(itmX.SubItems(0).Text, itmX.SubItems(2).Text, SelectedList.FileType.NET)
            Next
        End With
        itmX = Nothing
        itmSub = Nothing
    End Sub

    Private Sub AddCOMToList()
        'This method grabs the selected items on the COM OBJECTS LIST
        'and copy them in the REFERENCE TO USE LIST
        Dim itmX As New ListViewItem
        Dim itmSub As New ListViewItem.ListViewSubItem
        With Me
            For Each itmX In lstCom.SelectedItems

                lstSelectedReferences.Enabled = True
                cmdOK.Enabled = True
                oPopulateSelectionList.AddFileToList(itmX.SubItems(0).Text, itmX.SubItems(2).Text, SelectedList.FileType.COM)
            Next
        End With
        itmX = Nothing
        itmSub = Nothing
    End Sub

    Private Sub AddWebToList()
        'Grab the WSDL file generated and add them to the REFERENCE TO USE LIST

        If (lblFilePath.Text.Length > 0) Then
            lstSelectedReferences.Enabled = True
            cmdOK.Enabled = True
            ' Added as FILE, so on OK it goes through TestIfAssembly like a browsed file.
            oPopulateSelectionList.AddFileToList(lblName.Text, lblFilePath.Text, SelectedList.FileType.FILE)
            txtURL.Text = ""
            lblFilePath.Text = ""
            lblName.Text = ""
        End If
    End Sub

    Private Sub AddFileToList(ByVal strPath As String, ByVal strFileName As String)
        'Grab the selected item from the Browse file and add them to
        'the REFERENCE TO USE LIST
        Dim itmX As New ListViewItem
        Dim itmSub As New ListViewItem.ListViewSubItem
        lstSelectedReferences.Enabled = True
        oPopulateSelectionList.AddFileToList(strFileName, strPath, SelectedList.FileType.FILE)

        itmX = Nothing
        itmSub = Nothing

        cmdOK.Enabled = True
    End Sub

    ''' <summary>
    ''' After removal the first remaining item is selected. With none left, OK, Remove and the list
    ''' return to their disabled start state.
    ''' </summary>
    Private Sub RemoveItemFromList()
        Dim itmX As New ListViewItem
        Dim itmSub As New ListViewItem.ListViewSubItem

        With Me.lstSelectedReferences
            For Each itmX In .SelectedItems
                itmX.Remove()
            Next

            If .Items.Count > 0 Then
                .Items.Item(0).Selected = True
                .Focus()
            Else
                'This is because we now don't have any reference to use.
                Me.cmdOK.Enabled = False
                Me.cmdRemoveReference.Enabled = False
                Me.lstSelectedReferences.Enabled = False
            End If
        End With

        itmX = Nothing
        itmSub = Nothing
    End Sub

#End Region

#Region " Copy to Lib and Referencing Functions "

    ''' <summary>
    ''' Copies the source into the target folder, deleting any same-named file first. When the
    ''' source folder's last eight characters are TEMP\LIB in any case, the source is deleted after
    ''' the copy, so the copy becomes a move. Both "D:\Work\Temp\Lib" and "D:\MyTemp\Lib" match.
    ''' </summary>
    Private Function CopyFile(ByVal strSourceFile As String, ByVal strTargetPath As String) As Boolean
        Try
            oFileInfo = New FileInfo(strSourceFile)

            strTargetPath = strTargetPath & "\" & oFileInfo.Name
            If System.IO.File.Exists(strTargetPath) = True Then
                Try
                    System.IO.File.Delete(strTargetPath)
                Catch ex As Exception
                    'Don't do anything, you will catch it when calling the copy to function
                End Try
            End If
            Try
                oFileInfo.CopyTo(strTargetPath)
            Catch ex As Exception
                Throw
            End Try

            If Strings.Right(oFileInfo.DirectoryName, 8).ToUpper = "TEMP\LIB" Then
                Try
                    oFileInfo.Delete()
                Catch ex As Exception
                    'Dont do any thing, you will catch it when calling the copy to function
                End Try
            End If

            CopyFile = True
        Catch ex As Exception
            MsgBox(ex.Message, 64, "K2.net Studio")
            CopyFile = False
        End Try

        oFileInfo = Nothing
        oFileSystem = Nothing
    End Function

    ''' <summary>
    ''' Returns only the interop file name, not its folder, or an empty string on failure. The type
    ''' library name wins: a library named Excel gives "Interop.Excel.dll". Without a name, the last
    ''' four characters are cut from the file name, so "legacy.ocx" gives "Interop.legacy.dll".
    ''' </summary>
    Private Function CopyCOMFile(ByVal strSourceFile As String, ByVal strTargetPath As String) As String

        'strFinal will hold the path of the return file
        Dim strFinal As String
        Dim strNameSpace As String = ""
        Try
            Dim oTLI As New TLI.TLIApplicationClass()
            Dim oTypeLib As TLI.TypeLibInfo
            'Create a reference to the file, decompose it and read the type library name
            oTypeLib = oTLI.TypeLibInfoFromFile(strSourceFile)
            strNameSpace = oTypeLib.Name

            oFileInfo = New FileInfo(strSourceFile)

            'Strip this file of extention
            Dim strFileName As String
            strFileName = Strings.Left(oFileInfo.Name, Len(oFileInfo.Name) - 4)

            'Build destination
            strTargetPath = strTargetPath & "\"
            'Check if this dll exists
            If strNameSpace.Length > 0 Then
                ' Appending to the unassigned string treats it as empty.
                strFinal += "Interop." & strNameSpace & ".dll"
            Else
                strFinal += "Interop." & strFileName & ".dll"
            End If


            ' An older interop of the same name is deleted first, so a file found afterwards can
            ' only have come from this import run.
            If System.IO.File.Exists(strTargetPath & strFinal) = True Then
                'If interop exists then delete it
                System.IO.File.Delete(strTargetPath & strFinal)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, 64, "K2.net Studio")
        End Try

        ' This sets the current directory for the whole process and leaves it at the SDK folder.
        ' The importer below is started by bare name and is found through this directory.
        ChDir(strSDKInstallPath)

        'Run the type library importer directly so that no value is interpreted by a command shell
        Try
            ' Every path and the namespace are quoted so that spaces survive. WaitForExit blocks
            ' the form until the import ends.
            Dim oStartInfo As New ProcessStartInfo("tlbimp.exe", ControlChars.Quote & oFileInfo.FullName & ControlChars.Quote & " /out:" & ControlChars.Quote & strTargetPath & strFinal & ControlChars.Quote & " /namespace:" & ControlChars.Quote & strNameSpace & ControlChars.Quote)
            oStartInfo.UseShellExecute = False
            oStartInfo.CreateNoWindow = True
            oStartInfo.WindowStyle = ProcessWindowStyle.Hidden
            Using oProcess As Process = Process.Start(oStartInfo)
                oProcess.WaitForExit()
            End Using
        Catch ex As Exception
            'A missing interop file is reported below
        End Try

        Try
            ' Success is judged only by the output file being present; the importer's exit code is
            ' not read.
            If System.IO.File.Exists(strTargetPath & strFinal) = True Then
                CopyCOMFile = strFinal
            Else
                CopyCOMFile = ""
            End If

        Catch ex As Exception
            MsgBox(ex.Message, 64, "K2.net Studio")
            CopyCOMFile = ""
        End Try

        oFileInfo = Nothing
        oFileSystem = Nothing
    End Function

    ''' <summary>
    ''' Walks the selected list in order and sorts each item by its Type column after uppercasing:
    ''' ".NET", "COM" or "FILE". Any other text is skipped without notice. It stops with False at
    ''' the first failed COM import. References added before that point stay in the working
    ''' collection.
    ''' </summary>
    Private Function AddItemsToReference() As Boolean
        'This method is in charge of copying items to the temporal lib directory.
        'This is a really important method
        Dim oItem As New ListViewItem
        Dim fileName As String
        AddItemsToReference = False

        With lstSelectedReferences
            For Each oItem In .Items
                'Which ever method of copy we use for DLLs and tlbs we need to track
                'if a copy failed.
                Select Case oItem.SubItems(1).Text.ToUpper
                    Case ".NET"
                        ' Recorded as GAC together with the full name read from the file. LoadFile
                        ' keeps that file loaded in this process.
                        AddItemToReference(GetFileNameFromPath(oItem.SubItems(2).Text), True, GetAssemblyFullNameFromPath(oItem.SubItems(2).Text.Trim))
                    Case "COM"
                        'Copy this file to the lib directory
                        fileName = CopyCOMFile(oItem.SubItems(2).Text, CType(Me.oTargetDirectoryInfo, IO.FileSystemInfo).FullName)

                        If (fileName.Length > 0) Then
                            AddItemToReference(fileName, False)
                        Else
                            MsgBox(oItem.SubItems(2).Text & " is not a valid ActiveX Object", 16, "K2.net Studio")
                            Exit Function
                        End If
                    Case "FILE"
                        'Try to load as an assembly to test if it's .net
                        Dim ErrUnmanaged As Boolean = False
                        If (TestIfAssembly(oItem.SubItems(2).Text, ErrUnmanaged) = True) Then
                            'Copy this file to the lib directory
                            If (CopyFile(oItem.SubItems(2).Text, CType(Me.oTargetDirectoryInfo, IO.FileSystemInfo).FullName)) = True Then
                                AddItemToReference(GetFileNameFromPath(oItem.SubItems(2).Text), False)
                            End If
                        Else
                            ' An unmanaged assembly has already been reported by TestIfAssembly
                            ' and is skipped here without a reference.
                            If (ErrUnmanaged = False) Then
                                fileName = CopyCOMFile(oItem.SubItems(2).Text, CType(Me.oTargetDirectoryInfo, IO.FileSystemInfo).FullName)
                                If (fileName.Length > 0) Then
                                    AddItemToReference(fileName, False)
                                Else
                                    MsgBox(oItem.SubItems(2).Text & " is not a valid ActiveX Object", 16, "K2.net Studio")
                                    Exit Function
                                End If

                            End If
                        End If

                End Select
            Next

        End With

        AddItemsToReference = True
        oItem = Nothing
    End Function

    ''' <summary>
    ''' Names are compared with "=", and a match is removed by name before the new entry is added.
    ''' Adding a reference again therefore moves it to the end of the collection.
    ''' </summary>
    Public Sub AddItemToReference(ByVal strName As String, ByVal bGAC As Boolean, Optional ByVal strFullName As String = "")
        'Check if this item already has been added in the past. If
        'it has delete it and add it. This means we will jump it
        'to the end of the list
        Dim bFound As Boolean = False

        Dim i As Int32
        For i = 0 To oTempRefCollection.Count - 1
            If (oTempRefCollection(i).Name = strName) Then
                bFound = True
                Exit For
            End If
        Next

        If (bFound) Then
            oTempRefCollection.Remove(strName)
        End If

        Try
            oReference = New ReferenceObject
            oReference.Name = strName
            oReference.GAC = bGAC
            oReference.FullName = strFullName
            oTempRefCollection.Add(oReference)
        Catch ex As Exception
            MsgBox(ex.Message, 64, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' "C:\Libs\Foo.dll" gives "Foo.dll". A string with no backslash gives "" rather than itself.
    ''' </summary>
    Private Function GetFileNameFromPath(ByVal strPath As String) As String
        'Parse path and get the file with extension

        Dim strName As String
        Try
            Dim strParts() As String
            strParts = strPath.Split("\"c, "/"c)
            If (strParts.GetUpperBound(0) > 0) Then
                strName = CType(strParts.GetValue(strParts.GetUpperBound(0)), String)
                GetFileNameFromPath = strName
            Else
                GetFileNameFromPath = ""
            End If
        Catch ex As Exception
            MsgBox(ex.Message, 64, "K2.net Studio")
            GetFileNameFromPath = ""
        End Try
    End Function

    Private Function GetAssemblyFullNameFromPath(ByVal strPath As String) As String
        'Get the full name of the assembly so that it can be properly added to the reference list
        Dim oAssembly As System.Reflection.Assembly
        Try
            oAssembly = System.Reflection.Assembly.LoadFile(strPath)
            If (Not IsNothing(oAssembly)) Then
                GetAssemblyFullNameFromPath = oAssembly.FullName
            Else
                GetAssemblyFullNameFromPath = ""
            End If
        Catch ex As Exception
            MsgBox(ex.Message, 64, "K2.net Studio")
            GetAssemblyFullNameFromPath = ""

        End Try
    End Function

#End Region

    Private Sub lstCom_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCom.DoubleClick
        AddCOMToList()
    End Sub

    Private Sub lstAssemblies_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAssemblies.DoubleClick
        AddAssembliesToList()
    End Sub

    ''' <summary>
    ''' Files in a folder ending in TEMP\LIB count as .NET without being opened. Names ending in EXE
    ''' count as not .NET, so they go on to the type library import. Anything else is loaded from
    ''' its bytes, which leaves the file on disk unlocked for the later copy. ErrUnmanaged is only
    ''' ever set to True here; the caller starts it at False.
    ''' </summary>
    Public Function TestIfAssembly(ByVal strFilePath As String, ByRef ErrUnmanaged As Boolean) As Boolean
        'This should test if the dll is called from the temp\lib directory. In this case then the
        'file is .net because only .net references will be copied in this location
        Dim oAssembly As System.Reflection.Assembly
        Dim oTargetFileInfo As New FileInfo(strFilePath)
        Dim arrFile() As Byte
        Dim oException As Exception

        If (Strings.Right(oTargetFileInfo.DirectoryName, 8).ToUpper = "TEMP\LIB") Then
            TestIfAssembly = True

        Else
            'Test if .NET reference
            'Open this file as an assembly
            If (Strings.Right(CType(strFilePath.ToUpper.Trim, String), 3) = "EXE") Then
                TestIfAssembly = False
            Else
                Try
                    arrFile = SourceCode.K2Utilities.GeneralMod.ReturnFileBytes(strFilePath)
                    If (arrFile IsNot Nothing) Then
                        'If can load then it's an Assembly
                        oAssembly = System.Reflection.Assembly.Load(arrFile)
                        If (oAssembly IsNot Nothing) Then
                            'So it's a .net reference. We need to add the proxy back, but
                            'first let's copy the file back to the temp\lib directory
                            TestIfAssembly = True
                        Else
                            'If it came here the it's not a valid .net reference
                            TestIfAssembly = False
                        End If
                    Else
                        TestIfAssembly = False
                    End If

                Catch ex As Exception
                    oException = ex
                    ' Only this exact message text marks the file as unmanaged. Any other load
                    ' failure just returns False, and the caller then tries a type library import.
                    If (oException.Message = "Exception from HRESULT: 0x80131019.") Then
                        MsgBox("The file : " & strFilePath & " is an assembly that contains unmanaged code, please add this assembly into the GAC and load again.", 64, "K2.net Studio")
                        ErrUnmanaged = True
                    End If
                    TestIfAssembly = False
                End Try
            End If
            oAssembly = Nothing
        End If
    End Function

    Private Sub lstSelectedReferences_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSelectedReferences.Click
        If (Me.lstSelectedReferences.SelectedItems.Count > 0) Then
            Me.cmdRemoveReference.Enabled = True
        End If
    End Sub

    Private Sub chkUseCredentials_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseCredentials.CheckedChanged
        If (chkUseCredentials.Checked = True) Then
            txtUserName.Enabled = True
            txtPassword.Enabled = True
            txtDomain.Enabled = True
        Else
            txtUserName.Enabled = False
            txtPassword.Enabled = False
            txtDomain.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The Sorting value serves only as the direction toggle; the comparer does the ordering. This
    ''' list starts unsorted, so the first click sorts ascending.
    ''' </summary>
    Private Sub lstAssemblies_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstAssemblies.ColumnClick
        With lstAssemblies
            If .Sorting = SortOrder.Ascending Then
                .ListViewItemSorter = New SourceCode.K2Utilities.ListViewItemComparerDesc(e.Column)
                .Sorting = SortOrder.Descending
            Else
                .ListViewItemSorter = New SourceCode.K2Utilities.ListViewItemComparerAsc(e.Column)
                .Sorting = SortOrder.Ascending
            End If
            .Sort()
        End With  ' lstAssemblies
    End Sub

    ''' <summary>
    ''' This list starts Ascending in the designer, so the first click sorts descending.
    ''' </summary>
    Private Sub lstCom_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstCom.ColumnClick
        With lstCom
            If .Sorting = SortOrder.Ascending Then
                .ListViewItemSorter = New SourceCode.K2Utilities.ListViewItemComparerDesc(e.Column)
                .Sorting = SortOrder.Descending
            Else
                .ListViewItemSorter = New SourceCode.K2Utilities.ListViewItemComparerAsc(e.Column)
                .Sorting = SortOrder.Ascending
            End If
            .Sort()
        End With  ' lstCom
    End Sub

    Private Sub lstSelectedReferences_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstSelectedReferences.ColumnClick
        With lstSelectedReferences
            If .Sorting = SortOrder.Ascending Then
                .ListViewItemSorter = New SourceCode.K2Utilities.ListViewItemComparerDesc(e.Column)
                .Sorting = SortOrder.Descending
            Else
                .ListViewItemSorter = New SourceCode.K2Utilities.ListViewItemComparerAsc(e.Column)
                .Sorting = SortOrder.Ascending
            End If
            .Sort()
        End With  ' lstSelectedReferences.ColumnClick
    End Sub

    ''' <summary>
    ''' The COM list is filled the first time its tab is clicked. This test uses the tab Text, not
    ''' the Name used by cmdSelect_Click. An empty result repeats the fill on the next click.
    ''' </summary>
    Private Sub TabControl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.Click

        'Check if process is COM
        If ((lstCom.Items.Count = 0) And (TabControl1.SelectedTab.Text = "COM")) Then
            'We need to populate the COM list here
            Try

                Cursor = System.Windows.Forms.Cursors.WaitCursor
                lstCom.BeginUpdate()
                oPopulateCOMList.PopulateMyList()
                lstCom.EndUpdate()
                Cursor = System.Windows.Forms.Cursors.Default
            Catch ex As Exception
                MsgBox(ex.Message, 64, "K2.net Studio")
                Cursor = System.Windows.Forms.Cursors.Default

            End Try

        End If
    End Sub
End Class
