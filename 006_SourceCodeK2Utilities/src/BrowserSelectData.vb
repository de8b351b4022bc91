' Builds a Windows Forms tree of selectable K2 data for a process, activity or event: originator,
' string table, client event URL, data fields and XML fields read from schemas.
' InitializeSelectData works out the process and activity from the lowest object the caller
' supplied. It also turns on sorting in a hidden ListBox, which the other methods share to put
' names in alphabetical order, so it has to be called first. CreateXML writes a process's or
' activity's data fields out as an XSD string. LoadXSDTree parses such a string and passes each
' top-level element to ReadXSDElement, which recurses through the schema, adds nodes and loads
' each XML field's own schema beneath its node. A node that stands for a pickable value carries a
' DataBrowserField in its Tag whose xPath is the node's FullPath, and the public Show flags decide
' which branches get built.
Option Explicit On

Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Schema
Imports System.DirectoryServices
Imports System.Text
Imports System.Windows.Forms
Imports Microsoft.Win32

Imports K2Studio

''' <summary>
''' Holds the K2 objects and display flags that the tree-building methods read, plus a shared
''' sorting helper that they reuse between calls.
''' </summary>
Public Class BrowserSelectData
    ''' <summary>
    ''' The caller sets the lowest of these three that it has; InitializeSelectData fills in the
    ''' ones above it.
    ''' </summary>
    Public oProcess As K2Studio.Process
    Public oActivity As K2Studio.Activity
    Public oEvent As K2Studio.Event
    Public strReturnValue As String = ""
    Public oPDataField As DataBrowserField
    ''' <summary>
    ''' Each Show flag that is False makes the building methods skip the matching branch of the
    ''' tree.
    ''' </summary>
    Public ShowProcessXMLFields As Boolean = True
    ''' <summary>
    ''' When True, process XML fields are listed by name only and their own schemas are not expanded
    ''' under them.
    ''' </summary>
    Public ShowProcessXMLFieldNamesOnly As Boolean = False
    Public ShowProcessDataFields As Boolean = True
    Public ShowActivityXMLFields As Boolean = True
    Public ShowActivityXMLFieldNamesOnly As Boolean = False
    Public ShowActivityDataFields As Boolean = True
    Public ShowProcessFields As Boolean = True
    Public ShowActivityFields As Boolean = True
    Public ShowFolioField As Boolean = True
    Public ShowStringTable As Boolean = True
    Public ShowXMLFieldAttributes As Boolean = True
    Public ShowOriginator As Boolean = True
    ''' <summary>
    ''' Copied onto every DataBrowserField this class creates.
    ''' </summary>
    Public BiztalkField As Boolean = False

    ''' <summary>
    ''' A hidden ListBox used only as a sorter. Sorted is switched on in InitializeSelectData. Each
    ''' user clears it and refills it before reading it back, so no two sorts may overlap.
    ''' </summary>
    Private oSorter As New ListBox
    ''' <summary>
    ''' Holds the name and type split from one sorter entry inside CreateXML.
    ''' </summary>
    Private oArray() As String

    ''' <summary>
    ''' Returns False only when the caller set none of oEvent, oActivity and oProcess, and the tree
    ''' cannot be built then. It also switches on sorting in oSorter, so the alphabetical order in
    ''' later calls depends on this method running first.
    ''' </summary>
    Friend Function InitializeSelectData() As Boolean
        Dim bInitSuccess As Boolean = False

        'Initializes the K2.net objects required for data retrieval
        'based on the lowest level K2.net object passed into the form.
        'If an error occurs bInitSuccess remains false and the process
        'will not continue.
        oSorter.Sorted = True
        ' The event is checked first, then the activity, then the process. So with an event
        ' supplied, any activity or process set by hand is overwritten by the event's own parents.
        If Not IsNothing(oEvent) Then
            oActivity = oEvent.Activity
            oProcess = oActivity.Process
            bInitSuccess = True
        ElseIf Not IsNothing(oActivity) Then
            oProcess = oActivity.Process
            bInitSuccess = True
        ElseIf Not IsNothing(oProcess) Then
            bInitSuccess = True
        Else
            bInitSuccess = False
        End If

        Return bInitSuccess
    End Function

    ''' <summary>
    ''' Adds one selectable leaf whose text is the URL string itself. A blank or whitespace-only
    ''' string adds nothing.
    ''' </summary>
    Public Function AddClientURLString(ByVal oRootNode As TreeNode, ByVal ClientEventURLString As String)
        Dim oNode As TreeNode

        'Get the Client Event URL
        If ClientEventURLString.Trim.Length > 0 Then
            oNode = oRootNode.Nodes.Add(ClientEventURLString)
            Dim odataField As New DataBrowserField(Me.oProcess)
            odataField.BizTalkField = Me.BiztalkField
            odataField.Name = ClientEventURLString
            odataField.K2Type = DataBrowserField.K2TypeEnum.K2ClientEventURLString
            odataField.DataType = "String"
            ' The node's FullPath serves as the field's xPath, so the value depends on where
            ' oRootNode sits in the tree.
            odataField.xPath = oNode.FullPath
            oNode.Tag = odataField
        End If

    End Function
    ''' <summary>
    ''' Adds a StringTable branch with one child per export server of the given process's project,
    ''' and under each server its entry names in alphabetical order. The DataBrowserFields are built
    ''' against Me.oProcess, not the oProcess parameter.
    ''' </summary>
    Public Function AddStringTableFields(ByRef oRootNode As TreeNode, ByVal oProcess As K2Studio.Process)
        ' Gets/adds the StringTable values
        If ShowStringTable Then
            Dim nLoop As Integer
            Dim nLoop2 As Integer
            Dim oExportServer As ExportServer
            Dim oNode As TreeNode
            Dim oStringTable As StringTable
            Dim oStringTableEntry As StringTableEntry
            Dim oTempNode As TreeNode
            Dim oDatafield As DataBrowserField

            Dim oStringTableNode As TreeNode = oRootNode.Nodes.Add("StringTable")
            oStringTableNode.ImageIndex = 9
            ' Unlike leaf nodes, this branch's Tag holds the export server collection itself
            ' rather than a DataBrowserField.
            oStringTableNode.Tag = oProcess.Project.ExportServers

            If Not IsNothing(oStringTableNode) Then
                If oProcess.Project.ExportServers.Count > 0 Then
                    For nLoop = 0 To oProcess.Project.ExportServers.Count - 1
                        oExportServer = oProcess.Project.ExportServers.Item(nLoop)
                        If Not IsNothing(oExportServer) Then
                            oNode = oStringTableNode.Nodes.Add(oExportServer.Name)
                            oNode.ImageIndex = 11
                            oStringTable = oExportServer.StringTable

                            ' The sorter is shared, so entries from the previous server or an
                            ' earlier call must go before this server's names are loaded.
                            oSorter.Items.Clear()
                            For nLoop2 = 0 To oStringTable.Count - 1
                                oStringTableEntry = oStringTable.Item(nLoop2)
                                oSorter.Items.Add(oStringTableEntry.Name)
                            Next
                            ' The names come back in sorted order, and each one is looked up again
                            ' by name to recover its entry.
                            For nLoop2 = 0 To oSorter.Items.Count - 1
                                oTempNode = oNode.Nodes.Add(oSorter.Items(nLoop2))
                                oTempNode.ImageIndex = 10
                                oStringTableEntry = Nothing
                                ' If the lookup by name throws, the exception is swallowed. The
                                ' node stays in the tree with its image but has no
                                ' DataBrowserField in its Tag.
                                Try
                                    oStringTableEntry = oStringTable.Item(oSorter.Items(nLoop2))
                                Catch ex As Exception

                                End Try
                                If Not IsNothing(oStringTableEntry) Then
                                    oDatafield = New DataBrowserField(Me.oProcess)
                                    oDatafield.BizTalkField = Me.BiztalkField
                                    oDatafield.Name = oStringTableEntry.Name
                                    oDatafield.K2Type = DataBrowserField.K2TypeEnum.StringTableField
                                    oDatafield.DataType = "String"
                                    oDatafield.xPath = oTempNode.FullPath
                                    oTempNode.Tag = oDatafield
                                End If
                            Next
                        End If
                    Next
                End If
            End If
        End If

    End Function
    ''' <summary>
    ''' Adds an Originator branch with two fixed leaves, Name and Email, each tagged with its own
    ''' originator K2Type. Any exception is shown in a message box instead of being passed to the
    ''' caller.
    ''' </summary>
    Public Function AddOriginatorFields(ByRef oRootNode As TreeNode)
        'Adds the K2.net Originator Fields
        Try
            If ShowOriginator Then
                Dim oNameNode As TreeNode
                Dim oEmailNode As TreeNode

                Dim oOriginatorNode As TreeNode = oRootNode.Nodes.Add("Originator")
                oOriginatorNode.ImageIndex = 13
                If Not IsNothing(oOriginatorNode) Then
                    oNameNode = oOriginatorNode.Nodes.Add("Name")
                    Dim odataField As New DataBrowserField(Me.oProcess)
                    odataField.BizTalkField = Me.BiztalkField
                    odataField.Name = "OriginatorName"
                    odataField.K2Type = DataBrowserField.K2TypeEnum.OriginatorName
                    odataField.DataType = "String"
                    odataField.xPath = oNameNode.FullPath
                    oNameNode.Tag = odataField
                    oNameNode.ImageIndex = 14

                    oEmailNode = oOriginatorNode.Nodes.Add("Email")
                    Dim oDatafield2 As New DataBrowserField(Me.oProcess)
                    oDatafield2.BizTalkField = Me.BiztalkField
                    oDatafield2.Name = "OriginatorEmail"
                    oDatafield2.K2Type = DataBrowserField.K2TypeEnum.OriginatorEmail
                    oDatafield2.DataType = "String"
                    oDatafield2.xPath = oEmailNode.FullPath
                    oEmailNode.Tag = oDatafield2
                    oEmailNode.ImageIndex = 15
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Function

    ''' <summary>
    ''' Returns an XSD string with a root Process element that holds a DataFields element, with one
    ''' optional child per process data field in alphabetical order, followed by an XmlFields
    ''' element typed as xs:string. LoadXSDTree is meant to read the result.
    ''' </summary>
    Public Function CreateXML(ByVal oProcess As K2Studio.Process) As String
        Dim strXSD As String = ""
        Dim nLoop As Integer
        Dim oField As K2Studio.DataField

        strXSD = strXSD & "<xs:schema id=""Process"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:msdata=""urn:schemas-microsoft-com:xml-msdata"" attributeFormDefault=""qualified"" elementFormDefault=""qualified"">"
        strXSD = strXSD & vbTab & "<xs:element name=""Process"">"
        strXSD = strXSD & vbTab & vbTab & "<xs:complexType>"
        strXSD = strXSD & vbTab & vbTab & vbTab & "<xs:sequence>"
        strXSD = strXSD & vbTab & vbTab & vbTab & vbTab & "<xs:element name=""DataFields"" minOccurs=""0"" maxOccurs=""unbounded"">"
        strXSD = strXSD & vbTab & vbTab & vbTab & vbTab & vbTab & "<xs:complexType>"

        strXSD = strXSD & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<xs:sequence>"
        Dim oDataFields As DataFields
        oDataFields = oProcess.DataFields
        ' Each entry is stored as name, colon, type string, so the ListBox sorts by the whole
        ' combined text. For example "Beta:T" and "Alpha:T" come back with Alpha first.
        oSorter.Items.Clear()
        For nLoop = 0 To oDataFields.Count - 1
            oField = oDataFields.Item(nLoop)
            oSorter.Items.Add(oField.Name & ":" & GetK2DataTypeString(oField.Type))
        Next
        For nLoop = 0 To oSorter.Items.Count - 1
            ' Splitting on the colon gives the field name at index 0 and the type string from
            ' GetK2DataTypeString at index 1.
            oArray = oSorter.Items.Item(nLoop).ToString.Split(":"c)
            ' Only the name goes through EscapeXML. The type is written after the xs: prefix just
            ' as GetK2DataTypeString returned it.
            strXSD = strXSD & "  " & vbTab & vbTab & vbTab & vbTab & vbTab & "<xs:element name=""" & EscapeXML(CType(oArray.GetValue(0), String)) & """ " & "type=""xs:" & CType(oArray.GetValue(1), String) & """ minOccurs=""0"" />"

        Next

        strXSD = strXSD & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</xs:sequence>"

        strXSD = strXSD & vbTab & vbTab & vbTab & vbTab & vbTab & "</xs:complexType>"
        strXSD = strXSD & vbTab & vbTab & vbTab & vbTab & "</xs:element>"
        ' XmlFields is declared as a plain string. The XML fields shown under it come from the K2
        ' object's XmlFields collection in ReadXSDElement, not from this schema.
        strXSD = strXSD & "              <xs:element name=""XmlFields"" type=""xs:string"" minOccurs=""0"" />"
        strXSD = strXSD & vbTab & vbTab & vbTab & "</xs:sequence>"
        strXSD = strXSD & vbTab & vbTab & "</xs:complexType>"
        strXSD = strXSD & vbTab & "</xs:element>"
        strXSD = strXSD & "</xs:schema>"

        Dim objMDoc As System.Xml.XmlDocument = New System.Xml.XmlDocument

        Return strXSD


    End Function

    ''' <summary>
    ''' Works the same way as the process overload, but the root element is Activity and the
    ''' activity's own data fields are used. It also writes the finished schema to the console
    ''' before returning it.
    ''' </summary>
    Public Function CreateXML(ByVal oActivity As K2Studio.Activity) As String
        Dim strXSD As String = ""
        Dim nLoop As Integer
        Dim oField As K2Studio.DataField

        strXSD = strXSD & "<xs:schema id=""Activity"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:msdata=""urn:schemas-microsoft-com:xml-msdata"" attributeFormDefault=""qualified"" elementFormDefault=""qualified"">"
        strXSD = strXSD & vbTab & "<xs:element name=""Activity"">"
        strXSD = strXSD & vbTab & vbTab & "<xs:complexType>"
        strXSD = strXSD & vbTab & vbTab & vbTab & "<xs:sequence>"
        strXSD = strXSD & vbTab & vbTab & vbTab & vbTab & "<xs:element name=""DataFields"" minOccurs=""0"" maxOccurs=""unbounded"">"
        strXSD = strXSD & vbTab & vbTab & vbTab & vbTab & vbTab & "<xs:complexType>"
        strXSD = strXSD & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<xs:sequence>"
        Dim oDataFields As DataFields
        oDataFields = oActivity.DataFields
        oSorter.Items.Clear()
        For nLoop = 0 To oDataFields.Count - 1
            oField = oDataFields.Item(nLoop)
            oSorter.Items.Add(oField.Name & ":" & GetK2DataTypeString(oField.Type))
        Next
        For nLoop = 0 To oSorter.Items.Count - 1
            oArray = oSorter.Items.Item(nLoop).ToString.Split(":"c)
            strXSD = strXSD & "  " & vbTab & vbTab & vbTab & vbTab & vbTab & "<xs:element name=""" & EscapeXML(CType(oArray.GetValue(0), String)) & """ " & "type=""xs:" & CType(oArray.GetValue(1), String) & """ minOccurs=""0"" />"
        Next

        strXSD = strXSD & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</xs:sequence>"

        strXSD = strXSD & vbTab & vbTab & vbTab & vbTab & vbTab & "</xs:complexType>"
        strXSD = strXSD & vbTab & vbTab & vbTab & vbTab & "</xs:element>"
        strXSD = strXSD & "              <xs:element name=""XmlFields"" type=""xs:string"" minOccurs=""0"" />"
        strXSD = strXSD & vbTab & vbTab & vbTab & "</xs:sequence>"
        strXSD = strXSD & vbTab & vbTab & "</xs:complexType>"
        strXSD = strXSD & vbTab & "</xs:element>"
        strXSD = strXSD & "</xs:schema>"

        System.Console.WriteLine(strXSD)

        Return strXSD
    End Function

    ''' <summary>
    ''' Parses XSDString as a schema and hands each top-level element to ReadXSDElement under oNode.
    ''' oK2Object and strParentType are passed down unchanged. Parse or build errors end the load
    ''' with a message box, and nodes added before the error stay in the tree.
    ''' </summary>
    Public Function LoadXSDTree(ByVal XSDString As String, ByVal oNode As TreeNode, ByVal oK2Object As Object, ByVal strTargetNameSpace As String, ByVal strParentType As String)
        'Loads the selected XSD item into the treeview as a well structured schema
        Dim nLoop2 As Integer
        Dim strTemp As New StringBuilder
        Dim nloop As Integer
        Dim strToken As String = ""
        ' This function iterates through the items in the collection.
        Try
            Dim en As TextReader
            Dim oschema As XmlSchema
            Dim newelemSeq As XmlSchemaElement

            Dim oNamespace() As XmlQualifiedName

            en = New System.IO.StringReader(XSDString)
            Dim oReaderSettings As New XmlReaderSettings
            oReaderSettings.DtdProcessing = DtdProcessing.Parse
            ' With no resolver, the reader does not fetch external resources referenced by the
            ' schema text.
            oReaderSettings.XmlResolver = Nothing
            oschema = xmlschema.Read(XmlReader.Create(en, oReaderSettings), Nothing)

            ' The prefix "tns" sets the target namespace passed down. The qualified name's
            ' ToString gives the namespace, a colon and the prefix, so the last four characters
            ' are dropped; for example "urn:a:tns" (9 characters) leaves "urn:a". Because the
            ' parameter is ByVal, the change reaches only this call and its children.
            If oschema.Namespaces.Count > 0 Then
                oNamespace = oschema.Namespaces.ToArray
                For nLoop2 = 0 To oNamespace.GetUpperBound(0)
                    If oNamespace.GetValue(nLoop2).Name = "tns" Then
                        strTargetNameSpace = Left(oNamespace.GetValue(nLoop2).ToString, Len(oNamespace.GetValue(nLoop2).ToString) - 4)
                    End If

                Next
            End If

            ' Only top-level element declarations make nodes. Other top-level items, such as named
            ' types, are passed over here.
            For nloop = 0 To oschema.Items.Count - 1
                ' If the object is a complex type, get the parent element's name
                ' and then iterate through the subelements.
                If TypeOf oschema.Items(nloop) Is XmlSchemaElement Then
                    newelemSeq = CType(oschema.Items(nloop), XmlSchemaElement)
                    strToken = strToken & ReadXSDElement(newelemSeq, oNode, oK2Object, strTargetNameSpace, strParentType)

                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Function

    ''' <summary>
    ''' Adds a node for one schema element under oTreeNode, then recurses into any inline complex
    ''' type. Names from the K2 schemas get special handling; any other name becomes a selectable
    ''' field. strParentType is the upper-cased name of the nearest DataFields, XmlFields or
    ''' K2ContextData ancestor that set it, and it controls icons and which DataFields/XmlFields
    ''' case applies. Text is added to the returned string only for members of choice groups.
    ''' </summary>
    Public Function ReadXSDElement(ByVal oElement As XmlSchemaElement, ByRef oTreeNode As TreeNode, ByVal oK2Object As Object, ByVal strTargetNameSpace As String, ByVal strParentType As String) As String
        ' Are we processing schemas for XML fields node
        Dim strToken As String

        ' An element with no name, such as a reference to another element, adds nothing and
        ' returns an empty token.
        If oElement.Name <> "" Then
            Dim oTempNode As TreeNode

            ' Names are matched after trimming and upper-casing, so "process" and "Process" are
            ' handled alike.
            Select Case Trim(oElement.Name).ToUpper
                ' Setting the parent type here sends any DataFields or XmlFields element nested
                ' beneath it into the Else branches below, which treat them as ordinary fields.
                Case "K2CONTEXTDATA"
                    oTempNode = oTreeNode.Nodes.Add(oElement.Name)
                    oTempNode.ImageIndex = 13
                    strParentType = Trim(oElement.Name).ToUpper

                Case "LINERULECONTEXT"
                    oTempNode = oTreeNode.Nodes.Add(oElement.Name)
                    oTempNode.ImageIndex = 14

                Case "ACTIVITY"
                    ' Leaving here returns before a node is added, so the activity element and
                    ' everything under it are left out.
                    If Not ShowActivityFields Then
                        Exit Function
                    End If
                    oTempNode = oTreeNode.Nodes.Add(oElement.Name)
                    oTempNode.ImageIndex = 0

                Case "PROCESS"
                    If ShowProcessFields Then
                        oTempNode = oTreeNode.Nodes.Add(oElement.Name)
                        oTempNode.ImageIndex = 5

                        ' Folio has no schema element. It is added as a fixed leaf under the
                        ' process node with an empty target namespace.
                        If ShowFolioField Then
                            Dim oTempNode2 As TreeNode = oTempNode.Nodes.Add("Folio")
                            Dim oDataField As New DataBrowserField(Me.oProcess)
                            oDataField.BizTalkField = Me.BiztalkField
                            oDataField.DataType = "String"
                            oDataField.xPath = oTempNode2.FullPath
                            oDataField.K2Type = DataBrowserField.K2TypeEnum.FolioField
                            oDataField.Name = "K2ProcessFolio"
                            oDataField.TargetNameSpace = ""
                            oTempNode2.Tag = oDataField
                            oTempNode2.ImageIndex = 7
                        End If
                    End If

                Case "DATAFIELDS"
                    '******************************************* Do DataFields XSD Schema ***********************************

                    If strParentType.Trim.Length = 0 Then                          '==== Parent is process or Activity schemas
                        ' The parent type is empty only directly under the schema's root Process
                        ' or Activity element. oTreeNode is then that root's node, so its text
                        ' picks which flag applies.
                        If oTreeNode.Text.Trim.ToUpper = "PROCESS" Then
                            If Not ShowProcessDataFields Then
                                Exit Function
                            End If
                        ElseIf oTreeNode.Text.Trim.ToUpper = "ACTIVITY" Then
                            If Not ShowActivityDataFields Then
                                Exit Function
                            End If
                        End If
                        oTempNode = oTreeNode.Nodes.Add(oElement.Name)
                        oTempNode.ImageIndex = 1
                        ' Children of the DataFields node then see the parent type DATAFIELDS.
                        strParentType = Trim(oElement.Name).ToUpper
                    Else
                        oTempNode = oTreeNode.Nodes.Add(oElement.Name)
                        ' A nested DataFields element is a plain container node with no Tag. Its
                        ' icon depends on whether it sits inside an XML field's schema.
                        If strParentType = "XMLFIELDS" Then
                            oTempNode.ImageIndex = 4
                        Else
                            oTempNode.ImageIndex = 1
                        End If
                    End If

                    '******************************************* Do XMLFields XSD Schema ***********************************

                Case "XMLFIELDS"
                    ' Top-level XmlFields lists the K2 object's XML fields by name in alphabetical
                    ' order, instead of anything declared in this schema. It only handles a
                    ' Process or an Activity passed in as oK2Object.
                    If strParentType.Trim.Length = 0 Then   '==== Parent is process or Activity schemas
                        If oTreeNode.Text.Trim.ToUpper = "PROCESS" Then
                            If Not ShowProcessXMLFields Then
                                Exit Function
                            End If
                        ElseIf oTreeNode.Text.Trim.ToUpper = "ACTIVITY" Then
                            If Not ShowActivityXMLFields Then
                                Exit Function
                            End If
                        End If

                        oTempNode = oTreeNode.Nodes.Add(oElement.Name)
                        strParentType = Trim(oElement.Name).ToUpper
                        oTempNode.ImageIndex = 3
                        Dim nLoop As Integer
                        Dim oProcess As K2Studio.Process
                        Dim oActivity As K2Studio.Activity
                        Dim oXMLFields As K2Studio.XmlFields
                        Dim oXMLField As K2Studio.XmlField
                        If TypeOf oK2Object Is K2Studio.Process Then
                            oProcess = CType(oK2Object, K2Studio.Process)
                            oXMLFields = oProcess.XmlFields
                        ElseIf TypeOf oK2Object Is K2Studio.Activity Then
                            oActivity = CType(oK2Object, K2Studio.Activity)
                            oXMLFields = oActivity.XmlFields
                        End If
                        ' The shared sorter is cleared here. The recursive LoadXSDTree calls below
                        ' do not reach the sorter again until this loop has finished reading it,
                        ' because nested XmlFields take the Else branch.
                        oSorter.Items.Clear()
                        For nLoop = 0 To oXMLFields.Count - 1
                            oXMLField = oXMLFields.Item(nLoop)
                            oSorter.Items.Add(oXMLField.Name)
                        Next
                        Dim oNodeXSD As TreeNode
                        For nLoop = 0 To oSorter.Items.Count - 1
                            oXMLField = Nothing
                            Try
                                ' A name that fails to look up is skipped without a node, unlike
                                ' the string table, which keeps a node without a Tag.
                                oXMLField = oXMLFields.Item(oSorter.Items(nLoop))
                            Catch ex As Exception

                            End Try

                            If Not IsNothing(oXMLField) Then
                                oNodeXSD = oTempNode.Nodes.Add(oSorter.Items(nLoop))
                                oNodeXSD.ImageIndex = 4
                                Dim oDatafield As New DataBrowserField(Me.oProcess)
                                oDatafield.BizTalkField = Me.BiztalkField
                                ' The data type is the type name of the enclosing XmlFields
                                ' element, not a type of the XML field itself.
                                oDatafield.DataType = oElement.SchemaTypeName.Name
                                oDatafield.xPath = oNodeXSD.FullPath
                                ' DetermineK2Type runs first, but for a Process or Activity parent
                                ' its result is overwritten just below.
                                oDatafield.K2Type = oDatafield.DetermineK2Type(oDatafield.xPath)
                                oDatafield.Name = oNodeXSD.Text
                                oDatafield.HasChildren = True

                                oDatafield.TargetNameSpace = strTargetNameSpace

                                If oTreeNode.Text.Trim.ToUpper = "PROCESS" Then
                                    oDatafield.K2Type = DataBrowserField.K2TypeEnum.ProcessXMLField
                                ElseIf oTreeNode.Text.Trim.ToUpper = "ACTIVITY" Then
                                    oDatafield.K2Type = DataBrowserField.K2TypeEnum.ActivityXMLField
                                End If

                                oNodeXSD.Tag = oDatafield
                                If oTreeNode.Text.Trim.ToUpper = "PROCESS" Then
                                    If Not ShowProcessXMLFieldNamesOnly Then
                                        ' Each XML field's own schema is loaded beneath its node
                                        ' with the parent type XMLFIELDS, so every element inside
                                        ' it gets the XML field icons.
                                        LoadXSDTree(oXMLField.Schema, oNodeXSD, oK2Object, strTargetNameSpace, strParentType)
                                    End If
                                ElseIf oTreeNode.Text.Trim.ToUpper = "ACTIVITY" Then
                                    If Not ShowActivityXMLFieldNamesOnly Then
                                        LoadXSDTree(oXMLField.Schema, oNodeXSD, oK2Object, strTargetNameSpace, strParentType)
                                    End If
                                End If

                            End If
                        Next
                        ' Leaving here skips the complex-type handling below for the XmlFields
                        ' element itself.
                        Exit Function

                    Else
                        ' An XmlFields element nested inside another schema is treated as an
                        ' ordinary selectable field.
                        oTempNode = oTreeNode.Nodes.Add(oElement.Name)
                        Dim oDatafield As New DataBrowserField(Me.oProcess)
                        oDatafield.BizTalkField = Me.BiztalkField
                        oDatafield.DataType = oElement.SchemaTypeName.Name
                        oDatafield.xPath = oTempNode.FullPath
                        oDatafield.K2Type = oDatafield.DetermineK2Type(oDatafield.xPath)
                        oDatafield.Name = oElement.Name
                        oDatafield.TargetNameSpace = strTargetNameSpace
                        oTempNode.Tag = oDatafield

                        If strParentType = "XMLFIELDS" Then
                            oTempNode.ImageIndex = 4
                        Else
                            oTempNode.ImageIndex = 1
                        End If
                    End If

                    '********************************************- Do all other schemas -**********************************

                Case Else
                    ' Any other element becomes a selectable field. Its xPath is its tree path and
                    ' its K2Type is worked out from that path.
                    oTempNode = oTreeNode.Nodes.Add(oElement.Name)
                    Dim oDatafield As New DataBrowserField(Me.oProcess)
                    oDatafield.BizTalkField = Me.BiztalkField
                    oDatafield.DataType = oElement.SchemaTypeName.Name
                    oDatafield.xPath = oTempNode.FullPath
                    oDatafield.K2Type = oDatafield.DetermineK2Type(oDatafield.xPath)
                    oDatafield.Name = oElement.Name
                    oDatafield.TargetNameSpace = strTargetNameSpace
                    oTempNode.Tag = oDatafield
                    If strParentType = "XMLFIELDS" Then
                        oTempNode.ImageIndex = 4
                    Else
                        oTempNode.ImageIndex = 1
                    End If

            End Select

            ' Only an inline type is held in SchemaType, because the schema is read but not
            ' compiled. So an element declared with a type attribute ends up as a leaf here.
            If TypeOf oElement.SchemaType Is XmlSchemaComplexType Then
                Dim oComplexType As XmlSchemaComplexType = CType(oElement.SchemaType, XmlSchemaComplexType)
                ' Inside an XML field's schema, the parent gets the container icon once it has a
                ' complex child.
                If strParentType = "XMLFIELDS" Then
                    oTreeNode.ImageIndex = 2
                End If

                ' With no particle, the type either extends another type or only declares
                ' attributes, so only attributes are listed.
                If oComplexType.Particle Is Nothing Then
                    If TypeOf oComplexType.ContentModel Is XmlSchemaComplexContent Then
                        Dim contentModel As XmlSchemaComplexContent = _
                            CType(oComplexType.ContentModel, XmlSchemaComplexContent)
                        ' This cast assumes the complex content is an extension.
                        Dim extension As XmlSchemaComplexContentExtension = _
                            CType(contentModel.Content, XmlSchemaComplexContentExtension)

                        If ShowXMLFieldAttributes Then

                            If extension.Attributes.Count > 0 Then

                                Dim oAttributeList As New XMLObject
                                Dim oAttribute As XmlSchemaAttribute
                                For Each oAttribute In extension.Attributes
                                    If Not IsNothing(oAttribute) Then
                                        Dim oTempNode2 As TreeNode = oTempNode.Nodes.Add(oAttribute.Name)
                                        oTempNode2.ImageIndex = 12
                                        Dim oDatafield2 As New DataBrowserField(Me.oProcess)
                                        oDatafield2.BizTalkField = Me.BiztalkField
                                        oDatafield2.DataType = "string"
                                        oDatafield2.xPath = oTempNode2.FullPath
                                        ' Attributes get "@" after the last backslash of the tree
                                        ' path. For example "Root\Order\Id" becomes
                                        ' "Root\Order\@Id", which matches XPath attribute syntax.
                                        oDatafield2.xPath = oDatafield2.xPath.Insert(oDatafield2.xPath.LastIndexOf("\") + 1, "@")
                                        oDatafield2.K2Type = oDatafield2.DetermineK2Type(oDatafield2.xPath)
                                        oDatafield2.Name = oAttribute.Name
                                        oTempNode2.Tag = oDatafield2
                                    End If
                                Next
                            End If

                        End If
                    ElseIf TypeOf oComplexType.ContentModel Is XmlSchemaSimpleContent Then
                        ' Here errors inside simple content are caught and shown in a message box.
                        ' The same case under a particle, further down, drops them silently.
                        Dim oAttribute As XmlSchemaAttribute
                        Try
                            Dim contentModel As XmlSchemaSimpleContent = _
                                CType(oComplexType.ContentModel, XmlSchemaSimpleContent)
                            Dim extension As XmlSchemaSimpleContentExtension = _
                                CType(contentModel.Content, XmlSchemaSimpleContentExtension)
                            If ShowXMLFieldAttributes Then
                                If extension.Attributes.Count > 0 Then
                                    For Each oAttribute In extension.Attributes
                                        If Not IsNothing(oAttribute) Then
                                            Dim oTempNode2 As TreeNode = oTempNode.Nodes.Add(oAttribute.Name)
                                            oTempNode2.ImageIndex = 12
                                            Dim oDatafield2 As New DataBrowserField(Me.oProcess)
                                            oDatafield2.BizTalkField = Me.BiztalkField
                                            oDatafield2.DataType = "string"
                                            oDatafield2.xPath = oTempNode2.FullPath
                                            oDatafield2.xPath = oDatafield2.xPath.Insert(oDatafield2.xPath.LastIndexOf("\") + 1, "@")
                                            oDatafield2.K2Type = oDatafield2.DetermineK2Type(oDatafield2.xPath)
                                            oDatafield2.Name = oAttribute.Name
                                            oTempNode2.Tag = oDatafield2
                                        End If
                                    Next
                                End If
                            End If
                        Catch ex As Exception
                            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
                        End Try
                    Else
                        ' Reached when the complex type has neither a particle nor a content
                        ' model. Attributes declared directly on the type are listed.
                        If TypeOf oComplexType Is XmlSchemaComplexType Then
                            If ShowXMLFieldAttributes Then
                                If oComplexType.Attributes.Count > 0 Then
                                    For Each oAttribute As XmlSchemaAttribute In oComplexType.Attributes
                                        If Not IsNothing(oAttribute) Then
                                            Dim oTempNode2 As TreeNode = oTempNode.Nodes.Add(oAttribute.Name)
                                            oTempNode2.ImageIndex = 12
                                            Dim oDatafield2 As New DataBrowserField(Me.oProcess)
                                            oDatafield2.BizTalkField = Me.BiztalkField
                                            oDatafield2.DataType = "string"
                                            oDatafield2.xPath = oTempNode2.FullPath
                                            oDatafield2.xPath = oDatafield2.xPath.Insert(oDatafield2.xPath.LastIndexOf("\") + 1, "@")
                                            oDatafield2.K2Type = oDatafield2.DetermineK2Type(oDatafield2.xPath)
                                            oDatafield2.Name = oAttribute.Name
                                            oTempNode2.Tag = oDatafield2
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                Else
                    Dim oSequence As XmlSchemaSequence
                    ' Sequence children are added in schema order under this element's node, not
                    ' sorted.
                    If TypeOf oComplexType.Particle Is XmlSchemaSequence Then
                        Try
                            oSequence = CType(oComplexType.Particle, XmlSchemaSequence)
                        Catch ex As Exception
                        End Try
                        Dim item As Object

                        ' An item that is not an element, such as xs:any or a nested group,
                        ' is skipped and the remaining siblings are still shown. An exception
                        ' from the recursive call skips only that child.
                        For Each item In oSequence.Items
                            If TypeOf item Is XmlSchemaElement Then
                                Try
                                    Dim childElement As XmlSchemaElement = CType(item, XmlSchemaElement)
                                    strToken = strToken & ReadXSDElement(childElement, oTempNode, oK2Object, strTargetNameSpace, strParentType)
                                Catch ex As Exception
                                End Try
                            End If
                        Next
                    ElseIf TypeOf oComplexType.Particle Is XmlSchemaChoice Then
                        Dim oChoice As XmlSchemaChoice
                        oChoice = CType(oComplexType.Particle, XmlSchemaChoice)

                        Try
                            Dim item As Object
                            For Each item In oChoice.Items
                                If TypeOf item Is XmlSchemaElement Then
                                    Dim childElement As XmlSchemaElement = CType(item, XmlSchemaElement)
                                    strToken = strToken & ReadXSDElement(childElement, oTempNode, oK2Object, strTargetNameSpace, strParentType)
                                    ' Only choice members add to the returned text: the child's
                                    ' own text followed by its declared type name and a newline.
                                    strToken = strToken & "Element Data Type: " & childElement.SchemaTypeName.Name & vbNewLine
                                End If
                            Next
                        Catch ex As Exception

                        End Try
                    ElseIf TypeOf oComplexType.ContentModel Is XmlSchemaSimpleContent Then
                        Dim oAttribute As XmlSchemaAttribute
                        Try
                            Dim contentModel As XmlSchemaSimpleContent = _
                                CType(oComplexType.ContentModel, XmlSchemaSimpleContent)
                            Dim extension As XmlSchemaSimpleContentExtension = _
                                CType(contentModel.Content, XmlSchemaSimpleContentExtension)
                            If ShowXMLFieldAttributes Then
                                If extension.Attributes.Count > 0 Then
                                    For Each oAttribute In extension.Attributes
                                        If Not IsNothing(oAttribute) Then
                                            Dim oTempNode2 As TreeNode = oTempNode.Nodes.Add(oAttribute.Name)
                                            oTempNode2.ImageIndex = 12
                                            Dim oDatafield2 As New DataBrowserField(Me.oProcess)
                                            oDatafield2.BizTalkField = Me.BiztalkField
                                            oDatafield2.DataType = "string"
                                            oDatafield2.xPath = oTempNode2.FullPath
                                            oDatafield2.xPath = oDatafield2.xPath.Insert(oDatafield2.xPath.LastIndexOf("\") + 1, "@")
                                            oDatafield2.K2Type = oDatafield2.DetermineK2Type(oDatafield2.xPath)
                                            oDatafield2.Name = oAttribute.Name
                                            oTempNode2.Tag = oDatafield2
                                        End If
                                    Next
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    ElseIf strParentType = "XMLFIELDS" Then
                        ' A complex type with another kind of particle, such as all, adds no
                        ' children. Inside an XML field's schema it still gets the container icon.
                        oTreeNode.ImageIndex = 2
                    End If
                    ' Attributes declared directly on the type are added after the child elements,
                    ' whatever the particle was.
                    If ShowXMLFieldAttributes Then
                        Dim item As Object
                        Dim oAttribute As XmlSchemaAttribute
                        For Each item In oComplexType.Attributes
                            oAttribute = CType(item, XmlSchemaAttribute)
                            If Not IsNothing(oAttribute) Then
                                Dim oTempNode2 As TreeNode = oTempNode.Nodes.Add(oAttribute.Name)
                                oTempNode2.ImageIndex = 12
                                Dim oDatafield2 As New DataBrowserField(Me.oProcess)
                                oDatafield2.BizTalkField = Me.BiztalkField
                                oDatafield2.DataType = "string"
                                oDatafield2.xPath = oTempNode2.FullPath
                                oDatafield2.xPath = oDatafield2.xPath.Insert(oDatafield2.xPath.LastIndexOf("\") + 1, "@")
                                oDatafield2.K2Type = oDatafield2.DetermineK2Type(oDatafield2.xPath)
                                oDatafield2.Name = oAttribute.Name
                                oTempNode2.Tag = oDatafield2
                            End If
                        Next
                    End If

                End If

            Else
                ' A leaf element inside an XML field's schema gets the field icon, and its parent
                ' gets the container icon.
                If strParentType = "XMLFIELDS" Then
                    oTreeNode.ImageIndex = 2
                    oTempNode.ImageIndex = 4
                End If

            End If
        End If

        ' Returns an empty string unless choice groups were met, because joining text onto a
        ' string that was never assigned yields only the appended text.
        Return strToken
    End Function

End Class
