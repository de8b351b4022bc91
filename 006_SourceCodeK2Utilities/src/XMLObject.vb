' Converts between XSD text and a WinForms tree of schema fields. DetermineXSDString and
' CreateXSDString either keep a schema as given or infer one from sample XML with the XsdInference
' library, filling oNameSpaceHolder with namespace prefixes and oMainXMLDoc with the sample.
' LoadXSDTree parses the schema, keeps its text in XSDString and its header in strSchemaHeader,
' and gathers imports and includes into IncludesCollection. ReadXSDElement and GetComplexType then
' add nodes, each tagged with an XMLObject holding type, kind and XPath. BuildXSDSchema and
' BuildNode read those tags back into XSD, so inference should come before loading, and loading
' before writing.
Imports System.Xml.Schema
Imports Microsoft.XsdInference
Imports System.Xml

Public Class XMLObject

#Region "Class level variables"

    Private Shadows Const TABCOUNT As Integer = 0
#End Region

#Region "Property Variables"
    ''' <summary>
    ''' Built-in type of the field, or dUserDefined when its schema type names a complex type that
    ''' GetComplexType looks up.
    ''' </summary>
    Private mDataType As DataTypeEnum
    Private mRepeatingSection As Boolean
    ''' <summary>
    ''' Name of the complex type when DataType is dUserDefined. ReadXSDElement sets it to the
    ''' trimmed type name and clears it in several other branches.
    ''' </summary>
    Private mUserDataType As String
    ''' <summary>
    ''' Schema text produced by DetermineXSDString: the input itself when it is already an XSD,
    ''' otherwise the inferred schema placed behind the input's prolog.
    ''' </summary>
    Private mXMLSchema As String
    ''' <summary>
    ''' The original XML when the schema had to be inferred, and empty when the input was already a
    ''' schema.
    ''' </summary>
    Private mXMLMetaData As String
    ''' <summary>
    ''' Held as Integer; the SchemaType property converts to and from SchemaTypeEnum, so 0 means
    ''' element and 1 means attribute.
    ''' </summary>
    Private mSchemaType As Integer
    ''' <summary>
    ''' True when the field's tree node has any descendants. BuildXSDSchema and BuildNode recompute
    ''' it on every pass before choosing between a typed element and a nested complexType.
    ''' </summary>
    Private mComplexType As Boolean
    ''' <summary>
    ''' Tree node this object is tagged on. The builders set it so they can read the field name from
    ''' the node's Text.
    ''' </summary>
    Private mNode As System.Windows.Forms.TreeNode
    ''' <summary>
    ''' Starts empty so CreateExtendedXPath can trim a parent's path without a null check; an empty
    ''' path makes the child's step the whole path.
    ''' </summary>
    Private mExtendedXPath As String = ""


#End Region

#Region "Enumerations"
    ''' <summary>
    ''' Field data types. The d-prefixed and plain members share the values 1 to 8, so either
    ''' spelling compares equal; dUserDefined has no plain alias and marks a named complex type.
    ''' </summary>
    Public Enum DataTypeEnum
        dBoolean = 1
        dDate = 2
        dDecimal = 3
        dDouble = 4
        dInteger = 5
        dLong = 6
        dString = 7
        dUserDefined = 8
        [Boolean] = dBoolean
        [Date] = dDate
        [Decimal] = dDecimal
        [Double] = dDouble
        [Integer] = dInteger
        [Long] = dLong
        [String] = dString
    End Enum

    ''' <summary>
    ''' Whether a field is an element (0) or an attribute (1); the plain names are aliases of the
    ''' d-prefixed ones.
    ''' </summary>
    Public Enum SchemaTypeEnum
        dElement = 0
        dAttribute = 1
        Element = dElement
        Attribute = dAttribute
    End Enum

#End Region

