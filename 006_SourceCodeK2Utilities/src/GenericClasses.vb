' Builds a compiled proxy assembly for a web service and picks templates from an application
' object. WebReference reads the .NET SDK and framework folders from the registry when it is
' constructed. CreateWSDLFile runs disco.exe against a URL into the project's Temp folder and
' passes each WSDL file to CreateWebService, which runs wsdl.exe and hands the C# stub to
' CreateProxyDLL for csc.exe. RunTool waits for each tool to exit, so every step can check for the
' file the previous step should have written. SetTemplate matches a type string against a
' collection chosen by an enum value.
Imports System.Diagnostics
Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' Holds a namespace URI and its prefix; both start as empty strings rather than Nothing.
''' </summary>
Public Class NameSpacePrefix

    Private mNameSpaceURI As String = ""
    Private mNameSpacePrefix As String = ""

    Public Property NameSpaceURI() As String
        Get
            Return mNameSpaceURI
        End Get
        Set(ByVal Value As String)
            mNameSpaceURI = Value
        End Set
    End Property

    Public Property Prefix() As String
        Get
            Return mNameSpacePrefix
        End Get
        Set(ByVal Value As String)
            mNameSpacePrefix = Value
        End Set
    End Property

End Class

Public Class WebReference

    Dim tlbimppath As RegistryKey
    ''' <summary>
    ''' Assigned only in the constructor; both folders stay empty when neither SDK registry value is
    ''' present.
    ''' </summary>
    Public ReadOnly SDKBinFolder As String = ""
    Public ReadOnly DotNETFrameWorkDir As String = ""
    Private oFileSystem As File
    Private oFileInfo As FileInfo
    Private oDirectoryInfo As DirectoryInfo
    ''' <summary>
    ''' These results are cleared at the start of each CreateWSDLFile call and filled only by
    ''' CreateProxyDLL after a DLL exists, so empty values mean no proxy was built.
    ''' </summary>
    Public strPName As String
    Public strPFilePath As String
    Public strPURL As String
    Public Sub New()

        Try
            ' Opened read-only; the result is Nothing when the key is absent, which skips
            ' detection entirely.
            tlbimppath = Registry.LocalMachine.OpenSubKey("software\microsoft\.NetFramework")
            If Not tlbimppath Is Nothing Then
                ' The 1.1 SDK root is preferred over the 1.0 root. The root is joined straight to
                ' "bin", so a value such as "C:\SDK\" gives "C:\SDK\bin".
                If Trim(tlbimppath.GetValue("sdkinstallrootv1.1", "")) <> "" Then
                    SDKBinFolder = tlbimppath.GetValue("sdkinstallrootv1.1", "") & "bin"
                    ' The framework folder is the install root plus the fixed version folder that
                    ' matches the chosen SDK.
                    DotNETFrameWorkDir = tlbimppath.GetValue("installroot", "") & "v1.1.4322"

                ElseIf Trim(tlbimppath.GetValue("sdkinstallroot", "")) <> "" Then
                    SDKBinFolder = tlbimppath.GetValue("sdkinstallroot", "") & "bin"
                    DotNETFrameWorkDir = tlbimppath.GetValue("installroot", "") & "v1.0.3705"
                End If
            End If

            If SDKBinFolder = "bin" Then
                MsgBox("The .NET SDK is not installed on this machine, you will not be able to add Com or Web References to this project", 64, "K2.net Studio")
                ' Exit Sub inside Try still runs the Finally block, so the key is closed on this
                ' path too.
                Exit Sub
            End If

            ' The folder equals the bare version text only when the installroot value is empty or
            ' missing.
            If DotNETFrameWorkDir = "v1.0.3705" Or DotNETFrameWorkDir = "v1.1.4322" Then
                MsgBox("The .NET Framework is not installed on this machine", 64, "K2.net Studio")
                Exit Sub
            End If

        Catch ex As Exception
            ' Any exception while reading the registry is reported as a missing SDK, and the
            ' fields keep whatever was assigned before it.
            MsgBox("The .NET SDK is not installed on this machine, you will not be able to add Com or Web References to this project", 64, "K2.net Studio")
        Finally
            If Not tlbimppath Is Nothing Then
                tlbimppath.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Empties or creates projectDir\Temp, downloads the service description there with disco.exe,
    ''' then builds a proxy for every WSDL found. It needs SDKBinFolder, which is set by the
    ''' constructor.
    ''' </summary>
    Public Sub CreateWSDLFile(ByVal strURL As String, ByVal strProjectDir As String, ByVal UseCredentials As Boolean, Optional ByVal strUserName As String = "", Optional ByVal strPassword As String = "", Optional ByVal strDomain As String = "")

        Dim strTemp As Object
        Dim bIsFileCreated As Boolean
        Dim strTempProjectsDirectory As Object
        ' For projectDir "C:\P", the output switch becomes ` /o:"C:\P\Temp"`.
        strTemp = " /o:"
        strTempProjectsDirectory = strProjectDir + "\Temp"

        strPURL = strURL
        strPFilePath = ""
        strPName = ""
        strTemp = strTemp + ("""" & strTempProjectsDirectory & """")

        'Clean out temp directory
        Try

            oDirectoryInfo = New DirectoryInfo(strTempProjectsDirectory)
            If oDirectoryInfo.Exists Then
                ' GetFiles lists only top-level files, so Temp\Lib survives. Failed deletes are
                ' ignored so that one locked file does not stop the cleanup.
                For Each oFileInfo In oDirectoryInfo.GetFiles("*.*")
                    Try
                        oFileInfo.Delete()
                    Catch
                    End Try
                Next
            Else
                oDirectoryInfo.Create()
            End If

        Catch x As Exception
            MsgBox(x.Message, 64, "K2.net Studio")
        End Try
        '~End of cleaning out temp directory

        If SDKBinFolder = "bin" Or SDKBinFolder = "" Then
            MsgBox("The .NET SDK is not installed on this machine, you will not be able to add Com or Web References to this project", 64, "K2.net Studio")
            Exit Sub
        End If

        'Change to the Correct Framework Directory
        ChDir(SDKBinFolder)

        If UseCredentials Then
            Dim strOptionalParams As String
            strOptionalParams = ""
            ' Quotes are removed from each credential before it is wrapped in quotes, so a value
            ' cannot end its own argument early.
            strOptionalParams = strOptionalParams & "/username:""" & Replace(strUserName, """", "") & """" & " "
            strOptionalParams = strOptionalParams & "/password:""" & Replace(strPassword, """", "") & """" & " "
            strOptionalParams = strOptionalParams & "/domain:""" & Replace(strDomain, """", "") & """" & " "

            ' The URL is trimmed and its quotes are stripped before it is quoted, just as the
            ' credentials are.
            RunTool(SDKBinFolder, "disco.exe", strOptionalParams & " """ & Replace(Trim(strURL.Trim), """", "") & """" & strTemp & "")
        Else
            RunTool(SDKBinFolder, "disco.exe", """" & Replace(Trim(strURL.Trim), """", "") & """" & strTemp & "")
        End If

        'Loop through directory to make sure the WSDL file exists
        bIsFileCreated = False
        ' The file array is built before the loop runs, and CreateProxyDLL keeps .wsdl files, so
        ' each WSDL is processed once. If several succeed, the outputs describe the last one.
        For Each oFileInfo In oDirectoryInfo.GetFiles("*.wsdl")
            CreateWebService(oFileInfo.Name, strTempProjectsDirectory)
            bIsFileCreated = True
        Next

        ' The flag only means a WSDL was downloaded. Failures in the later steps show their own
        ' messages and leave the outputs empty from the earlier reset.
        If bIsFileCreated = False Then
            MsgBox("The Web Service File could not be created, please check the URL and try again.", 64, "K2.net Studio")
            strPFilePath = ""
            strPName = ""
        End If

        oFileInfo = Nothing
        oDirectoryInfo = Nothing

    End Sub

    ''' <summary>
    ''' Turns one WSDL file into a C# stub of the same base name in the same folder, then compiles
    ''' that stub.
    ''' </summary>
    Private Sub CreateWebService(ByVal strWSDLFile As String, ByVal strProjectsDirectory As String)
        Dim strCSFile, strTempArray() As String
        Dim strTemp2 As Object

        If strWSDLFile.Length > 0 Then
            strCSFile = ""

            ' "service.wsdl" splits into ["service","wsdl"], and the item before the last gives
            ' "service.cs". "a.b.wsdl" gives "b.cs".
            strTempArray = strWSDLFile.Split("."c)
            If strTempArray.GetUpperBound(0) > 0 Then
                strCSFile = CStr(strTempArray.GetValue(strTempArray.GetUpperBound(0) - 1))
                strCSFile = strCSFile & ".cs"
                strTemp2 = " /o:"
                strTemp2 = strTemp2 + ("""" + strProjectsDirectory + "\" + strCSFile + """")
                'Change to the Correct Framework Directory
                ChDir(SDKBinFolder)

                ' Example arguments: `"C:\P\Temp\service.wsdl"  /o:"C:\P\Temp\service.cs"`.
                RunTool(SDKBinFolder, "wsdl.exe", """" & Trim(strProjectsDirectory & "\" & strWSDLFile) & """ " & strTemp2 & "")
            End If

            ' A name without a dot leaves strCSFile empty, so this checks the folder path plus
            ' "\", fails, and shows the message.
            If File.Exists(strProjectsDirectory & "\" & strCSFile) Then
                CreateProxyDLL(strProjectsDirectory, strCSFile, strProjectsDirectory)
            Else
                MsgBox("This Web service C# Stub could not be generated, please contact your Administrator.", 64, "K2.net Studio")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Compiles the C# stub into strTempProjectsDirectory\Lib\name.dll with csc.exe. On success it
    ''' removes the leftover Temp files and publishes the DLL path and name.
    ''' </summary>
    Public Sub CreateProxyDLL(ByVal strCSFileDir As String, ByVal strCSFile As String, ByVal strTempProjectsDirectory As String)
        ' These locals shadow the class fields of the same names, so the caller's oDirectoryInfo
        ' stays untouched while this runs.
        Dim oDirectoryInfo As DirectoryInfo
        Dim oFileInfo As FileInfo
        Dim oFileSystem As File
        Dim strTempArray() As String
        Dim strParentDirectory As String
        Dim strCSFileLoc As String
        strCSFileLoc = strCSFileDir & "\" & strCSFile
        Dim strTemp As String
        Dim strDLLFile As String = ""
        Dim strTempWebProxyDirectory As String = ""

        strParentDirectory = Left(strTempProjectsDirectory, strTempProjectsDirectory.Length - 5)

        Dim strOutputDLLLocation As Object
        strOutputDLLLocation = strTempProjectsDirectory & "\Lib"

        'Create Lib Dir
        Try

            oDirectoryInfo = New DirectoryInfo(strOutputDLLLocation)
            If Not oDirectoryInfo.Exists Then
                oDirectoryInfo.Create()
            End If
        Catch x As Exception
            MsgBox(x.Message, 64, "K2.net Studio")
            Exit Sub
        End Try

        strTempArray = strCSFile.Split("."c)
        If strTempArray.GetUpperBound(0) > 0 Then
            Dim strDLLName As String
            ' "service.cs" gives the DLL name "service" and the file "service.dll".
            strDLLFile = CStr(strTempArray.GetValue(strTempArray.GetUpperBound(0) - 1))
            strDLLName = strDLLFile
            strDLLFile = strDLLFile & ".dll"
            strTemp = strTemp & " /out:"
            strTemp = strTemp + ("""" & strOutputDLLLocation & "\" & strDLLFile & """")
            strTempWebProxyDirectory = strOutputDLLLocation & "\" & strDLLFile

            'Change to the Correct Framework Directory
            ChDir(DotNETFrameWorkDir)

            ' strTemp starts as Nothing, which concatenates as empty, and Trim drops the leading
            ' space. The command becomes `/out:"C:\P\Temp\Lib\service.dll" /target:library
            ' "C:\P\Temp\service.cs"`.
            RunTool(DotNETFrameWorkDir, "csc.exe", Trim(strTemp) & " /target:library """ & strCSFileLoc & """")

            ' The output file is the only success signal, because RunTool neither reports errors
            ' nor reads the exit code.
            If (File.Exists(strOutputDLLLocation & "\" & strDLLFile)) Then

                'Deleted Temp Directory
                Try
                    oDirectoryInfo = New DirectoryInfo(strTempProjectsDirectory)
                    ' Only top-level files other than WSDL files are removed, and the Lib subfolder is kept.
                    For Each oFileInfo In oDirectoryInfo.GetFiles("*.*")
                        Try
                            If String.Compare(oFileInfo.Extension, ".wsdl", True) <> 0 Then
                                oFileInfo.Delete()
                            End If
                        Catch
                        End Try
                    Next
                Catch x As Exception
                    MsgBox(x.Message, 64, "K2.net Studio")
                End Try
                ' The outputs are set only after the DLL exists and Temp has been cleaned.
                strPFilePath = strTempWebProxyDirectory
                strPName = strDLLName
            Else
                MsgBox("The Web Service Dll Stub could not be Generated, please contact your Administrator.", 64, "K2.net Studio")
            End If
        End If

        oDirectoryInfo = Nothing
        oFileInfo = Nothing
        oFileSystem = Nothing

    End Sub

    ''' <summary>
    ''' Uses the tool in strToolFolder when it exists there; otherwise the bare name is resolved by
    ''' the process search path. Start failures are swallowed.
    ''' </summary>
    Private Sub RunTool(ByVal strToolFolder As String, ByVal strToolName As String, ByVal strArguments As String)
        Dim strToolPath As String = strToolName
        Try
            If File.Exists(Path.Combine(strToolFolder, strToolName)) Then
                strToolPath = Path.Combine(strToolFolder, strToolName)
            End If
            Dim oStartInfo As New ProcessStartInfo(strToolPath, strArguments)
            ' CreateNoWindow takes effect only when UseShellExecute is False.
            oStartInfo.UseShellExecute = False
            oStartInfo.CreateNoWindow = True
            oStartInfo.WindowStyle = ProcessWindowStyle.Hidden
            oStartInfo.WorkingDirectory = strToolFolder
            Using oProcess As Process = Process.Start(oStartInfo)
                If Not oProcess Is Nothing Then
                    ' Blocking until exit makes sure the output file is complete before the caller
                    ' looks for it.
                    oProcess.WaitForExit()
                End If
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the top-level files in projectDir\Temp\Lib without creating the folder. Files that
    ''' cannot be deleted, such as a loaded DLL, are skipped.
    ''' </summary>
    Public Sub CleanOutTempLib(ByVal strProjectDir As String)
        Dim strTempProjectsDirectory As Object
        strTempProjectsDirectory = strProjectDir + "\Temp\Lib"

        Try
            oDirectoryInfo = New DirectoryInfo(CStr(strTempProjectsDirectory))
            If oDirectoryInfo.Exists Then
                For Each oFileInfo In oDirectoryInfo.GetFiles("*.*")
                    Try
                        oFileInfo.Delete()
                    Catch
                    End Try
                Next
            End If
        Catch x As Exception
            MsgBox(x.Message, 64, "K2.net Studio")
        End Try

        oDirectoryInfo = Nothing
        oFileInfo = Nothing
    End Sub

End Class

Public Class SetTemplate
    ''' <summary>
    ''' The alias members share the values of their E-prefixed partners, so passing Escalation
    ''' selects the same Case as EEscalation.
    ''' </summary>
    Enum TypeEnum
        EProcess
        EActivity
        EEvent
        EEventCodeItem
        EEscalation
        EEscalationRule
        EEscalationAction
        ESucceedingRule
        ELineRule
        EStartRule
        EPrecedingRule
        EDestinationRule
        [Event] = EEvent
        EventEmpty = EEventCodeItem
        Escalation = EEscalation
        EscalationRule = EEscalationRule
        EscalationAction = EEscalationAction
    End Enum
    ''' <summary>
    ''' Picks the property-template collection named by EnumType and returns the first entry whose
    ''' Type text matches strType. Only the members listed in the Select Case choose a collection.
    ''' </summary>
    Public Function SetPropertyTemplate(ByVal oApp As K2Studio.Application, _
                            ByVal strType As String, _
                            ByVal EnumType As TypeEnum) As K2Studio.PropertyTemplate
        Dim bFoundType As Boolean = False
        Dim oTemplate As K2Studio.PropertyTemplate
        Dim oProperties As K2Studio.PropertyTemplates
        Select Case EnumType
            Case TypeEnum.EActivity
                oProperties = oApp.PropertyTemplates.Activity
            Case TypeEnum.EEvent
                oProperties = oApp.PropertyTemplates.Event
            Case TypeEnum.EProcess
                oProperties = oApp.PropertyTemplates.Process
            Case TypeEnum.EEventCodeItem
                oProperties = oApp.PropertyTemplates.EventCodeItem
            Case TypeEnum.EEscalationRule
                oProperties = oApp.PropertyTemplates.EscRule
            Case TypeEnum.EEscalationAction
                oProperties = oApp.PropertyTemplates.EscAction
            Case TypeEnum.ESucceedingRule
                oProperties = oApp.PropertyTemplates.SucRule
            Case TypeEnum.ELineRule
                oProperties = oApp.PropertyTemplates.LineRule
            Case TypeEnum.EPrecedingRule
                oProperties = oApp.PropertyTemplates.PrecRule
            Case TypeEnum.EStartRule
                oProperties = oApp.PropertyTemplates.StartRule
            Case TypeEnum.EDestinationRule
                oProperties = oApp.PropertyTemplates.DestRule
        End Select
        Dim strTypeLooped As String = ""
        For i As Integer = 0 To oProperties.Count - 1
            strTypeLooped = oProperties(i).Type.ToString
            ' Both sides are trimmed and then compared case-sensitively, and the first match ends
            ' the search.
            If strTypeLooped.Trim = strType.Trim Then
                oTemplate = oProperties(i)
                bFoundType = True
                Exit For
            End If
        Next
        If bFoundType Then
            Return oTemplate
        Else
            ' When nothing matches, the first template in the collection is returned instead of
            ' Nothing.
            Return oProperties(0)
        End If
    End Function
    ''' <summary>
    ''' Works the same way as SetPropertyTemplate but over design templates, and only Activity,
    ''' Event, Process and Escalation choose a collection.
    ''' </summary>
    Public Function SetTemplate(ByVal oApp As K2Studio.Application, _
                            ByVal strType As String, _
                            ByVal EnumType As TypeEnum) As K2Studio.Template
        Dim bFoundType As Boolean
        Dim oTemplate As K2Studio.Template
        Dim oProperties As K2Studio.Templates
        Select Case EnumType
            Case TypeEnum.EActivity
                oProperties = oApp.Templates.Activity
            Case TypeEnum.EEvent
                oProperties = oApp.Templates.Event
            Case TypeEnum.EProcess
                oProperties = oApp.Templates.Process
            Case TypeEnum.EEscalation
                oProperties = oApp.Templates.Escalation
        End Select
        Dim strTypeLooped As String = ""
        For i As Integer = 0 To oProperties.Count - 1
            strTypeLooped = oProperties(i).Type.ToString
            If strTypeLooped.Trim = strType.Trim Then
                oTemplate = oProperties(i)
                bFoundType = True
                Exit For
            End If
        Next
        If bFoundType Then
            Return oTemplate
        Else
            ' A type string with no match falls back to the collection's first template.
            Return oProperties(0)
        End If
    End Function
End Class
