' Locates process and activity objects inside the solutions returned by
' K2StudioROT.GetRunningK2Studio, and handles XML data and schemas for form controls. GetProcess,
' GetActivity and GetColumnDefinition each pick a solution and project by name, replace the shared
' ProcessList, fill it through LoadProcesses (and LoadProcessFolders), then match entries by name.
' BuildEmptyXML turns schema text into an empty instance document by growing the shared XMLString
' field, with BuildXMLElement handling nested levels. The node-order functions work on a list of
' sibling element names, and CreateTempFile and CheckMetaType write XML text to disk and classify
' it.
Option Explicit On 

Imports System
Imports System.Collections
Imports System.Data
Imports System.Text
Imports System.Xml
Imports System.Xml.Schema

Imports System.Diagnostics
Imports System.IO
Imports SourceCode.K2Utilities

Module CommonFunctions

    ''' <summary>
    ''' Shared result list for the lookups. Each lookup replaces it with a new Collection before
    ''' filling it, so an earlier call's processes are not matched. LoadProcessFolders and
    ''' LoadProcesses only append, so calling them directly adds to whatever is already there.
    ''' </summary>
    Friend ProcessList As New Microsoft.VisualBasic.Collection

    ''' <summary>
    ''' Output buffer shared by BuildEmptyXML and BuildXMLElement. BuildEmptyXML resets it to the
    ''' XML declaration before writing, so BuildXMLElement only builds a full document when called
    ''' from there.
    ''' </summary>
    Private XMLString As String = ""

    ''' <summary>
    ''' Depth-first walk. For each child folder it first recurses into that folder's subfolders,
    ''' then appends the child's own processes. For root containing A, which contains B, B's
    ''' processes are added before A's. The processes of ParentProcFolder itself are not added, so
    ''' callers also call LoadProcesses on the root.
    ''' </summary>
    Friend Function LoadProcessFolders(ByVal ParentProcFolder As K2Studio.ProcessFolder)
        Dim ProcFolder As K2Studio.ProcessFolder
        Dim ChildFolderValue As Object
        Dim ProcessName As String
        For j As Integer = 0 To ParentProcFolder.ProcessFolders.Count - 1
            ProcFolder = ParentProcFolder.ProcessFolders.Item(j)
            LoadProcessFolders(ProcFolder)
            LoadProcesses(ProcFolder)
        Next
        If Not ProcFolder Is Nothing Then
            ProcessName = ""
            ProcFolder = Nothing
        End If
    End Function

    ''' <summary>
    ''' Appends only the processes held directly in this folder, with no recursion. A failing Add
    ''' skips that process and the loop goes on.
    ''' </summary>
    Friend Function LoadProcesses(ByVal ProcessFolder As K2Studio.ProcessFolder)
        Dim oProcess As K2Studio.Process
        For j As Integer = 0 To ProcessFolder.Processes.Count - 1
            oProcess = ProcessFolder.Processes.Item(j)
            Try
                ProcessList.Add(oProcess)
            Catch
            End Try
        Next
    End Function

    ''' <summary>
    ''' ProcName may be a backslash path. For "Sales\Orders\Approve" the loop steps into Sales, then
    ''' Orders, loads only Orders' processes and matches "Approve". Without a backslash only the
    ''' project's root folder is searched, not its subfolders. The first match is returned. A
    ''' missing folder, solution or project, or no match, gives Nothing.
    ''' </summary>
    Friend Function GetProcess(ByVal SolutionName As String, ByVal ProjectName As String, ByVal ProcName As String) As K2Studio.Process
        Dim MyK2Studio As K2Studio.Solution
        Dim lColl As New Collection
        Dim oProject As K2Studio.Project
        Dim oProcessFolder As K2Studio.ProcessFolder
        Dim owfprocess As Object
        Dim slist() As String
        Dim iCounter As Integer
        lColl = K2StudioROT.GetRunningK2Studio
        If lColl.Count > 0 Then
            Try
                ' Looking up a missing key throws, and the Catch turns that into Nothing.
                MyK2Studio = lColl.Item(SolutionName)
            Catch
                MyK2Studio = Nothing
            End Try
            If Not MyK2Studio Is Nothing Then
                Try
                    oProject = MyK2Studio.Projects.Item(ProjectName)
                Catch
                    oProject = Nothing
                End Try
                If Not oProject Is Nothing Then
                    oProcessFolder = oProject.ProcessFolder
                    ProcessList = New Collection
                    If InStr(ProcName, "\") > 0 Then
                        slist = ProcName.Split("\")
                        ' Stops one short of the last segment, because the last segment is the
                        ' process name and not a folder.
                        For iCounter = 0 To slist.Length - 2
                            Try
                                oProcessFolder = oProcessFolder.ProcessFolders.Item(slist(iCounter))
                            Catch
                                Return Nothing
                            End Try
                        Next
                        LoadProcesses(oProcessFolder)
                        ProcName = slist(slist.Length - 1)
                    Else
                        LoadProcesses(oProcessFolder)
                    End If
                    If Not ProcessList Is Nothing Then
                        For Each owfprocess In ProcessList
                            If owfprocess.name = ProcName Then
                                Return owfprocess
                            End If
                        Next
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Resolves the process exactly as GetProcess does, then looks up ActName in the first process
    ''' whose name matches. A Nothing or empty ActName, or no matching process, falls through and
    ''' returns Nothing.
    ''' </summary>
    Friend Function GetActivity(ByVal SolutionName As String, ByVal ProjectName As String, ByVal ProcessName As String, ByVal ActName As String) As K2Studio.Activity
        Dim MyK2Studio As K2Studio.Solution
        Dim lColl As New Collection
        Dim oProject As K2Studio.Project
        Dim oProcessFolder As K2Studio.ProcessFolder
        Dim owfprocess As Object
        Dim slist() As String
        Dim iCounter As Integer
        Dim oP As K2Studio.Process
        lColl = K2StudioROT.GetRunningK2Studio
        If lColl.Count > 0 Then
            Try
                MyK2Studio = lColl.Item(SolutionName)
            Catch
                MyK2Studio = Nothing
            End Try
            If Not MyK2Studio Is Nothing Then
                Try
                    oProject = MyK2Studio.Projects.Item(ProjectName)
                Catch
                    oProject = Nothing
                End Try
                If Not oProject Is Nothing Then
                    oProcessFolder = oProject.ProcessFolder
                    ProcessList = New Microsoft.VisualBasic.Collection
                    If InStr(ProcessName, "\") > 0 Then
                        slist = ProcessName.Split("\")
                        For iCounter = 0 To slist.Length - 2
                            Try
                                oProcessFolder = oProcessFolder.ProcessFolders.Item(slist(iCounter))
                            Catch
                                Return Nothing
                            End Try
                        Next
                        LoadProcesses(oProcessFolder)
                        ProcessName = slist(slist.Length - 1)
                    Else
                        LoadProcesses(oProcessFolder)
                    End If
                    If Not ProcessList Is Nothing Then
                        For Each owfprocess In ProcessList
                            If owfprocess.name = ProcessName Then
                                oP = owfprocess
                                ' Normalizes Nothing to an empty string, so the test below treats
                                ' both the same way.
                                If ActName Is Nothing Then ActName = ""
                                If ActName <> "" Then
                                    Return oP.Activities.Item(ActName)
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the schema text of the XML field bound to a control. DataField is expected as "type:
    ''' name". For "ProcXML: Amount", InStr finds the colon at 8, Left takes 7 characters
    ''' ("ProcXML"), and Mid starts at 10 ("Amount"). The solution, project, process and activity
    ''' names come from the control's K2SmartForm page.
    ''' </summary>
    Friend Function GetColumnDefinition(ByVal ThisControl As Object) As String

        Dim MyK2Studio As K2Studio.Solution
        Dim sols As New Microsoft.VisualBasic.Collection
        Dim owfprocess As K2Studio.Process
        Dim oAct As K2Studio.Activity
        Dim localProcessList As New Collection
        Dim owfact As Object
        Dim slist As String
        Dim iCounter As Integer
        Dim oProject As K2Studio.Project
        Dim oProcessFolder As K2Studio.ProcessFolder

        Dim oLink As K2Studio.WorkflowVariable
        Dim oVar As K2Studio.Variable

        Dim xmlfieldtype, xmlfieldname As String
        Dim ProcessName, ActName, ProjectName, SolutionName As String

        Dim oFields As K2Studio.XMLFields
        Dim oField As K2Studio.XMLField


        Try
            ' With no colon, InStr gives 0 and Left gets -1, which throws. The Catch leaves an
            ' empty type, so no field is resolved and the function returns an empty string.
            xmlfieldtype = Microsoft.VisualBasic.Left(ThisControl.DataField, InStr(ThisControl.DataField, ":") - 1).Trim
        Catch
            xmlfieldtype = ""
        End Try

        Try
            xmlfieldname = Mid(ThisControl.DataField, InStr(ThisControl.DataField, ":") + 2).Trim
        Catch
            xmlfieldname = ""
        End Try


        ' Nothing values on the page become empty strings. The empty checks below then skip the
        ' solution and project lookups.
        With CType(ThisControl.Page, K2SmartForm)

            SolutionName = IIf(.Solution Is Nothing, "", .Solution)
            ProjectName = IIf(.Project Is Nothing, "", .Project)
            ProcessName = IIf(.Process Is Nothing, "", .Process)
            ActName = IIf(.Activity Is Nothing, "", .Activity)

        End With

        sols = K2StudioROT.GetRunningK2Studio

        If sols.Count > 0 Then

            Try
                If SolutionName = "" Then
                    MyK2Studio = Nothing
                Else
                    MyK2Studio = sols.Item(SolutionName)
                End If
            Catch
                MyK2Studio = Nothing
            End Try
            If Not MyK2Studio Is Nothing Then
                Try
                    If ProjectName = "" Then
                        oProject = Nothing
                    Else
                        oProject = MyK2Studio.Projects.Item(ProjectName)
                    End If
                Catch
                    oProject = Nothing
                End Try
                If Not oProject Is Nothing Then
                    oProcessFolder = oProject.ProcessFolder
                    ProcessList = New Collection
                    ' Unlike GetProcess, this loads every process in the project tree: first the
                    ' subfolders, then the root folder.
                    LoadProcessFolders(oProcessFolder)
                    LoadProcesses(oProcessFolder)

                    If Not ProcessList Is Nothing Then
                        If ProcessName Is Nothing Then
                            ProcessName = ""
                        End If
                        ' Only the last path segment is compared, so folders are ignored. IndexOf
                        ' must be above 0, so a name that starts with a backslash is compared
                        ' whole.
                        If ProcessName.IndexOf("\") > 0 Then
                            slist = ProcessName.Substring(ProcessName.LastIndexOf("\") + 1)
                        Else
                            slist = ProcessName
                        End If

                        ' The loop does not stop at a match. If several processes share the name,
                        ' the last one in ProcessList order wins, and its activity is looked up.
                        For Each owfact In ProcessList
                            If owfact.name = slist Then

                                owfprocess = owfact
                                If ActName = "" Then
                                    oAct = Nothing
                                Else
                                    oAct = owfprocess.Activities.Item(ActName)

                                End If
                            End If
                        Next
                    End If
                End If
            End If

        End If

        ' ProcXML reads the field from the process and ActXML from the activity. Any other type,
        ' or a lookup that failed, leaves oField as Nothing and the result is "".
        If xmlfieldtype = "ProcXML" Then
            If owfprocess Is Nothing = False Then
                oField = owfprocess.XmlFields.Item(xmlfieldname)
            End If
        ElseIf xmlfieldtype = "ActXML" Then
            If oAct Is Nothing = False Then
                oField = oAct.XmlFields.Item(xmlfieldname)
            End If
        End If

        If oField Is Nothing = False Then
            Return oField.Schema
        End If

        Return ""

    End Function

    ''' <summary>
    ''' Delegates to XMLFieldMod.GetXMLValue. Any exception is swallowed and gives an empty string.
    ''' </summary>
    Friend Function GetSingleValueFromXML(ByVal XML As String, ByVal XPath As String, ByVal TargetNamespace As String) As String
        Dim objXMLDoc As New System.Xml.XmlDocument
        Dim objNode As System.Xml.XmlNode
        Dim strValue As String
        Try
            Return SourceCode.K2Utilities.XMLFieldMod.GetXMLValue(XML, XPath)
        Catch ex As Exception
            Return ""
        End Try


    End Function

    ''' <summary>
    ''' On any exception the input XML is returned unchanged, so the caller always gets a document
    ''' back.
    ''' </summary>
    Friend Function SetSingleValueToXML(ByVal XML As String, ByVal XPath As String, ByVal TargetNamespace As String, ByVal Value As String) As String
        Dim objXMLDoc As System.Xml.XmlDocument
        Dim objNode As System.Xml.XmlNode
        Dim strValue As String
        Try
            Return SourceCode.K2Utilities.XMLFieldMod.SetXMLValue(XML, XPath, Value)
        Catch ex As Exception
            Return XML
        End Try


    End Function

    ''' <summary>
    ''' Parses the schema and returns its targetNamespace attribute, which is Nothing when absent.
    ''' There is no error handling, so schema text that cannot be parsed throws to the caller.
    ''' </summary>
    Friend Function GetTargetNameSpace(ByVal Schema As String) As String


        Dim stringreader As New System.IO.StringReader(Schema)
        Dim schemadefinition As XmlSchema = XmlSchema.Read(XmlReader.Create(stringreader), Nothing)

        Return schemadefinition.TargetNamespace

    End Function

    ''' <summary>
    ''' For a schema with targetNamespace "urn:x" and an element Order whose inline sequence holds
    ''' Id, the output is the declaration plus &lt;K2:Order
    ''' xmlns:K2="urn:x"&gt;&lt;K2:Id&gt;&lt;/K2:Id&gt;&lt;/K2:Order&gt;. Only the top-level element
    ''' carries the xmlns declaration. When the namespace is empty or Nothing (VB treats them as
    ''' equal), names are written without a prefix.
    ''' </summary>
    Friend Function BuildEmptyXML(ByVal ThisSchema As String) As String
        Dim sb As New System.Text.StringBuilder()
        Dim strNodeName As String

        Dim oElement As XmlSchemaElement
        Dim oItem As XmlSchemaObject
        Dim oType As XmlSchemaComplexType
        Dim oSeq As XmlSchemaSequence
        Dim strChildName As String

        Dim stringreader As New System.IO.StringReader(ThisSchema)
        Dim schemadefinition As XmlSchema = XmlSchema.Read(XmlReader.Create(stringreader), Nothing)
        Dim TNS As String = schemadefinition.TargetNamespace
        ' Resets the shared buffer, so output from an earlier call is dropped.
        XMLString = "<?xml version=""1.0"" encoding=""UTF-8""?>"

        For Each oItem In schemadefinition.Items
            Try
                ' Top-level schema items that are not elements fail this cast, and the outer Catch
                ' skips them before anything is written.
                oElement = oItem
                If TNS = "" Then
                    strNodeName = oElement.Name.Trim
                    XMLString &= "<" & strNodeName & ">"
                Else
                    strNodeName = "K2:" & oElement.Name.Trim
                    XMLString &= "<" & strNodeName & " xmlns:K2=""" & TNS & """>"
                End If
                ' SchemaType holds only an inline type, because the schema is never compiled.
                ' Elements that use a named type, or whose content is not a sequence, come out as
                ' empty open/close pairs.
                oType = TryCast(oElement.SchemaType, XmlSchemaComplexType)
                If oType IsNot Nothing AndAlso TypeOf oType.Particle Is XmlSchemaSequence Then
                    oSeq = CType(oType.Particle, XmlSchemaSequence)
                    For Each certItemOrder As XmlSchemaElement In oSeq.Items
                        Try
                            strChildName = certItemOrder.Name.Trim
                            If TNS = "" Then
                                strChildName = certItemOrder.Name.Trim
                            Else
                                strChildName = "K2:" & certItemOrder.Name.Trim
                            End If
                            XMLString = XMLString & "<" & strChildName & ">"
                            ' Writes the grandchildren between this child's tags. BuildXMLElement
                            ' recurses to any depth.
                            Call BuildXMLElement(certItemOrder, TNS)
                            XMLString = XMLString & "</" & strChildName & ">"
                        Catch
                        End Try

                    Next
                End If
                XMLString &= "</" & strNodeName & ">"
            Catch
            End Try
        Next

        Return XMLString
    End Function

    ''' <summary>
    ''' Takes the parent path by cutting XPath at its last "/". "/Order/Lines/Line" becomes
    ''' "/Order/Lines". The names of that parent's children are collected in document order.
    ''' Consecutive repeats collapse, so Line, Line, Total gives [Line, Total], but a name that
    ''' appears again after another name is added again.
    ''' </summary>
    Friend Function CreateNodeOrder(ByVal XML As String, ByVal XPath As String, ByVal TNS As String) As ArrayList
        Dim objXMLDoc As New System.Xml.XmlDocument
        Dim childnode As System.Xml.XmlNode
        Dim maintable As System.Xml.XmlNode
        Dim strLastElement As String = ""
        Dim strThisElement As String = ""
        Dim strPrefix As String
        Dim strXPath As String
        Dim objNodeList As New ArrayList

        strThisElement = ""
        strLastElement = ""
        maintable = SourceCode.K2Utilities.XMLFieldMod.GetXMLNode(XML, XPath)
        strPrefix = maintable.Prefix
        TNS = maintable.NamespaceURI()
        strXPath = Microsoft.VisualBasic.Left(XPath, XPath.LastIndexOf("/"))

        maintable = SourceCode.K2Utilities.XMLFieldMod.GetXMLNode(XML, strXPath)
        ' ChildNodes also includes text and comment nodes, which add entries such as #text.
        For Each childnode In maintable.ChildNodes
            strThisElement = childnode.Name.Trim()
            If strThisElement <> strLastElement Then
                objNodeList.Add(strThisElement)
            End If
            strLastElement = strThisElement.Trim
        Next


        Return objNodeList
    End Function

    ''' <summary>
    ''' Returns the index of a neighbour of NodeName. Normally this is the previous one; when the
    ''' match is at 0 it is the next one; a one-item list gives 0. In [A,B,C], "B" gives 0 and "A"
    ''' gives 1. A name that is not found leaves i at Count, so "Z" gives 2, the last index. An
    ''' empty list gives 0. The result is converted to String.
    ''' </summary>
    Friend Function GetSiblingNodeIndex(ByVal NodeOrderList As ArrayList, ByVal NodeName As String) As String
        Dim i As Integer
        Dim intLast As Integer = NodeOrderList.Count - 1
        If intLast < 0 Then
            Return 0
        End If

        For i = 0 To NodeOrderList.Count - 1
            If NodeName = NodeOrderList.Item(i) Then
                Exit For
            End If
        Next
        If i = 0 And i = intLast Then
            i = 0
        ElseIf i = 0 Then
            i += 1
        Else
            i -= 1
        End If

        Return i
    End Function

    ''' <summary>
    ''' A name that is not found returns Count, not -1, because the For loop overwrites the initial
    ''' value. In [A,B,C], "Z" gives 3 and an empty list gives 0.
    ''' </summary>
    Friend Function GetNodeIndex(ByVal NodeOrderList As ArrayList, ByVal NodeName As String) As Integer
        Dim i As Integer = -1

        For i = 0 To NodeOrderList.Count - 1
            If NodeName = NodeOrderList.Item(i) Then
                Exit For
            End If
        Next

        Return i
    End Function

    ''' <summary>
    ''' Index must be between 0 and Count - 1. ArrayList throws ArgumentOutOfRangeException
    ''' otherwise, including for the Count returned by GetNodeIndex when no name matched.
    ''' </summary>
    Friend Function GetNodeFromIndex(ByVal NodeOrderList As ArrayList, ByVal Index As Integer) As String
        Return NodeOrderList.Item(Index)
    End Function

    ''' <summary>
    ''' Appends tags for the children of an element with an inline complex type that has a sequence,
    ''' recursing into each child. Simple or named types add nothing, so the element stays empty.
    ''' </summary>
    Private Function BuildXMLElement(ByVal oElement As XmlSchemaElement, ByVal TNS As String)
        Dim ElementCollection As New Microsoft.VisualBasic.Collection
        Dim oType As XmlSchemaComplexType
        Dim oSeq As XmlSchemaSequence
        Dim oItem As XmlSchemaObject
        Dim oChildElement As XmlSchemaElement
        Dim strNodeName As String
        If TypeOf oElement.SchemaType Is XmlSchemaComplexType Then
            oType = oElement.SchemaType
            If TypeOf oType.Particle Is XmlSchemaSequence Then
                oSeq = CType(oType.Particle, XmlSchemaSequence)
                For Each oItem In oSeq.Items
                    Try
                        oChildElement = oItem
                        strNodeName = oChildElement.Name.Trim
                        If TNS = "" Then
                            strNodeName = oChildElement.Name.Trim
                        Else
                            strNodeName = "K2:" & oChildElement.Name.Trim
                        End If
                        Try
                            XMLString = XMLString & "<" & strNodeName & ">"
                            Call BuildXMLElement(oChildElement, TNS)
                            XMLString = XMLString & "</" & strNodeName & ">"
                        Catch
                            ' An error while writing one child stops the remaining siblings at
                            ' this level. A non-element item instead fails at the cast and is
                            ' skipped by the outer Catch.
                            Exit For
                        End Try

                    Catch
                    End Try

                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes strXML to strTempPath\FileName, creating the directory if needed and replacing any
    ''' existing file. StreamWriter uses UTF-8 by default. Returns the full path only if the file
    ''' exists afterwards, and an empty string on any exception.
    ''' </summary>
    Friend Function CreateTempFile(ByVal strTempPath As String, ByVal FileName As String, ByVal strXML As String) As String


        Dim objFileStrm As FileStream
        Dim objWriter As StreamWriter


        Try
            ' Create the file directory if it does not exist.
            Dim objDirInf As New DirectoryInfo(strTempPath & "\")
            If Not objDirInf.Exists Then
                objDirInf.Create()
            End If

            ' Build the full file name.
            FileName = strTempPath & "\" & FileName

            ' Delete the file if it exists.
            If File.Exists(FileName) Then
                ' Note that no lock is put on the
                ' file and the possibility exists
                ' that another process could do
                ' something with it between
                ' the calls to Exists and Delete.
                File.Delete(FileName)
            End If

            ' Create the file.
            objFileStrm = File.Create(FileName)

            ' Create a writer for the output file.
            objWriter = New StreamWriter(objFileStrm)

            ' Write the XML to the file.
            objWriter.Write(strXML)

            ' Close the writer and underlying file.
            objWriter.Close()

            'Close the file stream
            objFileStrm.Close()
            ' Confirms that the file is present after writing, so callers can treat an empty
            ' result as failure.
            If File.Exists(FileName) Then
                Return FileName
            Else
                Return ""
            End If

        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Returns "NONXML" when MetaData cannot be parsed. It returns "INFOPATH" for a top-level
    ''' mso-application instruction whose progid matches the tested value, or for an
    ''' mso-infoPathSolution instruction. Everything else returns "XML".
    ''' </summary>
    Friend Function CheckMetaType(ByVal MetaData As String) As String

        Dim objDoc As New System.Xml.XmlDocument
        Dim meta As System.Xml.XmlNode
        ' With no resolver, loading does not fetch external DTDs or entities.
        objDoc.XmlResolver = Nothing
        Try
            objDoc.LoadXml(MetaData)
            ' Only the document's top-level nodes are checked, so processing instructions inside
            ' the root element are ignored.
            For Each meta In objDoc.ChildNodes
                If meta.NodeType = Xml.XmlNodeType.ProcessingInstruction Then
                    Dim metaName As String = meta.Name.Trim
                    If metaName = "mso-application" Then
                        Dim MSO As String

                        Try
                            Dim piDoc As New System.Xml.XmlDocument
                            piDoc.XmlResolver = Nothing
                            ' The instruction's value is text of the form progid="...". Wrapping
                            ' it in an element lets XmlDocument parse it as attributes. If that
                            ' parse fails, the Catch ignores it and the scan continues.
                            piDoc.LoadXml("<pi " & meta.Value & "/>")
                            MSO = piDoc.DocumentElement.GetAttribute("progid")
                            If MSO = "InfoPath.Document" Then
                                Return "INFOPATH"
                            Else
                                CheckMetaType = "XML"
                            End If
                        Catch
                        End Try
                    ElseIf metaName = "mso-infoPathSolution" Then
                        Return "INFOPATH"
                    Else
                        CheckMetaType = "XML"
                    End If
                End If
            Next
            Return "XML"
        Catch
            Return "NONXML"
        End Try
    End Function
End Module