#Region "Property Procedures"

    Public Property DataType() As DataTypeEnum
        Get
            Return mDataType
        End Get
        Set(ByVal value As DataTypeEnum)
            mDataType = value
        End Set
    End Property

    Public Property SchemaType() As SchemaTypeEnum
        Get
            Return mSchemaType
        End Get
        Set(ByVal value As SchemaTypeEnum)
            mSchemaType = value
        End Set
    End Property

    Public Property UserDataType() As String
        Get
            Return mUserDataType
        End Get
        Set(ByVal value As String)
            mUserDataType = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the same text that DetermineXSDString returns. AddImportsIncludesXSDToCollection loads
    ''' each imported file through DetermineXSDString, so it overwrites this value each time.
    ''' </summary>
    Public Property K2XMLSchema() As String
        Get
            Return mXMLSchema
        End Get
        Set(ByVal Value As String)
            mXMLSchema = Value
        End Set
    End Property

    Public Property K2XMLMetaData() As String
        Get
            Return mXMLMetaData
        End Get
        Set(ByVal Value As String)
            mXMLMetaData = Value
        End Set
    End Property

    Public Property ComplexType() As Boolean
        Get
            Return mComplexType
        End Get
        Set(ByVal value As Boolean)
            mComplexType = value
        End Set
    End Property

    Public Property Node() As System.Windows.Forms.TreeNode
        Get
            Return mNode
        End Get
        Set(ByVal value As System.Windows.Forms.TreeNode)
            mNode = value
        End Set
    End Property

    Public Property ExtendedXPath() As String
        Get
            Return mExtendedXPath
        End Get
        Set(ByVal value As String)
            mExtendedXPath = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Scratch reference shared by BuildXSDSchema and BuildNode. Each loop reassigns it, including
    ''' inside the recursive BuildNode calls, so it always holds whichever tag was read last.
    ''' </summary>
    Private oXMLObject As XMLObject
    ''' <summary>
    ''' Tree most recently loaded by the TreeView form of LoadXSDTree.
    ''' </summary>
    Private oTreeView As System.Windows.Forms.TreeView
    ''' <summary>
    ''' Schema text of the current load. GetComplexType re-parses it to find named complex types,
    ''' and the node form of LoadXSDTree swaps it for a fragment while that runs.
    ''' </summary>
    Private XSDString As String
    ''' <summary>
    ''' Everything before the first "&lt;xs:element" of the loaded schema, including the opening
    ''' xs:schema tag. BuildXSDSchema reuses it as its header when it is not empty.
    ''' </summary>
    Private strSchemaHeader As String = ""
    ''' <summary>
    ''' NameSpacePrefix entries, each a URI and prefix pair, collected from the sample XML.
    ''' CheckFieldName reads them to prefix node names.
    ''' </summary>
    Private oNameSpaceHolder As New ArrayList
    ''' <summary>
    ''' Sample document loaded by the file form of CreateXSDString. ReadXSDElement searches it so it
    ''' can infer schemas for ref elements.
    ''' </summary>
    Private oMainXMLDoc As New XmlDocument
    ''' <summary>
    ''' Texts of imported and included schemas, kept in load order. GetComplexType searches them
    ''' after XSDString, and the same text is never added twice.
    ''' </summary>
    Private IncludesCollection As New ArrayList

#Region "Functions Methods"

    ''' <summary>
    ''' Returns a schema for XML text or a file and stores it in K2XMLSchema. When a schema had to
    ''' be inferred, the source XML goes into K2XMLMetaData. Non-blank strXML takes precedence over
    ''' strFileName.
    ''' </summary>
    Public Function DetermineXSDString(ByVal strFileName As String, Optional ByVal strXML As String = "") As String
        Dim strDocElementText As String = ""
        Dim strXSDString As String = ""
        Dim xdocTemp As New XmlDocument

        ' Non-blank text is parsed, otherwise the file is loaded. A parse or load error propagates
        ' before either property is cleared, so both keep their previous values.
        If strXML.Trim.Length > 0 Then
            xdocTemp.LoadXml(strXML)
        Else
            xdocTemp.Load(strFileName)
        End If

        Me.K2XMLSchema = ""
        Me.K2XMLMetaData = ""

        ' Keeps the prolog in front of the root tag. InStr finds the root name (1-based), and
        ' subtracting 2 also drops its "<". For "<?xml version="1.0"?><Order>", the declaration is
        ' 21 characters long, "Order" starts at 23, and Left takes 21, which is the declaration
        ' alone.
        strDocElementText = Left(xdocTemp.InnerXml, InStr(xdocTemp.InnerXml, xdocTemp.DocumentElement.Name) - 2)

        ' A root named xs:schema or xsd:schema, in any letter case, counts as an XSD and is kept
        ' verbatim; a root with any other prefix is treated as sample XML.
        If xdocTemp.DocumentElement.Name.ToUpper = "XS:SCHEMA" Or xdocTemp.DocumentElement.Name.ToUpper = "XSD:SCHEMA" Then
            Me.K2XMLSchema = xdocTemp.InnerXml
            Me.K2XMLMetaData = ""
        Else
            ' XmlSchema.Write puts this declaration at the start of text written to a
            ' StringWriter; only its length, 39 characters, is used.
            Dim strXMLDecl As String = "<?xml version=""1.0"" encoding=""utf-16""?>"
            Dim strNewSchema As String = ""

            ' Need to read string or File
            If strXML.Trim.Length > 0 Then
                ' Inference runs on the same input the document came from. For a file this also
                ' reloads oMainXMLDoc and resets oNameSpaceHolder.
                strNewSchema = CreateXSDString("", strXML)
            Else
                strNewSchema = CreateXSDString(strFileName)
            End If

            ' Drops the first 39 characters of the inferred text, which are its utf-16
            ' declaration, and puts the source prolog in front, so the schema carries the input's
            ' own declaration.
            Me.K2XMLSchema = strDocElementText.Trim & Right(strNewSchema, (strNewSchema.Trim.Length - strXMLDecl.Trim.Length)).Trim
            Me.K2XMLMetaData = xdocTemp.InnerXml
        End If
        xdocTemp = Nothing
        ' Returns the same text that K2XMLSchema now holds.
        Return mXMLSchema
    End Function

    ''' <summary>
    ''' Writes XSD for a tree whose nodes carry XMLObject tags. Root nodes are sorted into elements
    ''' and attributes in tree order. Each element with descendants is written as an open element
    ''' whose body comes from BuildNode at indent 2, and each leaf becomes a single typed element.
    ''' The method returns Nothing as soon as a root node's tag is Nothing.
    ''' </summary>
    Public Function BuildXSDSchema(ByVal oDataTree As System.Windows.Forms.TreeView) As String

        Dim strUserDataType As String
        Dim i As Integer
        Dim j As Integer
        Dim oNode As System.Windows.Forms.TreeNode
        Dim sbXSDString As New System.Text.StringBuilder
        Dim DataTypeEnum As DataTypeEnum

        Dim oAtrributeCollection As New Collection
        Dim oElementCollection As New Collection

        ' A header captured by LoadXSDTree keeps the loaded schema's namespaces and whatever
        ' preceded its first element. Without one, a default xs:schema with qualified forms is
        ' used.
        If Me.strSchemaHeader.Trim.Length > 0 Then
            sbXSDString.Append(Me.strSchemaHeader.Trim & vbNewLine)
        Else
            sbXSDString.Append("<xs:schema id=""XMLField"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:msdata=""urn:schemas-microsoft-com:xml-msdata"" attributeFormDefault=""qualified"" elementFormDefault=""qualified"">" & vbNewLine)
        End If

        For Each oNode In oDataTree.Nodes
            ' A tag of another type makes CType throw; a Nothing tag ends the method below and
            ' returns Nothing.
            oXMLObject = CType(oNode.Tag, XMLObject)
            If Not oXMLObject Is Nothing Then
                DataTypeEnum = oXMLObject.DataType
                strUserDataType = oXMLObject.UserDataType
                ' Node is set here because the writing loops below read each field name through
                ' it.
                oXMLObject.Node = oNode
            Else
                Exit Function
            End If

            ' GetNodeCount(True) counts all descendants, so a node whose only children are
            ' attributes also becomes complex, and BuildNode gives it a complexType of attributes.
            If oNode.GetNodeCount(True) > 0 Then
                oXMLObject.ComplexType = True
            Else
                oXMLObject.ComplexType = False
            End If

            If oXMLObject.SchemaType = SchemaTypeEnum.dAttribute Then
                oAtrributeCollection.Add(oXMLObject)
            Else
                oElementCollection.Add(oXMLObject)
            End If

        Next

        ' Top-level elements are written directly under xs:schema, and
        ' root-level attributes follow as global attribute declarations. When there are only
        ' attributes, they are wrapped in a complexType instead.
        If oElementCollection.Count > 0 Then
            For j = 1 To oElementCollection.Count
                oXMLObject = CType(oElementCollection(j), XMLObject)
                DataTypeEnum = oXMLObject.DataType
                If Not oXMLObject Is Nothing Then
                    If oXMLObject.ComplexType = False Then
                        sbXSDString.Append(Space(1))
                        ' The element name is the node's text, which may include a prefix added by
                        ' CheckFieldName. The type is xs: followed by GetDataString, which writes
                        ' dUserDefined as string.
                        sbXSDString.Append("<xs:element name=""" & oXMLObject.Node.Text & """ type=""xs:" & GetDataString((DataTypeEnum), strUserDataType) & """/>" & vbNewLine)
                    Else
                        sbXSDString.Append(Space(1))
                        sbXSDString.Append("<xs:element name=""" & oXMLObject.Node.Text & """>" & vbNewLine)
                        ' BuildNode receives indent 2 and returns the complexType for this
                        ' element's children.
                        sbXSDString.Append(BuildNode(oXMLObject.Node, 2))
                        sbXSDString.Append(Space(1))
                        sbXSDString.Append("</xs:element>" & vbNewLine)
                    End If
                End If
            Next

            If oAtrributeCollection.Count > 0 Then
                For i = 1 To oAtrributeCollection.Count
                    oXMLObject = CType(oAtrributeCollection(i), XMLObject)
                    If Not oXMLObject Is Nothing Then
                        DataTypeEnum = oXMLObject.DataType
                        strUserDataType = oXMLObject.UserDataType
                        sbXSDString.Append(Space(2))
                        sbXSDString.Append("<xs:attribute name=""" & oXMLObject.Node.Text & """ type=""xs:" & GetDataString((DataTypeEnum), strUserDataType) & """ />" & vbNewLine)
                    End If
                Next
            End If
        ElseIf oAtrributeCollection.Count > 0 Then
            sbXSDString.Append(Space(1))
            sbXSDString.Append("<xs:complexType>" & vbNewLine)
            For i = 1 To oAtrributeCollection.Count
                oXMLObject = CType(oAtrributeCollection(i), XMLObject)
                If Not oXMLObject Is Nothing Then
                    DataTypeEnum = oXMLObject.DataType
                    strUserDataType = oXMLObject.UserDataType
                    sbXSDString.Append(Space(2))
                    sbXSDString.Append("<xs:attribute name=""" & oXMLObject.Node.Text & """ type=""xs:" & GetDataString((DataTypeEnum), strUserDataType) & """ />" & vbNewLine)
                End If
            Next
            sbXSDString.Append(Space(1))
            sbXSDString.Append("</xs:complexType>" & vbNewLine)
        End If


        ' The closing tag is always written, so an empty tree yields the header followed directly
        ' by </xs:schema>.
        sbXSDString.Append("</xs:schema>")
        Return sbXSDString.ToString
    End Function


    ''' <summary>
    ''' Returns the complexType that describes oNode's children, indented from iTabStart. Child
    ''' elements go into an xs:sequence with minOccurs="0"; those with descendants recurse with
    ''' iTabStart + 4. Child attributes follow the sequence inside the same complexType. With only
    ''' attribute children the complexType holds just attributes, and with no children the result is
    ''' empty. For iTabStart 2, complexType lines get 3 spaces, the sequence 4, child elements 5,
    ''' and a nested child's complexType 7.
    ''' </summary>
    Public Function BuildNode(ByVal oNode As System.Windows.Forms.TreeNode, ByVal iTabStart As Integer) As String

        Dim strUserDataType As String
        Dim i As Integer
        Dim j As Integer
        Dim sbXSDString As New System.Text.StringBuilder
        Dim oChildNode As System.Windows.Forms.TreeNode

        Dim DataTypeEnum As DataTypeEnum

        Dim oAtrributeCollection As New Collection
        Dim oElementCollection As New Collection

        For Each oChildNode In oNode.Nodes
            ' A Nothing tag on any child ends the method and returns Nothing, which the caller's
            ' StringBuilder appends as nothing.
            oXMLObject = CType(oChildNode.Tag, XMLObject)
            If Not oXMLObject Is Nothing Then
                DataTypeEnum = oXMLObject.DataType
                strUserDataType = oXMLObject.UserDataType
                oXMLObject.Node = oChildNode
            Else
                Exit Function
            End If

            If oChildNode.GetNodeCount(True) > 0 Then
                oXMLObject.ComplexType = True
            Else
                oXMLObject.ComplexType = False
            End If

            If oXMLObject.SchemaType = SchemaTypeEnum.dAttribute Then
                oAtrributeCollection.Add(oXMLObject)
            Else
                oElementCollection.Add(oXMLObject)
            End If

        Next
        If oElementCollection.Count > 0 Then
            sbXSDString.Append(Space(iTabStart + 1))
            sbXSDString.Append("<xs:complexType>" & vbNewLine)
            sbXSDString.Append(Space(iTabStart + 2))
            sbXSDString.Append("<xs:sequence>" & vbNewLine)
            For j = 1 To oElementCollection.Count
                oXMLObject = CType(oElementCollection(j), XMLObject)
                DataTypeEnum = oXMLObject.DataType
                If Not oXMLObject Is Nothing Then
                    If oXMLObject.ComplexType = False Then
                        sbXSDString.Append(Space(iTabStart + 3))
                        ' Leaf elements inside a sequence are optional through minOccurs="0";
                        ' top-level leaves written by BuildXSDSchema carry no such attribute.
                        sbXSDString.Append("<xs:element name=""" & oXMLObject.Node.Text & """ type=""xs:" & GetDataString((DataTypeEnum), strUserDataType) & """ minOccurs=""0""/>" & vbNewLine)
                    Else
                        sbXSDString.Append(Space(iTabStart + 3))
                        sbXSDString.Append("<xs:element name=""" & oXMLObject.Node.Text & """>" & vbNewLine)
                        sbXSDString.Append(BuildNode(oXMLObject.Node, iTabStart + 4))
                        sbXSDString.Append(Space(iTabStart + 3))
                        sbXSDString.Append("</xs:element>" & vbNewLine)
                    End If
                End If
            Next
            'close the complexType and sequence
            sbXSDString.Append(Space(iTabStart + 2))
            sbXSDString.Append("</xs:sequence>" & vbNewLine)
            ' Attributes must come after the sequence inside a complexType, so they are written
            ' only once the sequence is closed.
            If oAtrributeCollection.Count > 0 Then
                For i = 1 To oAtrributeCollection.Count
                    oXMLObject = CType(oAtrributeCollection(i), XMLObject)
                    If Not oXMLObject Is Nothing Then
                        DataTypeEnum = oXMLObject.DataType
                        strUserDataType = oXMLObject.UserDataType
                        sbXSDString.Append(Space(iTabStart + 2))
                        sbXSDString.Append("<xs:attribute name=""" & oXMLObject.Node.Text & """ type=""xs:" & GetDataString((DataTypeEnum), strUserDataType) & """ />" & vbNewLine)
                    End If
                Next
            End If
            sbXSDString.Append(Space(iTabStart + 1))
            sbXSDString.Append("</xs:complexType>" & vbNewLine)

        Else
            If oAtrributeCollection.Count > 0 Then
                sbXSDString.Append(Space(iTabStart + 1))
                sbXSDString.Append("<xs:complexType>" & vbNewLine)
                For i = 1 To oAtrributeCollection.Count
                    oXMLObject = CType(oAtrributeCollection(i), XMLObject)
                    If Not oXMLObject Is Nothing Then
                        DataTypeEnum = oXMLObject.DataType
                        strUserDataType = oXMLObject.UserDataType
                        sbXSDString.Append(Space(iTabStart + 2))
                        sbXSDString.Append("<xs:attribute name=""" & oXMLObject.Node.Text & """ type=""xs:" & GetDataString((DataTypeEnum), strUserDataType) & """ />" & vbNewLine)
                    End If
                Next
                sbXSDString.Append(Space(iTabStart + 1))
                sbXSDString.Append("</xs:complexType>" & vbNewLine)
            End If
        End If


        Return sbXSDString.ToString

    End Function

    ' Psuedo Recursive Import/Include support section
    ' This method does not impact the BuildXSDSchema method
    ' Current process uses strSchemaHeader containing imports/includes

    Function AddImportsIncludesXSDToCollection(ByVal oSchemaObject As System.Xml.Schema.XmlSchemaObject, ByVal FilePath As String)

        ' Imports and includes are handled the same way. The schemaLocation is cut to its file
        ' name after the last backslash and looked for in the folder of FilePath; if it is not
        ' there, the user may browse for it. Each loaded schema's text is added to
        ' IncludesCollection, and its own imports and includes are followed, still relative to the
        ' first file's folder. A text already in the collection is not followed again. Any
        ' exception is shown in a message box, ends this entry and keeps what was already added.
        Try
            ' The dialog is shown only when the file is missing from RootPath and the user answers
            ' Yes.
            Dim oLoadFileDialog As New System.Windows.Forms.OpenFileDialog
            Dim oIncludeSchemaObject As XmlSchemaObject
            Dim xsdStringReader As System.IO.StringReader
            Dim oXmlSchema As XmlSchema
            Dim NewXSDString As String = "", RootPath As String = "", ImportsFileName As String = ""

            ' Any other schema object in Includes, such as a redefine, matches neither branch and
            ' is ignored.
            If TypeOf oSchemaObject Is XmlSchemaImport Then
                Dim oImportObject As XmlSchemaImport = CType(oSchemaObject, XmlSchemaImport)
                ImportsFileName = ""

                If FilePath.Trim.Length > 0 Then
                    ' RootPath is FilePath up to its last backslash. For "C:\schemas\main.xsd" it
                    ' is "C:\schemas", so a schemaLocation of "..\common\types.xsd" is looked for
                    ' as "C:\schemas\types.xsd". An empty FilePath leaves RootPath empty, and the
                    ' file is looked for as "\types.xsd".
                    RootPath = FilePath.Substring(0, FilePath.LastIndexOf("\"))
                End If

                ' An import without schemaLocation has Nothing here and is skipped.
                If Not oImportObject.SchemaLocation Is Nothing AndAlso oImportObject.SchemaLocation.Trim.Length > 0 Then
                    ' Only backslashes split the location; a location without one is used whole as
                    ' the file name.
                    If InStr(oImportObject.SchemaLocation, "\") > 0 Then
                        ImportsFileName = oImportObject.SchemaLocation.Substring(oImportObject.SchemaLocation.LastIndexOf("\") + 1)
                    Else
                        ImportsFileName = oImportObject.SchemaLocation
                    End If
                End If

                If ImportsFileName = "" Then
                    Exit Function
                End If
                ' Check to see if Imports File Path Exists
                If System.IO.File.Exists(RootPath & "\" & ImportsFileName) = True Then
                    ' Load the new XSD file to string and convert into a schema
                    NewXSDString = DetermineXSDString(RootPath & "\" & ImportsFileName)
                    ' DetermineXSDString also rewrites K2XMLSchema and K2XMLMetaData on this
                    ' object. For a non-schema file it also rewrites oMainXMLDoc and
                    ' oNameSpaceHolder. Because a text already seen ends this branch, files that
                    ' import each other do not loop.
                    If Me.IncludesCollection.Contains(NewXSDString) Then Exit Function
                    Me.IncludesCollection.Add(NewXSDString)
                    xsdStringReader = New System.IO.StringReader(NewXSDString)
                    ' The text is re-parsed only to reach its own imports and includes.
                    oXmlSchema = XmlSchema.Read(xsdStringReader, Nothing)
                    For Each oIncludeSchemaObject In oXmlSchema.Includes
                        AddImportsIncludesXSDToCollection(oIncludeSchemaObject, FilePath)
                    Next oIncludeSchemaObject
                Else
                    ' Answering No skips this file and everything it would have pulled in.
                    Select Case MsgBox("The Import file """ & ImportsFileName & """ has been detected in the selected Schema, would you like to browse to this file?", MsgBoxStyle.YesNo, "K2.net Studio")
                        Case MsgBoxResult.Yes
                            oLoadFileDialog.Filter = "XML, XSD files|*.xml;*.xsd;"
                            If oLoadFileDialog.ShowDialog = System.Windows.Forms.DialogResult.OK And Trim(oLoadFileDialog.FileName) <> "" Then
                                NewXSDString = DetermineXSDString(oLoadFileDialog.FileName)
                                If Me.IncludesCollection.Contains(NewXSDString) Then Exit Function
                                Me.IncludesCollection.Add(NewXSDString)
                                xsdStringReader = New System.IO.StringReader(NewXSDString)
                                oXmlSchema = XmlSchema.Read(xsdStringReader, Nothing)
                                For Each oIncludeSchemaObject In oXmlSchema.Includes
                                    AddImportsIncludesXSDToCollection(oIncludeSchemaObject, FilePath)
                                Next oIncludeSchemaObject
                            End If

                        Case MsgBoxResult.No
                            Exit Function
                    End Select
                End If

            ElseIf TypeOf oSchemaObject Is XmlSchemaInclude Then
                Dim oIncludeObject As XmlSchemaInclude = CType(oSchemaObject, XmlSchemaInclude)
                ImportsFileName = ""

                If FilePath.Trim.Length > 0 Then
                    RootPath = FilePath.Substring(0, FilePath.LastIndexOf("\"))
                End If


                ' Includes are resolved with the same folder and file-name rules as imports.
                If oIncludeObject.SchemaLocation.Trim.Length > 0 Then
                    If InStr(oIncludeObject.SchemaLocation, "\") > 0 Then
                        ImportsFileName = oIncludeObject.SchemaLocation.Substring(oIncludeObject.SchemaLocation.LastIndexOf("\") + 1)
                    Else
                        ImportsFileName = oIncludeObject.SchemaLocation
                    End If
                End If

                If ImportsFileName = "" Then
                    Exit Function
                End If
                ' Check to see if Imports File Path Exists
                If System.IO.File.Exists(RootPath & "\" & ImportsFileName) = True Then
                    ' Load the new XSD file to string and convert into a schema
                    NewXSDString = DetermineXSDString(RootPath & "\" & ImportsFileName)
                    If Me.IncludesCollection.Contains(NewXSDString) Then Exit Function
                    Me.IncludesCollection.Add(NewXSDString)
                    xsdStringReader = New System.IO.StringReader(NewXSDString)
                    oXmlSchema = XmlSchema.Read(xsdStringReader, Nothing)
                    For Each oIncludeSchemaObject In oXmlSchema.Includes
                        AddImportsIncludesXSDToCollection(oIncludeSchemaObject, FilePath)
                    Next oIncludeSchemaObject
                Else
                    Select Case MsgBox("The Import file """ & ImportsFileName & """ has been detected in the selected Schema, would you like to browse to this file?", MsgBoxStyle.YesNo, "K2.net Studio")
                        Case MsgBoxResult.Yes
                            oLoadFileDialog.Filter = "XML, XSD files|*.xml;*.xsd;"
                            If oLoadFileDialog.ShowDialog = System.Windows.Forms.DialogResult.OK And Trim(oLoadFileDialog.FileName) <> "" Then
                                NewXSDString = DetermineXSDString(oLoadFileDialog.FileName)
                                If Me.IncludesCollection.Contains(NewXSDString) Then Exit Function
                                Me.IncludesCollection.Add(NewXSDString)
                                xsdStringReader = New System.IO.StringReader(NewXSDString)
                                oXmlSchema = XmlSchema.Read(xsdStringReader, Nothing)
                                For Each oIncludeSchemaObject In oXmlSchema.Includes
                                    AddImportsIncludesXSDToCollection(oIncludeSchemaObject, FilePath)
                                Next oIncludeSchemaObject
                            End If

                        Case MsgBoxResult.No
                            Exit Function
                    End Select
                End If

            End If

        Catch ex As Exception
            ' After the message, control returns to the caller's loop, which goes on with the next
            ' import or include.
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Function

    ''' <summary>
    ''' Loads without a file path, so imports and includes are not read, and IncludesCollection
    ''' keeps whatever an earlier load left in it. Always returns Nothing.
    ''' </summary>
    Function LoadXSDTree(ByVal lXSDString As String, ByVal lTreeView As System.Windows.Forms.TreeView)
        LoadXSDTree(lXSDString, lTreeView, "")
        Return Nothing
    End Function

    ''' <summary>
    ''' Rebuilds lTreeView from schema text, with one root node per top-level xs:element, each
    ''' filled in by ReadXSDElement. FilePath supplies the folder for imports and includes; when it
    ''' is blank they are not read. The schema is parsed outside the Try, so malformed text raises
    ''' to the caller before the tree is cleared.
    ''' </summary>
    Function LoadXSDTree(ByVal lXSDString As String, ByVal lTreeView As System.Windows.Forms.TreeView, ByVal FilePath As String)
        Dim sbOutput As New System.Text.StringBuilder
        Dim xSchema As XmlSchema
        Dim oElement As XmlSchemaElement
        Dim i As Integer
        Dim oNode As System.Windows.Forms.TreeNode
        Dim xsdStringReader As System.IO.StringReader
        Dim IncludeSchema As String = ""
        Dim oIncludeSchemaObject As XmlSchemaObject
        Dim oXMLObject As XMLObject

        xsdStringReader = New System.IO.StringReader(lXSDString)
        xSchema = XmlSchema.Read(xsdStringReader, Nothing)

        ' Only the "xs" prefix is searched for. A schema written with another prefix, or one with
        ' no such element, leaves the previous header in place.
        If InStr(lXSDString, "<xs:element") > 0 Then
            strSchemaHeader = Left(lXSDString, InStr(lXSDString, "<xs:element") - 1)
        End If
        oTreeView = lTreeView
        oTreeView.Nodes.Clear()

        ' XSDString must hold this schema before the loop, because GetComplexType re-parses it to
        ' resolve named types while nodes are added.
        XSDString = lXSDString

        ' Loop to find include statements. 
        ' Read the imports/includes into the includes collection.
        If FilePath.Trim.Length > 0 Then
            ' Cleared only on a load with a path, so includes from a previous file do not mix into
            ' this file's type lookups.
            Me.IncludesCollection.Clear()
            For Each oIncludeSchemaObject In xSchema.Includes
                AddImportsIncludesXSDToCollection(oIncludeSchemaObject, FilePath)
            Next oIncludeSchemaObject
        End If


        Try
            ' Complex types are reached only through elements that name them; other top-level
            ' items get no node of their own.
            For i = 0 To xSchema.Items.Count - 1

                If TypeOf xSchema.Items(i) Is XmlSchemaElement Then
                    oElement = CType(xSchema.Items(i), XmlSchemaElement)
                    ' CheckFieldName may prefix the name from oNameSpaceHolder; a schema without a
                    ' target namespace takes the prefix of the holder's first entry.
                    oNode = oTreeView.Nodes.Add(CheckFieldName(xSchema.TargetNamespace, oElement.Name))
                    ' Image 0 marks root elements; deeper elements use 1 and 2, and attributes use
                    ' 3.
                    oNode.ImageIndex = 0
                    oXMLObject = New XMLObject
                    oXMLObject.DataType = GetDataEnum(oElement.SchemaTypeName.Name)
                    oXMLObject.SchemaType = SchemaTypeEnum.dElement
                    oXMLObject.ExtendedXPath = CreateExtendedXPath(Nothing, oElement.Name, xSchema.TargetNamespace)
                    oNode.Tag = oXMLObject
                    ' ReadXSDElement never sets its return value, so IncludeSchema stays Nothing
                    ' after the call.
                    IncludeSchema = ReadXSDElement(oElement, oNode, xSchema.TargetNamespace)
                End If

            Next i

        Catch ex As Exception
            ' An error stops the loop, and the nodes already added stay in the tree.
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try

        sbOutput = Nothing
        xsdStringReader = Nothing
        xsdStringReader = Nothing
        xSchema = Nothing

    End Function

    ''' <summary>
    ''' Adds the elements of a fragment schema under an existing node without clearing it. While the
    ''' fragment is read it replaces XSDString and, when the fragment has an xs:element,
    ''' strSchemaHeader, and both are restored afterwards, so later lookups keep the earlier schema.
    ''' </summary>
    Function LoadXSDTree(ByVal lXSDString As String, ByVal oTreeNode As System.Windows.Forms.TreeNode)
        Dim sbOutput As New System.Text.StringBuilder
        Dim xSchema As XmlSchema
        Dim oElement As XmlSchemaElement
        Dim i As Integer
        Dim oNode As System.Windows.Forms.TreeNode
        Dim xsdStringReader As System.IO.StringReader
        Dim IncludeSchema As String = ""
        Dim oXMLObject As XMLObject

        xsdStringReader = New System.IO.StringReader(lXSDString)
        ' Parsing happens before the state is saved, so a bad fragment raises to the caller with
        ' XSDString and strSchemaHeader unchanged.
        xSchema = XmlSchema.Read(xsdStringReader, Nothing)

        Dim strSavedHeader As String = strSchemaHeader
        Dim strSavedXSDString As String = XSDString
        If InStr(lXSDString, "<xs:element") > 0 Then
            strSchemaHeader = Left(lXSDString, InStr(lXSDString, "<xs:element") - 1)
        End If
        XSDString = lXSDString

        Try
            For i = 0 To xSchema.Items.Count - 1
                If TypeOf xSchema.Items(i) Is XmlSchemaElement Then
                    oElement = CType(xSchema.Items(i), XmlSchemaElement)
                    ' New nodes are appended under oTreeNode beside the nodes it already holds,
                    ' named with the fragment's target namespace.
                    oNode = oTreeNode.Nodes.Add(CheckFieldName(xSchema.TargetNamespace, oElement.Name))
                    Try
                        ' Elements with an inline type get image 1; those with a named or built-in
                        ' type get image 2.
                        If IsNothing(oElement.SchemaType) Then
                            oNode.ImageIndex = 2
                        Else
                            oNode.ImageIndex = 1
                        End If
                    Catch ex As Exception
                        oNode.ImageIndex = 2
                    End Try
                    oXMLObject = New XMLObject
                    oXMLObject.DataType = GetDataEnum(oElement.SchemaTypeName.Name)
                    oXMLObject.SchemaType = SchemaTypeEnum.dElement
                    ' Paths extend oTreeNode's own path, so fragment elements are addressed
                    ' beneath the element that referenced them.
                    oXMLObject.ExtendedXPath = CreateExtendedXPath(oTreeNode, oElement.Name, xSchema.TargetNamespace)
                    oNode.Tag = oXMLObject
                    IncludeSchema = ReadXSDElement(oElement, oNode, xSchema.TargetNamespace)
                End If
            Next i

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
        strSchemaHeader = strSavedHeader
        XSDString = strSavedXSDString
        sbOutput = Nothing
        xsdStringReader = Nothing
        xsdStringReader = Nothing
        xSchema = Nothing
    End Function


    ''' <summary>
    ''' Adds tree nodes for the members of oElement under oTreeNode. oElement is either a named
    ''' XmlSchemaComplexType found by GetComplexType or an XmlSchemaElement. An element with an
    ''' inline complex type has its sequence, choice, simple-content or attribute members read; an
    ''' element naming a complex type is resolved through GetComplexType; built-in leaves get image
    ''' 2. Child elements recurse, and RootNameSpaceURI is passed down unchanged for names and
    ''' paths. The String result is never assigned, so every caller receives Nothing.
    ''' </summary>
    Public Function ReadXSDElement(ByVal oElement As Object, ByVal oTreeNode As System.Windows.Forms.TreeNode, ByVal RootNameSpaceURI As String) As String

        Dim oXSDSchemaType As XmlSchemaObject
        Dim oSchemaComplexType As XmlSchemaComplexType
        Dim oComplexNode As System.Windows.Forms.TreeNode
        Dim oTreeViewChildNode As System.Windows.Forms.TreeNode
        Dim oOtherFileNode As System.Windows.Forms.TreeNode
        Dim xMLObjectChildNode As SourceCode.K2Utilities.XMLObject

        Dim x As Integer
        Dim oComplexContentElement As XmlSchemaComplexContent
        Dim oXSDSimpleContent As XmlSchemaSimpleContent
        Dim oComplexContentExtension As XmlSchemaComplexContentExtension
        Dim oSimpleContentExtension As XmlSchemaSimpleContentExtension
        Dim oAttribute As XmlSchemaAttribute
        Dim oXMLAttribute As XMLObject
        Dim strImportNodeName As String

        Dim oXSDSequence As XmlSchemaSequence
        Dim oXSDSchemaObject As XmlSchemaObject
        Dim oXSDSchemaElement As XmlSchemaElement
        Dim oSimpleSequenceObject As XmlSchemaSequence
        Dim SimpleSequenceObject As XmlSchemaObject
        Dim oSimpleSequenceChoice As XmlSchemaChoice
        Dim oSimpleSequenceElement As XmlSchemaElement
        Dim oSimpleTypeSchemaAttribute As XmlSchemaAttribute
        Dim oXMLSimpleAttribute As XMLObject
        Dim strSimpleAttributeNodeName As String
        Dim oOtherFileNode2 As System.Windows.Forms.TreeNode

        ' Complex type branch: GetComplexType reaches it with the node of the element that named
        ' the type.
        If TypeOf oElement Is XmlSchemaComplexType Then
            oSchemaComplexType = CType(oElement, XmlSchemaComplexType)

            Try
                ' With no particle and complexContent, only the attributes of the extension are
                ' read. The base type's content is not followed, and a
                ' restriction fails the cast and goes to the message box.
                If oSchemaComplexType.Particle Is Nothing Then

                    If TypeOf oSchemaComplexType.ContentModel Is XmlSchemaComplexContent Then
                        oComplexContentElement = CType(oSchemaComplexType.ContentModel, XmlSchemaComplexContent)
                        oComplexContentExtension = CType(oComplexContentElement.Content, XmlSchemaComplexContentExtension)

                        If oComplexContentExtension.Attributes.Count > 0 Then
                            For Each oAttribute In oComplexContentExtension.Attributes
                                oXMLAttribute = New XMLObject
                                ' Named attributes use their own name and references use the local
                                ' part of RefName; attribute nodes are never passed through
                                ' CheckFieldName, so they carry no prefix.
                                If Not IsNothing(oAttribute.Name) Then
                                    oOtherFileNode = oTreeNode.Nodes.Add(oAttribute.Name)
                                    oOtherFileNode.ImageIndex = 3
                                    oXMLAttribute.DataType = GetDataEnum(oAttribute.SchemaTypeName.Name)
                                    oXMLAttribute.SchemaType = SchemaTypeEnum.dAttribute
                                    oXMLAttribute.UserDataType = ""
                                    oXMLAttribute.ExtendedXPath = CreateExtendedXPath(oTreeNode, oAttribute.Name, RootNameSpaceURI)
                                    oOtherFileNode.Tag = oXMLAttribute
                                Else
                                    If Not oAttribute.RefName Is Nothing Then
                                        strImportNodeName = oAttribute.RefName.Name
                                        oOtherFileNode = oTreeNode.Nodes.Add(strImportNodeName)
                                        oOtherFileNode.ImageIndex = 3
                                        oXMLAttribute.DataType = GetDataEnum(oAttribute.SchemaTypeName.Name)
                                        oXMLAttribute.SchemaType = SchemaTypeEnum.dAttribute
                                        oXMLAttribute.UserDataType = ""
                                        oXMLAttribute.ExtendedXPath = CreateExtendedXPath(oTreeNode, oAttribute.RefName.Name, RootNameSpaceURI)
                                        oOtherFileNode.Tag = oXMLAttribute
                                    End If
                                End If
                            Next
                        End If
                        ' Leaving here skips the loop over the type's own Attributes further down.
                        Exit Function
                    End If
                Else
                    ' A particle that is not a sequence, such as a choice or all, fails this cast.
                    ' The catch reports it, and the type's attributes are not read.
                    oXSDSequence = CType(oSchemaComplexType.Particle, XmlSchemaSequence)
                    For x = 0 To oXSDSequence.Items.Count - 1
                        xMLObjectChildNode = New XMLObject

                        ' Only element items become nodes; nested choices, groups and wildcards
                        ' are passed over here.
                        If TypeOf oXSDSequence.Items(x) Is XmlSchemaElement Then
                            oXSDSchemaElement = CType(oXSDSequence.Items(x), XmlSchemaElement)
                            oComplexNode = oTreeNode.Nodes.Add(CheckFieldName(RootNameSpaceURI, oXSDSchemaElement.Name))

                            ' A type name outside GetDataEnum's built-in list marks the child as
                            ' user defined. Its members come from GetComplexType, which searches
                            ' XSDString and then IncludesCollection.
                            If GetDataEnum(oXSDSchemaElement.SchemaTypeName.Name) = DataTypeEnum.dUserDefined Then
                                oComplexNode.ImageIndex = 1
                                xMLObjectChildNode.DataType = DataTypeEnum.dUserDefined
                                xMLObjectChildNode.UserDataType = oXSDSchemaElement.SchemaTypeName.Name.Trim
                                xMLObjectChildNode.SchemaType = SchemaTypeEnum.dElement
                                xMLObjectChildNode.ExtendedXPath = CreateExtendedXPath(oTreeNode, oXSDSchemaElement.Name, RootNameSpaceURI)
                                oComplexNode.Tag = xMLObjectChildNode

                                GetComplexType(xMLObjectChildNode.UserDataType, oComplexNode, RootNameSpaceURI)

                            Else
                                oComplexNode.ImageIndex = 2
                                xMLObjectChildNode.DataType = GetDataEnum(oXSDSchemaElement.SchemaTypeName.Name)
                                xMLObjectChildNode.SchemaType = SchemaTypeEnum.dElement
                                xMLObjectChildNode.UserDataType = ""
                                xMLObjectChildNode.ExtendedXPath = CreateExtendedXPath(oTreeNode, oXSDSchemaElement.Name, RootNameSpaceURI)
                                oComplexNode.Tag = xMLObjectChildNode
                                ' Recursing on the element reads any inline complex type; an
                                ' element with a built-in named type simply gets image 2 again.
                                ReadXSDElement(oXSDSchemaElement, oComplexNode, RootNameSpaceURI)
                            End If
                        End If
                    Next
                End If

                ' The type's own attributes follow its elements.
                For Each oXSDSchemaType In oSchemaComplexType.Attributes
                    oXMLAttribute = New XMLObject
                    oAttribute = CType(oXSDSchemaType, XmlSchemaAttribute)
                    If Not IsNothing(oAttribute.Name) Then
                        strImportNodeName = oAttribute.Name
                    Else
                        strImportNodeName = oAttribute.RefName.Name
                    End If
                    oOtherFileNode = oTreeNode.Nodes.Add(strImportNodeName)
                    oOtherFileNode.ImageIndex = 3
                    oXMLAttribute.DataType = GetDataEnum(oAttribute.SchemaTypeName.Name)
                    oXMLAttribute.SchemaType = SchemaTypeEnum.dAttribute
                    oXMLAttribute.UserDataType = ""
                    oXMLAttribute.ExtendedXPath = CreateExtendedXPath(oTreeNode, strImportNodeName, RootNameSpaceURI)
                    oOtherFileNode.Tag = oXMLAttribute
                Next

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
            End Try

        ElseIf TypeOf oElement Is XmlSchemaElement Then

            ' Element branch: an inline complexType is examined by its particle first and then by
            ' its content model.
            If TypeOf oElement.SchemaType Is XmlSchemaComplexType Then
                oSchemaComplexType = CType(oElement.SchemaType, XmlSchemaComplexType)
                If TypeOf oSchemaComplexType.Particle Is XmlSchemaSequence Then
                    Try
                        oSimpleSequenceObject = CType(oSchemaComplexType.Particle, XmlSchemaSequence)

                        ' An empty sequence gives the node the leaf image even though its type is
                        ' complex.
                        If oSimpleSequenceObject.Items.Count = 0 Then
                            oTreeNode.ImageIndex = 2
                        End If

                        For Each oXSDSchemaObject In oSimpleSequenceObject.Items
                            xMLObjectChildNode = New XMLObject
                            If TypeOf oXSDSchemaObject Is XmlSchemaElement Then
                                oSimpleSequenceElement = CType(oXSDSchemaObject, XmlSchemaElement)

                                If Not IsNothing(oSimpleSequenceElement.Name) Then
                                    If oSimpleSequenceElement.Name.Trim.Length > 0 Then
                                        ' Named children of an inline sequence all get image 1,
                                        ' whether or not they turn out to have members.
                                        oTreeViewChildNode = oTreeNode.Nodes.Add(CheckFieldName(RootNameSpaceURI, oSimpleSequenceElement.Name))
                                        oTreeViewChildNode.ImageIndex = 1
                                        If GetDataEnum(oSimpleSequenceElement.SchemaTypeName.Name) = DataTypeEnum.dUserDefined Then
                                            xMLObjectChildNode.DataType = DataTypeEnum.dUserDefined
                                            xMLObjectChildNode.UserDataType = oSimpleSequenceElement.SchemaTypeName.Name.Trim
                                            xMLObjectChildNode.SchemaType = SchemaTypeEnum.dElement
                                            xMLObjectChildNode.ExtendedXPath = CreateExtendedXPath(oTreeNode, oSimpleSequenceElement.Name, RootNameSpaceURI)
                                            oTreeViewChildNode.Tag = xMLObjectChildNode
                                            GetComplexType(xMLObjectChildNode.UserDataType, oTreeViewChildNode, RootNameSpaceURI)
                                        Else

                                            xMLObjectChildNode.DataType = GetDataEnum(oSimpleSequenceElement.SchemaTypeName.Name)
                                            xMLObjectChildNode.UserDataType = ""
                                            xMLObjectChildNode.SchemaType = SchemaTypeEnum.dElement
                                            xMLObjectChildNode.ExtendedXPath = CreateExtendedXPath(oTreeNode, oSimpleSequenceElement.Name, RootNameSpaceURI)
                                            oTreeViewChildNode.Tag = xMLObjectChildNode

                                            ReadXSDElement(oSimpleSequenceElement, oTreeViewChildNode, RootNameSpaceURI)
                                        End If
                                    End If
                                Else
                                    ' An unnamed element is a reference. It is followed only when
                                    ' the element carries its own namespace declarations and a
                                    ' RefName.
                                    If oSimpleSequenceElement.Namespaces.Count > 0 Then

                                        If Not oSimpleSequenceElement.RefName Is Nothing Then
                                            strImportNodeName = CheckFieldName(oSimpleSequenceElement.RefName.Namespace, oSimpleSequenceElement.RefName.Name)
                                            ' The referenced element is found by the XPath
                                            ' "//prefix:name" in oMainXMLDoc, the sample kept by
                                            ' the file form of CreateXSDString. A schema is
                                            ' inferred from that sample node alone and added
                                            ' beneath oTreeNode. While this runs, the node form of
                                            ' LoadXSDTree swaps XSDString, so named types inside
                                            ' the fragment resolve against the fragment.
                                            LoadXSDTree(CreateXSDString("", XMLFieldMod.GetXMLNode(oMainXMLDoc.InnerXml, "//" & strImportNodeName).OuterXml), oTreeNode)
                                        End If
                                    End If
                                End If
                            ElseIf TypeOf oXSDSchemaObject Is XmlSchemaChoice Then

                                ' Elements inside a choice within the sequence are read exactly
                                ' like sequence elements; other choice items are passed over.
                                oSimpleSequenceChoice = CType(oXSDSchemaObject, XmlSchemaChoice)

                                For Each SimpleSequenceObject In oSimpleSequenceChoice.Items
                                    xMLObjectChildNode = New XMLObject
                                    If TypeOf SimpleSequenceObject Is XmlSchemaElement Then
                                        oSimpleSequenceElement = CType(SimpleSequenceObject, XmlSchemaElement)

                                        If Not IsNothing(oSimpleSequenceElement.Name) Then
                                            If oSimpleSequenceElement.Name.Trim.Length > 0 Then
                                                oTreeViewChildNode = oTreeNode.Nodes.Add(CheckFieldName(RootNameSpaceURI, oSimpleSequenceElement.Name))
                                                oTreeViewChildNode.ImageIndex = 1
                                                If GetDataEnum(oSimpleSequenceElement.SchemaTypeName.Name) = DataTypeEnum.dUserDefined Then
                                                    xMLObjectChildNode.DataType = DataTypeEnum.dUserDefined
                                                    xMLObjectChildNode.UserDataType = oSimpleSequenceElement.SchemaTypeName.Name.Trim
                                                    xMLObjectChildNode.SchemaType = SchemaTypeEnum.dElement
                                                    xMLObjectChildNode.ExtendedXPath = CreateExtendedXPath(oTreeNode, oSimpleSequenceElement.Name, RootNameSpaceURI)
                                                    oTreeViewChildNode.Tag = xMLObjectChildNode
                                                    GetComplexType(xMLObjectChildNode.UserDataType, oTreeViewChildNode, RootNameSpaceURI)
                                                Else

                                                    xMLObjectChildNode.DataType = GetDataEnum(oSimpleSequenceElement.SchemaTypeName.Name)
                                                    xMLObjectChildNode.UserDataType = ""
                                                    xMLObjectChildNode.SchemaType = SchemaTypeEnum.dElement
                                                    xMLObjectChildNode.ExtendedXPath = CreateExtendedXPath(oTreeNode, oSimpleSequenceElement.Name, RootNameSpaceURI)
                                                    oTreeViewChildNode.Tag = xMLObjectChildNode

                                                    ReadXSDElement(oSimpleSequenceElement, oTreeViewChildNode, RootNameSpaceURI)
                                                End If
                                            End If
                                        Else
                                            If oSimpleSequenceElement.Namespaces.Count > 0 Then

                                                If Not oSimpleSequenceElement.RefName Is Nothing Then
                                                    strSimpleAttributeNodeName = CheckFieldName(oSimpleSequenceElement.RefName.Namespace, oSimpleSequenceElement.RefName.Name)
                                                    LoadXSDTree(CreateXSDString("", XMLFieldMod.GetXMLNode(oMainXMLDoc.InnerXml, "//" & strSimpleAttributeNodeName).OuterXml), oTreeNode)
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        Next

                        Try
                            ' Attributes of the inline type follow its elements inside their own
                            ' Try, so an attribute error leaves the element nodes in place.
                            For Each oXSDSchemaType In oSchemaComplexType.Attributes
                                oXMLSimpleAttribute = New XMLObject
                                oSimpleTypeSchemaAttribute = CType(oXSDSchemaType, XmlSchemaAttribute)
                                If Not IsNothing(oSimpleTypeSchemaAttribute.Name) Then
                                    oOtherFileNode2 = oTreeNode.Nodes.Add(oSimpleTypeSchemaAttribute.Name)
                                    oOtherFileNode2.ImageIndex = 3
                                    oXMLSimpleAttribute.DataType = GetDataEnum(oSimpleTypeSchemaAttribute.SchemaTypeName.Name)
                                    oXMLSimpleAttribute.SchemaType = SchemaTypeEnum.dAttribute
                                    oXMLSimpleAttribute.UserDataType = ""
                                    oXMLSimpleAttribute.ExtendedXPath = CreateExtendedXPath(oTreeNode, oSimpleTypeSchemaAttribute.Name, RootNameSpaceURI)
                                    oOtherFileNode2.Tag = oXMLSimpleAttribute
                                Else
                                    If Not oSimpleTypeSchemaAttribute.RefName Is Nothing Then
                                        strSimpleAttributeNodeName = oSimpleTypeSchemaAttribute.RefName.Name
                                        oOtherFileNode2 = oTreeNode.Nodes.Add(strSimpleAttributeNodeName)
                                        oOtherFileNode2.ImageIndex = 3
                                        oXMLSimpleAttribute.DataType = GetDataEnum(oSimpleTypeSchemaAttribute.SchemaTypeName.Name)
                                        oXMLSimpleAttribute.SchemaType = SchemaTypeEnum.dAttribute
                                        oXMLSimpleAttribute.UserDataType = ""
                                        oXMLSimpleAttribute.ExtendedXPath = CreateExtendedXPath(oTreeNode, strSimpleAttributeNodeName, RootNameSpaceURI)
                                        oOtherFileNode2.Tag = oXMLSimpleAttribute
                                    End If
                                End If
                            Next

                        Catch ex As Exception
                            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
                        End Try

                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
                    End Try

                ElseIf TypeOf oSchemaComplexType.ContentModel Is XmlSchemaSimpleContent Then
                    Try
                        ' Simple content: the element's own text value gets no node. Only the
                        ' attributes of an extension are added, and a restriction fails the cast
                        ' and lands in the catch.
                        oXSDSimpleContent = CType(oSchemaComplexType.ContentModel, XmlSchemaSimpleContent)
                        oSimpleContentExtension = CType(oXSDSimpleContent.Content, XmlSchemaSimpleContentExtension)

                        If oSimpleContentExtension.Attributes.Count > 0 Then
                            For Each oSimpleTypeSchemaAttribute In oSimpleContentExtension.Attributes
                                oXMLSimpleAttribute = New XMLObject
                                If Not IsNothing(oSimpleTypeSchemaAttribute.Name) Then
                                    oOtherFileNode = oTreeNode.Nodes.Add(oSimpleTypeSchemaAttribute.Name)
                                    oOtherFileNode.ImageIndex = 3
                                    oXMLSimpleAttribute.DataType = GetDataEnum(oSimpleTypeSchemaAttribute.SchemaTypeName.Name)
                                    oXMLSimpleAttribute.SchemaType = SchemaTypeEnum.dAttribute
                                    oXMLSimpleAttribute.UserDataType = ""
                                    oXMLSimpleAttribute.ExtendedXPath = CreateExtendedXPath(oTreeNode, oSimpleTypeSchemaAttribute.Name, RootNameSpaceURI)
                                    oOtherFileNode.Tag = oXMLSimpleAttribute
                                Else
                                    If Not oSimpleTypeSchemaAttribute.RefName Is Nothing Then
                                        strImportNodeName = oSimpleTypeSchemaAttribute.RefName.Name
                                        oOtherFileNode = oTreeNode.Nodes.Add(strImportNodeName)
                                        oOtherFileNode.ImageIndex = 3
                                        oXMLSimpleAttribute.DataType = GetDataEnum(oSimpleTypeSchemaAttribute.SchemaTypeName.Name)
                                        oXMLSimpleAttribute.SchemaType = SchemaTypeEnum.dAttribute
                                        oXMLSimpleAttribute.UserDataType = ""
                                        oXMLSimpleAttribute.ExtendedXPath = CreateExtendedXPath(oTreeNode, strImportNodeName, RootNameSpaceURI)
                                        oOtherFileNode.Tag = oXMLSimpleAttribute
                                    End If
                                End If
                            Next
                        End If
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
                    End Try

                ElseIf TypeOf oSchemaComplexType.Particle Is XmlSchemaChoice Then
                    Dim oXSDChoice As XmlSchemaChoice
                    Dim oXSDElement As XmlSchemaElement
                    Dim XSDSchemaObject As XmlSchemaObject
                    Try
                        ' A choice particle: every item is cast to an element, so a nested
                        ' sequence or group raises. The empty catch ends the loop silently and
                        ' keeps the nodes already added.
                        oXSDChoice = CType(oSchemaComplexType.Particle, XmlSchemaChoice)
                        For Each XSDSchemaObject In oXSDChoice.Items
                            xMLObjectChildNode = New XMLObject
                            oXSDElement = CType(XSDSchemaObject, XmlSchemaElement)
                            If oXSDElement.Name.Trim.Length > 0 Then
                                oTreeViewChildNode = oTreeNode.Nodes.Add(CheckFieldName(RootNameSpaceURI, oXSDElement.Name))
                                oTreeViewChildNode.ImageIndex = 1

                                ' User-defined children are not resolved here. The recursive call
                                ' below handles them by replacing this child's tag and calling
                                ' GetComplexType.
                                xMLObjectChildNode.DataType = GetDataEnum(oXSDElement.SchemaTypeName.Name)
                                xMLObjectChildNode.SchemaType = SchemaTypeEnum.dElement

                                xMLObjectChildNode.ExtendedXPath = CreateExtendedXPath(oTreeNode, oXSDElement.Name, RootNameSpaceURI)
                                oTreeViewChildNode.Tag = xMLObjectChildNode

                                ReadXSDElement(oXSDElement, oTreeViewChildNode, RootNameSpaceURI)
                            End If
                        Next

                    Catch ex As Exception
                    End Try
                Else
                    Try
                        ' Any remaining inline type, such as an attribute-only type or one with
                        ' complex content, contributes only its direct attributes.
                        For Each oXSDSchemaType In oSchemaComplexType.Attributes
                            oXMLAttribute = New XMLObject
                            oAttribute = CType(oXSDSchemaType, XmlSchemaAttribute)
                            If Not IsNothing(oAttribute.Name) Then
                                oOtherFileNode = oTreeNode.Nodes.Add(oAttribute.Name)
                                oOtherFileNode.ImageIndex = 3
                                oXMLAttribute.DataType = GetDataEnum(oAttribute.SchemaTypeName.Name)
                                oXMLAttribute.SchemaType = SchemaTypeEnum.dAttribute
                                oXMLAttribute.UserDataType = ""
                                oXMLAttribute.ExtendedXPath = CreateExtendedXPath(oTreeNode, oAttribute.Name, RootNameSpaceURI)
                                oOtherFileNode.Tag = oXMLAttribute
                            Else
                                If Not oAttribute.RefName Is Nothing Then
                                    strImportNodeName = oAttribute.RefName.Name
                                    oOtherFileNode = oTreeNode.Nodes.Add(strImportNodeName)
                                    oOtherFileNode.ImageIndex = 3
                                    oXMLAttribute.DataType = GetDataEnum(oAttribute.SchemaTypeName.Name)
                                    oXMLAttribute.SchemaType = SchemaTypeEnum.dAttribute
                                    oXMLAttribute.UserDataType = ""
                                    oXMLAttribute.ExtendedXPath = CreateExtendedXPath(oTreeNode, strImportNodeName, RootNameSpaceURI)
                                    oOtherFileNode.Tag = oXMLAttribute
                                End If
                            End If
                        Next

                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
                    End Try
                End If
            ElseIf GetDataEnum(oElement.SchemaTypeName.Name) = DataTypeEnum.dUserDefined Then
                ' Element naming a complex type: a new tag replaces whatever the caller put on
                ' oTreeNode, and GetComplexType loads its members.
                xMLObjectChildNode = New XMLObject
                xMLObjectChildNode.DataType = DataTypeEnum.dUserDefined
                xMLObjectChildNode.UserDataType = CType(oElement.SchemaTypeName.Name.trim, String)
                xMLObjectChildNode.SchemaType = SchemaTypeEnum.dElement

                xMLObjectChildNode.ExtendedXPath = CreateExtendedXPath(oTreeNode, CType(oElement.name, String), RootNameSpaceURI)

                oTreeNode.Tag = xMLObjectChildNode
                oTreeNode.ImageIndex = 1
                GetComplexType(xMLObjectChildNode.UserDataType, oTreeNode, RootNameSpaceURI)
            Else
                ' Built-in or missing types mark the node as a leaf.
                oTreeNode.ImageIndex = 2
            End If
        End If

        oTreeViewChildNode = Nothing
        oOtherFileNode = Nothing
        oSchemaComplexType = Nothing
        oXSDSchemaType = Nothing
    End Function
    ''' <summary>
    ''' Finds the top-level complex type named strType and reads its members under oTreeNode through
    ''' ReadXSDElement. XSDString is searched first, then each text in IncludesCollection in load
    ''' order. The first exact, case-sensitive match on the local name wins and jumps to the end, so
    ''' later schemas are not read; with no match nothing is added. For strType "AddressType", only
    ''' a complexType with name="AddressType" is accepted, because callers pass the type name
    ''' without its prefix.
    ''' </summary>
    Function GetComplexType(ByVal strType As String, ByRef oTreeNode As System.Windows.Forms.TreeNode, ByVal RootNameSpaceURI As String)
        Dim sbOutput As New System.Text.StringBuilder
        Dim xSchema As XmlSchema
        Dim oComplexElement As XmlSchemaComplexType
        Dim i As Integer
        Dim strIncludeSchema As String = ""
        Dim xsdStringReader As System.IO.StringReader

        ' Re-parsed on every call, so a type referenced by many elements is parsed once for each
        ' of them.
        xsdStringReader = New System.IO.StringReader(XSDString)
        xSchema = XmlSchema.Read(xsdStringReader, Nothing)

        Try
            For i = 0 To xSchema.Items.Count - 1
                If TypeOf xSchema.Items(i) Is XmlSchemaComplexType Then
                    oComplexElement = CType(xSchema.Items(i), XmlSchemaComplexType)
                    If oComplexElement.Name = strType Then
                        strIncludeSchema += ReadXSDElement(oComplexElement, oTreeNode, RootNameSpaceURI)
                        oTreeNode.ImageIndex = 1
                        ' GoTo leaves the Try and skips both the include search and the cleanup
                        ' lines before the label.
                        GoTo LoadComplexIncludes
                    End If
                Else
                    ' Each item that is not a complex type sets image 2 as it passes; a later
                    ' match sets image 1 again.
                    oTreeNode.ImageIndex = 2
                End If
            Next
        Catch ex As Exception
            ' A failure here still lets the include search run.
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try

        If IncludesCollection.Count > 0 Then
            ' This loop has no Try, so an error parsing an include text propagates to the caller.
            For Each IncludeXSD As String In IncludesCollection

                xsdStringReader = New System.IO.StringReader(IncludeXSD)
                xSchema = XmlSchema.Read(xsdStringReader, Nothing)

                For i = 0 To xSchema.Items.Count - 1
                    If TypeOf xSchema.Items(i) Is XmlSchemaComplexType Then
                        oComplexElement = CType(xSchema.Items(i), XmlSchemaComplexType)
                        If oComplexElement.Name = strType Then
                            strIncludeSchema += ReadXSDElement(oComplexElement, oTreeNode, RootNameSpaceURI)
                            oTreeNode.ImageIndex = 1
                            GoTo LoadComplexIncludes
                        End If
                    Else
                        oTreeNode.ImageIndex = 2
                    End If
                Next
            Next
        End If

        xsdStringReader = Nothing
        xSchema = Nothing
LoadComplexIncludes:
    End Function

    ''' <summary>
    ''' Maps DataTypeEnum to the XSD built-in name that callers write after "xs:". strDataTypeName
    ''' is not read. dUserDefined, like any unknown value, becomes "string", so a user-defined leaf
    ''' is written with type xs:string.
    ''' </summary>
    Public Function GetDataString(ByVal Datatype As DataTypeEnum, ByVal strDataTypeName As String) As String
        Select Case Datatype
            Case DataTypeEnum.dBoolean
                Return "boolean"
            Case DataTypeEnum.dDate
                Return "date"
            Case DataTypeEnum.dDecimal
                Return "decimal"
            Case DataTypeEnum.dDouble
                Return "double"
            Case DataTypeEnum.dInteger
                Return "integer"
            Case DataTypeEnum.dLong
                Return "long"
            Case DataTypeEnum.dString
                Return "string"
            Case DataTypeEnum.dUserDefined
                Return "string"
            Case Else
                Return "string"
        End Select
    End Function

    Private Function GetDataEnum(ByVal strDataType As String) As DataTypeEnum

        ' Matching is case-insensitive. An empty name, as for elements with an inline type, counts
        ' as string. Every other name counts as user defined, which makes callers look for a
        ' complex type of that name.
        Select Case strDataType.ToLower
            Case "boolean"
                Return DataTypeEnum.dBoolean
            ' dateTime and time also map to dDate, which GetDataString writes back as "date".
            Case "date", "datetime", "time"
                Return DataTypeEnum.dDate
            ' float joins double, and GetDataString writes both as "double".
            Case "double", "float"
                Return DataTypeEnum.dDouble
            Case "decimal"
                Return DataTypeEnum.dDecimal
            ' Every listed integer kind becomes dInteger and is written back as "integer"; for
            ' example, "unsignedShort" is lowercased to "unsignedshort" and matches here.
            Case "integer", "unsignedshort", "byte", "int", "short", "unsignedbyte", "unsignedint", "unsignedlong", "nonnegativeinteger", "positiveinteger", "negativeinteger", "nonpositiveinteger"
                Return DataTypeEnum.dInteger
            Case "long"
                Return DataTypeEnum.dLong
            Case "string"
                Return DataTypeEnum.dString
            Case ""
                Return DataTypeEnum.dString
            Case Else
                Return DataTypeEnum.dUserDefined
        End Select

    End Function

#End Region

    ''' <summary>
    ''' Infers a schema from XML text, or from a file when strXMLString is empty. Only the schema of
    ''' the root element's namespace is written, with its declaration; elements of other namespaces
    ''' are inferred again where the tree loads their refs. An empty collection returns Nothing.
    ''' </summary>
    Public Function CreateXSDString(ByVal strFileName As String, Optional ByVal strXMLString As String = "") As String
        ' A non-empty strXMLString is used as is, even if it holds only whitespace, and
        ' strFileName is then ignored.
        If strXMLString.Length > 0 Then
            Dim xMLDoc As New XmlDocument
            Dim sReadNewXSD As System.IO.StringReader
            Dim xTextReader As XmlTextReader
            Dim xsdCollection As XmlSchemaCollection
            Dim xsdInference As Microsoft.XsdInference.Infer
            Dim s As XmlSchema
            Dim strOutput As String
            Dim item As Object

            xMLDoc.LoadXml(strXMLString)
            ' The string form does not clear oNameSpaceHolder, so prefixes gathered here add to
            ' those from earlier calls. The document it parses is local and does not replace
            ' oMainXMLDoc.
            sReadNewXSD = New System.IO.StringReader(AddNameSpacePrefixIntoHolder(xMLDoc))
            xTextReader = New XmlTextReader(sReadNewXSD)
            xsdCollection = New XmlSchemaCollection
            xsdInference = New Microsoft.XsdInference.Infer
            ' The reader gets the document's OuterXml after the prefix walk. InferSchema returns a
            ' collection of schemas, which is filtered below by target namespace.
            xsdCollection = xsdInference.InferSchema(xTextReader)
            For Each s In xsdCollection
                ' A root with no namespace has NamespaceURI "", and VB string comparison treats a
                ' Nothing TargetNamespace as equal to it, so the no-namespace schema is kept.
                If s.TargetNamespace <> xMLDoc.DocumentElement.NamespaceURI Then Continue For
                ' DoEvents lets pending window messages run between schemas.
                System.Windows.Forms.Application.DoEvents()
                item = New System.IO.StringWriter
                s.Write(item)
                ' strOutput starts as Nothing. Each kept schema's text, beginning with the utf-16
                ' declaration from the StringWriter, is appended to it.
                strOutput += item.ToString
            Next
            CreateXSDString = strOutput
            xTextReader = Nothing
            xsdCollection = Nothing
            xsdInference = Nothing

        Else
            ' The file form clears the holder first, so the prefixes come only from this file.
            oNameSpaceHolder.Clear()

            ' The sample stays in oMainXMLDoc, where ReadXSDElement later finds referenced
            ' elements by XPath.
            oMainXMLDoc.Load(strFileName)

            Dim sReadNewXSD As New System.IO.StringReader(AddNameSpacePrefixIntoHolder(oMainXMLDoc))
            Dim xTextReader As XmlTextReader
            Dim xsdCollection As XmlSchemaCollection
            Dim xsdInference As Microsoft.XsdInference.Infer
            Dim s As XmlSchema
            Dim strOutput As String
            Dim item As Object

            xTextReader = New XmlTextReader(sReadNewXSD)
            xsdCollection = New XmlSchemaCollection
            xsdInference = New Microsoft.XsdInference.Infer
            xsdCollection = xsdInference.InferSchema(xTextReader)
            For Each s In xsdCollection
                If s.TargetNamespace <> oMainXMLDoc.DocumentElement.NamespaceURI Then Continue For
                System.Windows.Forms.Application.DoEvents()
                item = New System.IO.StringWriter
                s.Write(item)
                strOutput += item.ToString
            Next
            CreateXSDString = strOutput
            xTextReader = Nothing
            xsdCollection = Nothing
            xsdInference = Nothing
        End If

    End Function

    ''' <summary>
    ''' Records each namespace URI and prefix pair seen on elements, then returns the document's
    ''' OuterXml for inference. The walk descends only through nodes that have a namespace. In
    ''' &lt;a&gt;&lt;p:b xmlns:p="urn:y"/&gt;&lt;/a&gt; the root has no namespace, so b is never
    ''' visited and nothing is recorded.
    ''' </summary>
    Public Function AddNameSpacePrefixIntoHolder(ByVal oxmlDoc As XmlDocument) As String
        Dim oXMLnode As XmlNode

        For Each oXMLnode In oxmlDoc.ChildNodes

            If oXMLnode.NamespaceURI.Length > 0 Then
                AddNameSpaceHolder(oXMLnode.NamespaceURI, oXMLnode.Prefix)
                If oXMLnode.ChildNodes.Count > 0 Then
                    FindNextNode(oxmlDoc, oXMLnode)
                End If
            End If
        Next

        ' The returned text is the document serialised again, not the original input string.
        Return oxmlDoc.OuterXml
    End Function

    ''' <summary>
    ''' Depth-first part of the same walk: records each namespaced child and descends into it.
    ''' Attributes are not in ChildNodes, so prefixes used only on attributes are not recorded. The
    ''' String result is never set.
    ''' </summary>
    Public Function FindNextNode(ByVal oxmlDoc As XmlDocument, ByVal oNode As XmlNode) As String
        Dim ChildNode As XmlNode

        For Each ChildNode In oNode.ChildNodes
            If ChildNode.NamespaceURI.Length > 0 Then
                AddNameSpaceHolder(ChildNode.NamespaceURI, ChildNode.Prefix)
                If ChildNode.ChildNodes.Count > 0 Then
                    FindNextNode(oxmlDoc, ChildNode)
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Appends a URI and prefix pair unless that exact pair is already held. The same URI with two
    ''' prefixes gives two entries, and CheckFieldName uses whichever was added first.
    ''' </summary>
    Public Sub AddNameSpaceHolder(ByVal NameSpaceURI As String, ByVal Prefix As String)
        Dim blnFound As Boolean = False
        Dim oNameSpaceObj As NameSpacePrefix

        If oNameSpaceHolder.Count > 0 Then
            For Each oNameSpaceObj In oNameSpaceHolder
                If oNameSpaceObj.NameSpaceURI = NameSpaceURI And oNameSpaceObj.Prefix = Prefix Then
                    blnFound = True
                    Exit Sub
                End If
            Next

            If blnFound = False Then
                oNameSpaceObj = New NameSpacePrefix
                oNameSpaceObj.NameSpaceURI = NameSpaceURI
                oNameSpaceObj.Prefix = Prefix
                oNameSpaceHolder.Add(oNameSpaceObj)
            End If
        Else
            oNameSpaceObj = New NameSpacePrefix
            oNameSpaceObj.NameSpaceURI = NameSpaceURI
            oNameSpaceObj.Prefix = Prefix
            oNameSpaceHolder.Add(oNameSpaceObj)
        End If
    End Sub

    ''' <summary>
    ''' Prefixes a node name with the prefix held for its namespace. A non-empty NameSpaceURI uses
    ''' the first holder entry whose trimmed URI matches, and an unmatched URI leaves the name bare.
    ''' An empty or Nothing URI takes the first entry's prefix, whatever that entry's URI is. With
    ''' the holder [(urn:x, ns0)], ("urn:x", "Order") and ("", "Order") both give "ns0:Order", while
    ''' ("urn:y", "Order") gives "Order".
    ''' </summary>
    Function CheckFieldName(ByVal NameSpaceURI As String, ByVal FieldName As String) As String

        If NameSpaceURI Is Nothing Then NameSpaceURI = ""

        If NameSpaceURI.Length > 0 Then
            If oNameSpaceHolder.Count > 0 Then
                Dim xOBJNameSpace As NameSpacePrefix
                For Each xOBJNameSpace In oNameSpaceHolder
                    If xOBJNameSpace.NameSpaceURI.Trim = NameSpaceURI.Trim Then
                        If xOBJNameSpace.Prefix.Length > 0 Then
                            Return xOBJNameSpace.Prefix & ":" & FieldName
                        Else
                            Return FieldName
                        End If
                    End If
                Next
                Return FieldName
            Else
                Return FieldName
            End If
        Else
            If oNameSpaceHolder.Count > 0 Then
                Dim xOBJNameSpace As NameSpacePrefix = oNameSpaceHolder(0)
                ' An empty prefix, as for a default namespace, leaves the name unchanged.
                If Not xOBJNameSpace Is Nothing AndAlso xOBJNameSpace.Prefix.Length > 0 Then
                    Return xOBJNameSpace.Prefix & ":" & FieldName
                Else
                    Return FieldName
                End If
            Else
                Return FieldName
            End If
        End If
    End Function

    Private Function CreateExtendedXPath(ByVal oParentNode As System.Windows.Forms.TreeNode, ByVal NodeName As String, ByVal NameSpaceURI As String) As String
        Dim strExtendedXPathBuilder As Object
        Dim oXMLObject As XMLObject
        Try
            strExtendedXPathBuilder = ""
            ' A Nothing URI becomes empty, so the step tests namespace-uri()='' for nodes without
            ' a namespace.
            If IsNothing(NameSpaceURI) Then NameSpaceURI = ""
            If Not IsNothing(oParentNode) Then
                If Not IsNothing(oParentNode.Tag) Then
                    If TypeOf oParentNode.Tag Is XMLObject Then
                        oXMLObject = CType(oParentNode.Tag, XMLObject)
                        If oXMLObject.ExtendedXPath.Trim.Length > 0 Then
                            strExtendedXPathBuilder = oXMLObject.ExtendedXPath.Trim & "/*[local-name()='" & NodeName & "' and namespace-uri()='" & NameSpaceURI & "']"
                        Else
                            strExtendedXPathBuilder = "/*[local-name()='" & NodeName & "' and namespace-uri()='" & NameSpaceURI & "']"
                        End If
                    End If
                End If
            Else
                strExtendedXPathBuilder = "/*[local-name()='" & NodeName & "' and namespace-uri()='" & NameSpaceURI & "']"
            End If
            Return CType(strExtendedXPathBuilder, String)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try

    End Function

End Class
