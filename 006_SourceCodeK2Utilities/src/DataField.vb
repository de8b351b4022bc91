' DataField describes one field picked from a K2Studio process or activity: its name, data type,
' tree path, kind and target namespace. SelectData.ReadXSDElement builds DataField objects with
' the empty constructor, sets their properties and stores each one in a TreeNode.Tag, using the
' node's backslash-separated FullPath as xPath. The other constructors hand the process or
' activity and the display flags to SelectData.ShowData. When ShowData leaves a field in
' oPDataField, they copy it, turning its raw path into a slash path with StripXPath and
' classifying it with DetermineK2Type. FormatK2Data then turns the kind plus the name or path into
' a K2 expression string. SelectData also builds an XSD for a process's or activity's data fields,
' parses XSD text into TreeNode hierarchies, and escapes or unescapes XML text.
Option Explicit On 
Imports System.Xml.Schema
Imports System.IO
Imports System
''' <summary>
''' Holds one selected field; K2Type decides whether FormatK2Data builds its expression from Name or
''' from xPath.
''' </summary>
Public Class DataField

#Region "Constants"
    ''' <summary>
    ''' These five strings are the tree-path segments that StripXPath drops; DetermineK2Type looks
    ''' for all of them except STRK2DATAVIEW, so that segment plays no part in the kind.
    ''' </summary>
    Private Const STRK2DATAVIEW As String = "K2DataViewer"
    Private Const STRK2DATAFIELD As String = "DataFields"
    Private Const STRK2XMLFIELD As String = "XmlFields"
    Private Const STRACTIVITY As String = "Activity"
    Private Const STRPROCESS As String = "Process"
#End Region

#Region "Variables"
    Private mDataType As String
    Private mXPath As String
    Private mName As String
    Private mK2Type As K2TypeEnum
    Private mHasChildren As Boolean
    ''' <summary>
    ''' Only a cache of the last K2String read; FormatK2Data rebuilds it on every read.
    ''' </summary>
    Private mK2String As String
    Private mTargetNameSpace As String = ""
    ''' <summary>
    ''' Holds whatever ShowData returned; it stays at its default when the empty constructor is
    ''' used.
    ''' </summary>
    Private mDialogResult As System.Windows.Forms.DialogResult
#End Region


#Region "Public Enumerations"
    ''' <summary>
    ''' Unknown = 0 is also the value DetermineK2Type returns when no segment combination matches,
    ''' because a VB function that ends without Return yields its type's default.
    ''' </summary>
    Public Enum K2TypeEnum
        [Unknown] = 0
        ProcessDataField = 1
        ProcessXMLField = 2
        ActivityDataField = 3
        ActivityXMLField = 4
    End Enum
#End Region

#Region "Public Functions"
    ''' <summary>
    ''' Used by SelectData.ReadXSDElement, which fills each property itself, so no path stripping or
    ''' type detection happens here.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Sets only oProcess, so ShowXMLFields and ShowDataFields keep SelectData's defaults of True;
    ''' the XML path, preselected kind and folio flag go on to ShowData unchanged.
    ''' </summary>
    Public Sub New(ByVal oProcess As K2Studio.Process, Optional ByVal strXMLPath As String = "", Optional ByVal DataType As DataField.K2TypeEnum = DataField.K2TypeEnum.Unknown, Optional ByVal ShowFolio As Boolean = False)
        'set valudes
        Dim oSDData As SelectData = New SelectData
        oSDData.oProcess = oProcess
        oSDData.ShowFolio = ShowFolio
        mDialogResult = oSDData.ShowData(strXMLPath, DataType)
        ' If nothing was left in oPDataField, every field keeps its default: Nothing strings,
        ' Unknown kind, False for HasChildren and "" for the namespace.
        If Not IsNothing(oSDData.oPDataField) Then
            mName = oSDData.oPDataField.Name
            mDataType = oSDData.oPDataField.mDataType
            ' Reads the private field mXPath, which for tree-built fields is the raw backslash
            ' FullPath, e.g. "Process\DataFields\Amount" becomes "Amount".
            mXPath = StripXPath(oSDData.oPDataField.mXPath)
            ' Classifies from the raw path, not from mXPath, because stripping removes the
            ' Process/Activity/DataFields/XmlFields segments the check depends on.
            mK2Type = DetermineK2Type(oSDData.oPDataField.mXPath)
            mHasChildren = oSDData.oPDataField.HasChildren
            mTargetNameSpace = oSDData.oPDataField.TargetNameSpace
        End If
    End Sub

    ''' <summary>
    ''' Same as the process constructor, but the caller also chooses whether the XML field and data
    ''' field branches appear.
    ''' </summary>
    Public Sub New(ByVal oProcess As K2Studio.Process, ByVal ShowXMLFields As Boolean, ByVal ShowDataFields As Boolean, Optional ByVal strXMLPath As String = "", Optional ByVal DataType As DataField.K2TypeEnum = DataField.K2TypeEnum.Unknown, Optional ByVal ShowFolio As Boolean = False)
        'set valudes
        Dim oSDData As SelectData = New SelectData
        oSDData.oProcess = oProcess
        oSDData.ShowXMLFields = ShowXMLFields
        oSDData.ShowDataFields = ShowDataFields
        oSDData.ShowFolio = ShowFolio
        mDialogResult = oSDData.ShowData(strXMLPath, DataType)
        If Not IsNothing(oSDData.oPDataField) Then
            mName = oSDData.oPDataField.Name
            mDataType = oSDData.oPDataField.mDataType
            mXPath = StripXPath(oSDData.oPDataField.mXPath)
            mK2Type = DetermineK2Type(oSDData.oPDataField.mXPath)
            mHasChildren = oSDData.oPDataField.HasChildren
            mTargetNameSpace = oSDData.oPDataField.TargetNameSpace
        End If
    End Sub

    ''' <summary>
    ''' Activity counterpart of the first constructor; only oActivity is set, and the Show flags
    ''' keep their defaults of True.
    ''' </summary>
    Public Sub New(ByVal oActivity As K2Studio.Activity, Optional ByVal strXMLPath As String = "", Optional ByVal DataType As DataField.K2TypeEnum = DataField.K2TypeEnum.Unknown, Optional ByVal ShowFolio As Boolean = False)
        'set valudes
        Dim oSDData As SelectData = New SelectData
        oSDData.oActivity = oActivity
        oSDData.ShowFolio = ShowFolio
        mDialogResult = oSDData.ShowData(strXMLPath, DataType)
        If Not IsNothing(oSDData.oPDataField) Then
            mName = oSDData.oPDataField.Name
            mDataType = oSDData.oPDataField.mDataType
            mXPath = StripXPath(oSDData.oPDataField.mXPath)
            mK2Type = DetermineK2Type(oSDData.oPDataField.mXPath)
            mHasChildren = oSDData.oPDataField.HasChildren
            mTargetNameSpace = oSDData.oPDataField.TargetNameSpace
        End If
    End Sub

    ''' <summary>
    ''' Activity counterpart with caller-chosen ShowXMLFields and ShowDataFields.
    ''' </summary>
    Public Sub New(ByVal oActivity As K2Studio.Activity, ByVal ShowXMLFields As Boolean, ByVal ShowDataFields As Boolean, Optional ByVal strXMLPath As String = "", Optional ByVal DataType As DataField.K2TypeEnum = DataField.K2TypeEnum.Unknown, Optional ByVal ShowFolio As Boolean = False)
        'set valudes
        Dim oSDData As SelectData = New SelectData
        oSDData.oActivity = oActivity
        oSDData.ShowXMLFields = ShowXMLFields
        oSDData.ShowDataFields = ShowDataFields
        oSDData.ShowFolio = ShowFolio
        mDialogResult = oSDData.ShowData(strXMLPath, DataType)
        If Not IsNothing(oSDData.oPDataField) Then
            mName = oSDData.oPDataField.Name
            mDataType = oSDData.oPDataField.mDataType
            mXPath = StripXPath(oSDData.oPDataField.mXPath)
            mK2Type = DetermineK2Type(oSDData.oPDataField.mXPath)
            mHasChildren = oSDData.oPDataField.HasChildren
            mTargetNameSpace = oSDData.oPDataField.TargetNameSpace
        End If
    End Sub

#End Region

#Region "Public Properties"
    Public Property DataType() As String
        Get
            Return mDataType
        End Get
        Set(ByVal value As String)
            mDataType = value
        End Set
    End Property

    Public Property xPath() As String
        Get
            Return mXPath
        End Get
        Set(ByVal value As String)
            mXPath = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property

    Public Property K2Type() As K2TypeEnum
        Get
            Return mK2Type
        End Get
        Set(ByVal value As K2TypeEnum)
            mK2Type = value
        End Set
    End Property

    Public Property HasChildren() As Boolean
        Get
            Return mHasChildren
        End Get
        Set(ByVal value As Boolean)
            mHasChildren = value
        End Set
    End Property

    ''' <summary>
    ''' Calls FormatK2Data on each read, so it always matches the current K2Type, Name and xPath.
    ''' </summary>
    Public ReadOnly Property K2String() As String
        Get
            mK2String = FormatK2Data()
            Return mK2String
        End Get
    End Property

    Public ReadOnly Property DialogResult() As System.Windows.Forms.DialogResult
        Get
            Return mDialogResult
        End Get
    End Property

    Public Property TargetNameSpace() As String
        Get
            Return mTargetNameSpace
        End Get
        Set(ByVal value As String)
            mTargetNameSpace = value
        End Set
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Example: ProcessDataField with Name "Amount" gives
    ''' [{K2.ProcessInstance.DataFields("Amount").Value}]; ActivityXMLField with xPath "Order/Id"
    ''' gives [{K2.ActivityInstanceDestination.XmlFields("Order/Id").Value}].
    ''' </summary>
    Public Function FormatK2Data() As String

        Select Case K2Type
            Case K2TypeEnum.Unknown
                ' The folio node that ReadXSDElement adds has the path "Process\Folio", which
                ' holds no DataFields or XmlFields segment, so it is classed Unknown; its fixed
                ' name "K2ProcessFolio" is what brings it here.
                If Name = "K2ProcessFolio" Then
                    Return "[{K2.ProcessInstance.Folio}]"
                Else
                    Return ""
                End If
            Case K2TypeEnum.ActivityDataField
                Return "[{K2.ActivityInstanceDestination.DataFields(" & Chr(34) & Name & Chr(34) & ").Value}]"
            Case K2TypeEnum.ActivityXMLField
                ' XML-field kinds embed the stripped slash path rather than the name, so the
                ' expression can address a nested element inside the field's XML.
                Return "[{K2.ActivityInstanceDestination.XmlFields(" & Chr(34) & xPath & Chr(34) & ").Value}]"
            Case K2TypeEnum.ProcessDataField
                Return "[{K2.ProcessInstance.DataFields(" & Chr(34) & Name & Chr(34) & ").Value}]"
            Case K2TypeEnum.ProcessXMLField
                Return "[{K2.ProcessInstance.XmlFields(" & Chr(34) & xPath & Chr(34) & ").Value}]"
        End Select
        ' Reached only when K2Type holds an integer that is not one of the five enum members.
        Return Nothing
    End Function

    ''' <summary>
    ''' Splits on "\" (TreeNode.FullPath's default separator), drops the known container segments
    ''' and joins the rest with "/". Example: "Process\XmlFields\Order\Header\Id" gives
    ''' "Order/Header/Id".
    ''' </summary>
    Public Function StripXPath(ByVal strXPath As String) As String
        Dim i As Integer
        Dim arrXPath() As String
        Dim strNewXPath As String = ""
        Dim strResult As String

        arrXPath = strXPath.Split("\"c)
        ' A path with no backslash, such as "Amount", has an upper bound of 0 and so returns "",
        ' not the name itself.
        If arrXPath.GetUpperBound(0) > 0 Then
            For i = 0 To arrXPath.GetUpperBound(0)

                ' The match ignores surrounding spaces, but a segment that is kept is added as is,
                ' spaces included.
                If Trim(CType(arrXPath.GetValue(i), String)) <> DataField.STRPROCESS And _
                Trim(CType(arrXPath.GetValue(i), String)) <> DataField.STRACTIVITY And _
                Trim(CType(arrXPath.GetValue(i), String)) <> DataField.STRK2DATAVIEW And _
                Trim(CType(arrXPath.GetValue(i), String)) <> DataField.STRK2DATAFIELD And _
                Trim(CType(arrXPath.GetValue(i), String)) <> DataField.STRK2XMLFIELD Then
                    strNewXPath += CType(arrXPath.GetValue(i), String) & "/"
                End If

            Next
        End If
        If strNewXPath.Length > 0 Then
            ' Removes the trailing "/" left by the loop; when every segment was dropped, the
            ' result is "".
            strResult = Microsoft.VisualBasic.Left(strNewXPath, Microsoft.VisualBasic.Len(strNewXPath) - 1)
        Else
            strResult = ""
        End If

        Return strResult
    End Function

    ''' <summary>
    ''' Sets a flag for each container segment it finds, then picks the kind from the flags.
    ''' Example: "Activity\DataFields\Total" gives ActivityDataField, and "Process\Folio" gives
    ''' Unknown.
    ''' </summary>
    Friend Function DetermineK2Type(ByVal strXPath As String) As K2TypeEnum

        Dim i As Integer
        Dim arrXPath() As String
        Dim strNewXPath As String = ""
        Dim IsActivity As Boolean = False
        Dim IsProcess As Boolean = False
        Dim IsXMLField As Boolean = False
        Dim IsDataField As Boolean = False

        arrXPath = strXPath.Split("\"c)
        ' A single-segment path, or one without a matching pair, drops out of the function and
        ' returns Unknown (0).
        If arrXPath.GetUpperBound(0) > 0 Then
            For i = 0 To arrXPath.GetUpperBound(0)
                If Trim(CType(arrXPath.GetValue(i), String)) = DataField.STRACTIVITY Then IsActivity = True
                If Trim(CType(arrXPath.GetValue(i), String)) = DataField.STRPROCESS Then IsProcess = True
                If Trim(CType(arrXPath.GetValue(i), String)) = DataField.STRK2XMLFIELD Then IsXMLField = True
                If Trim(CType(arrXPath.GetValue(i), String)) = DataField.STRK2DATAFIELD Then IsDataField = True
            Next
            ' Checks run in order: activity before process, and XML field before data field. A
            ' path holding both Activity and Process with XmlFields therefore gives
            ' ActivityXMLField.
            If IsActivity And IsXMLField Then Return K2TypeEnum.ActivityXMLField
            If IsActivity And IsDataField Then Return K2TypeEnum.ActivityDataField
            If IsProcess And IsXMLField Then Return K2TypeEnum.ProcessXMLField
            If IsProcess And IsDataField Then Return K2TypeEnum.ProcessDataField
        End If
    End Function

#End Region

End Class

''' <summary>
''' Carries the K2Studio object being browsed, the display flags, and oPDataField, which the
''' DataField constructors copy from after ShowData returns.
''' </summary>
Friend Class SelectData
    Public oProcess As K2Studio.Process
    Public oActivity As K2Studio.Activity
    Public oEvent As K2Studio.[Event]
    Public strReturnValue As String = ""
    Public oPDataField As SourceCode.K2Utilities.DataField
    ''' <summary>
    ''' Both default to True, so the DataField constructors without these flags show both branches;
    ''' ShowFolio defaults to False.
    ''' </summary>
    Public ShowXMLFields As Boolean = True
    Public ShowDataFields As Boolean = True
    Public ShowFolio As Boolean = False

    Public Function ShowData(Optional ByVal strXMLPath As String = "", Optional ByVal DataType As DataField.K2TypeEnum = DataField.K2TypeEnum.Unknown) As System.Windows.Forms.DialogResult
        Throw New System.Exception("DataViewer Object not set to an instance of an object.")
    End Function

    ''' <summary>
    ''' Fills in the owning objects from the most specific one set: an event gives its activity and
    ''' that activity's process, and an activity gives its process. It returns False only when none
    ''' of the three is set.
    ''' </summary>
    Private Function InitializeSelectData() As Boolean
        Dim bReturnValue As Boolean = False
        If Not IsNothing(oEvent) Then
            oActivity = oEvent.Activity
            oProcess = oActivity.Process
            bReturnValue = True
        ElseIf Not IsNothing(oActivity) Then
            oProcess = oActivity.Process
            bReturnValue = True
        ElseIf Not IsNothing(oProcess) Then
            bReturnValue = True
        Else
            'dont do anything through error
            bReturnValue = False
        End If
        Return bReturnValue
    End Function

    ''' <summary>
    ''' Builds an XSD as text, with a root "Process" element holding a "DataFields" element that has
    ''' one child per process data field, then a string-typed "XmlFields" element; the same element
    ''' names are the ones ReadXSDElement handles.
    ''' </summary>
    Public Function CreateXML(ByVal oProcess As K2Studio.Process) As String

        Dim i As Integer
        Dim oKField As K2Studio.DataField
        Dim oField As K2Studio.DataFields
        Dim strWorkXML As String = ""

        strWorkXML += "<xs:schema id=""Process"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:msdata=""urn:schemas-microsoft-com:xml-msdata"" attributeFormDefault=""qualified"" elementFormDefault=""qualified"">"
        strWorkXML += "	<xs:element name=""Process"">"
        strWorkXML += "		<xs:complexType>"
        strWorkXML += "			<xs:sequence>"
        strWorkXML += "				<xs:element name=""DataFields"" minOccurs=""0"" maxOccurs=""unbounded"">"
        strWorkXML += "					<xs:complexType>"
        strWorkXML += "						<xs:sequence>"

        oField = oProcess.DataFields
        For i = 0 To oField.Count - 1
            oKField = oField.Item(i)
            ' Each field becomes an optional element whose xs type comes from GetDataType, e.g. a
            ' string field "Amount" gives type="xs:string".
            strWorkXML += "  					<xs:element name=""" & oKField.Name & """ type=""xs:" & GetDataType(oKField.Type) & """ minOccurs=""0"" />"
        Next

        strWorkXML += "						</xs:sequence>"
        strWorkXML += "					</xs:complexType>"
        strWorkXML += "				</xs:element>"
        ' Declared as a plain string here; ReadXSDElement does not walk this declaration but
        ' builds the XmlFields branch from the K2Studio object's own XmlFields collection.
        strWorkXML += "              <xs:element name=""XmlFields"" type=""xs:string"" minOccurs=""0"" />"
        strWorkXML += "			</xs:sequence>"
        strWorkXML += "		</xs:complexType>"
        strWorkXML += "	</xs:element>"
        strWorkXML += "</xs:schema>"
        Return strWorkXML

    End Function

    ''' <summary>
    ''' Same schema as the process overload, but rooted at "Activity" and listing the activity's
    ''' data fields.
    ''' </summary>
    Public Function CreateXML(ByVal oActivity As K2Studio.Activity) As String

        Dim i As Integer
        Dim oKField As K2Studio.DataField
        Dim oField As K2Studio.DataFields
        Dim strWorkXML As String = ""

        strWorkXML += "<xs:schema id=""Activity"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:msdata=""urn:schemas-microsoft-com:xml-msdata"" attributeFormDefault=""qualified"" elementFormDefault=""qualified"">"
        strWorkXML += "	<xs:element name=""Activity"">"
        strWorkXML += "		<xs:complexType>"
        strWorkXML += "			<xs:sequence>"
        strWorkXML += "				<xs:element name=""DataFields"" minOccurs=""0"" maxOccurs=""unbounded"">"
        strWorkXML += "					<xs:complexType>"
        strWorkXML += "						<xs:sequence>"

        oField = oActivity.DataFields
        For i = 0 To oField.Count - 1
            oKField = oField.Item(i)
            strWorkXML += "  					<xs:element name=""" & oKField.Name & """ type=""xs:" & GetDataType(oKField.Type) & """ minOccurs=""0"" />"
        Next

        strWorkXML += "						</xs:sequence>"
        strWorkXML += "					</xs:complexType>"
        strWorkXML += "				</xs:element>"
        strWorkXML += "              <xs:element name=""XmlFields"" type=""xs:string"" minOccurs=""0"" />"
        strWorkXML += "			</xs:sequence>"
        strWorkXML += "		</xs:complexType>"
        strWorkXML += "	</xs:element>"
        strWorkXML += "</xs:schema>"
        ' Also writes the finished schema text to the console before returning it.
        Console.WriteLine(strWorkXML)
        Return strWorkXML

    End Function

    ''' <summary>
    ''' Maps a K2Studio data type code to the name of a built-in XSD type; any code not listed gives
    ''' "".
    ''' </summary>
    Private Function GetDataType(ByVal iDataType As Integer) As String
        Select Case iDataType
            Case CInt(K2Studio.EnumDataType.dtBoolean)
                Return "boolean"
            Case CInt(K2Studio.EnumDataType.dtDate)
                Return "date"
            Case CInt(K2Studio.EnumDataType.dtDecimal)
                Return "decimal"
            Case CInt(K2Studio.EnumDataType.dtDouble)
                Return "double"
            Case CInt(K2Studio.EnumDataType.dtInteger)
                Return "integer"
            Case CInt(K2Studio.EnumDataType.dtLong)
                Return "long"
            Case CInt(K2Studio.EnumDataType.dtString)
                Return "string"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Parses XSD text and adds one tree branch per top-level schema element under oNode through
    ''' ReadXSDElement. oK2Object must be the Process or Activity whose XML fields are expanded, and
    ''' strParentType is "" for the top call and "XMLFIELDS" when it is called again for an XML
    ''' field's schema.
    ''' </summary>
    Public Function LoadXSDTree(ByVal XSDString As String, ByVal oNode As Windows.Forms.TreeNode, ByVal oK2Object As Object, ByVal strTargetNameSpace As String, ByVal strParentType As String)
        Try
            'create instance of string builder class
            Dim sb As New Text.StringBuilder
            Dim buf As String = ""

            Dim xs As System.Xml.Schema.XmlSchema
            Dim i As Integer
            Dim j As Integer
            Dim x As Integer
            Dim XSDStringReader As StringReader

            'Create a StringReader to read
            ' my XSD string into it
            XSDStringReader = New StringReader(XSDString)

            'Parse the XSD into the XMLSchema
            'structure
            xs = System.Xml.Schema.XmlSchema.Read _
            (XSDStringReader, Nothing)

            ' get the targetNameSpace
            If xs.Namespaces.Count > 0 Then
                ' XmlQualifiedName.ToString gives "namespace:prefix". For the "tns" prefix,
                ' cutting the last four characters (":tns") leaves the namespace URI, e.g.
                ' "urn:orders:tns" becomes "urn:orders". The result changes only this call's copy,
                ' which is then passed down.
                Dim NameSpaces() As System.Xml.XmlQualifiedName
                NameSpaces = xs.Namespaces.ToArray
                For j = 0 To NameSpaces.GetUpperBound(0)
                    If NameSpaces.GetValue(j).Name = "tns" Then
                        strTargetNameSpace = Microsoft.VisualBasic.Left(NameSpaces.GetValue(j).ToString, Microsoft.VisualBasic.Len(NameSpaces.GetValue(j).ToString) - 4)
                    End If
                Next
            End If

            ' Only global elements are walked; top-level types, groups and attributes in xs.Items
            ' add no nodes.
            For x = 0 To xs.Items.Count - 1
                Dim o As Object = xs.Items(x)
                If TypeOf (o) Is System.Xml.Schema.XmlSchemaElement Then
                    Dim theElement As System.Xml.Schema.XmlSchemaElement
                    theElement = CType(o, System.Xml.Schema.XmlSchemaElement)

                    buf += ReadXSDElement(theElement, oNode, oK2Object, strTargetNameSpace, strParentType)

                End If
            Next

        Catch e As Exception
            ' Any failure, including a parse error from XmlSchema.Read (no validation handler is
            ' given), ends the load with a message box; nodes added before the failure stay in the
            ' tree.
            MsgBox(e.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try

    End Function

    ''' <summary>
    ''' Adds a node for oElement under oTreeNode, tags it with a DataField whose xPath is the node's
    ''' FullPath, then recurses into inline sequence or choice children. It returns text listing
    ''' attributes and choice element types; the tree is the real output.
    ''' </summary>
    Public Function ReadXSDElement(ByVal oElement As System.Xml.Schema.XmlSchemaElement, ByRef oTreeNode As Windows.Forms.TreeNode, ByVal oK2Object As Object, ByVal strTargetNameSpace As String, ByVal strParentType As String) As String
        ' Elements without a name, such as element references, add no node and return Nothing.
        If (oElement.Name <> "") Then

            Dim xss As System.Xml.Schema.XmlSchemaSequence
            Dim buf As String
            Dim oNode As Windows.Forms.TreeNode

            ' Matching ignores case and surrounding spaces, so "Process", "PROCESS" and " process
            ' " all take the same branch.
            Select Case Trim(oElement.Name).ToUpper()
                Case "ACTIVITY"
                    oNode = oTreeNode.Nodes.Add(oElement.Name)
                    oNode.ImageIndex = 0
                Case "PROCESS"
                    oNode = oTreeNode.Nodes.Add(oElement.Name)
                    oNode.ImageIndex = 5
                    ' The folio entry is a leaf directly under Process, outside DataFields, and
                    ' carries the fixed name that FormatK2Data turns into the folio expression.
                    If ShowFolio Then
                        Dim oFolio As TreeNode = oNode.Nodes.Add("Folio")
                        Dim oPDataField As DataField
                        oPDataField = New DataField
                        oPDataField.DataType = "String"
                        oPDataField.xPath = oFolio.FullPath
                        oPDataField.Name = "K2ProcessFolio"
                        oPDataField.TargetNameSpace = ""
                        oFolio.Tag = oPDataField
                        oFolio.ImageIndex = 7
                    End If
                Case "DATAFIELDS"
                    ' An empty parent type means this DataFields element sits directly under
                    ' Process or Activity; anywhere else, for example inside an XML field's
                    ' schema, it is handled like an ordinary element.
                    If strParentType.Trim.Length = 0 Then
                        If Not ShowDataFields Then GoTo SKIP
                        oNode = oTreeNode.Nodes.Add(oElement.Name)
                        Dim oPDataField As DataField
                        oPDataField = New DataField
                        oPDataField.DataType = oElement.SchemaTypeName.Name
                        oPDataField.xPath = oNode.FullPath
                        oPDataField.Name = oElement.Name
                        oPDataField.TargetNameSpace = strTargetNameSpace
                        oNode.Tag = oPDataField
                        oNode.ImageIndex = 1
                        ' strParentType is passed ByVal, so this change reaches only the children
                        ' walked later in this call, making them data fields rather than top-level
                        ' containers.
                        strParentType = Trim(oElement.Name).ToUpper()
                    Else
                        oNode = oTreeNode.Nodes.Add(oElement.Name)
                        Dim oPDataField As DataField
                        oPDataField = New DataField
                        oPDataField.DataType = oElement.SchemaTypeName.Name
                        oPDataField.xPath = oNode.FullPath
                        oPDataField.Name = oElement.Name
                        oPDataField.TargetNameSpace = strTargetNameSpace
                        oNode.Tag = oPDataField
                        If strParentType = "XMLFIELDS" Then
                            oNode.ImageIndex = 4
                        Else
                            oNode.ImageIndex = 1
                        End If
                    End If
                Case "XMLFIELDS"
                    If strParentType.Trim.Length = 0 Then
                        ' When XML fields are hidden, the element adds no node and the function
                        ' returns Nothing.
                        If Not ShowXMLFields Then GoTo SKIP
                        oNode = oTreeNode.Nodes.Add(oElement.Name)
                        Dim oPDataField As DataField
                        oPDataField = New DataField
                        oPDataField.DataType = oElement.SchemaTypeName.Name
                        oPDataField.xPath = oNode.FullPath
                        oPDataField.Name = oElement.Name
                        oPDataField.TargetNameSpace = strTargetNameSpace
                        oNode.Tag = oPDataField

                        strParentType = Trim(oElement.Name).ToUpper()
                        oNode.ImageIndex = 3
                        Dim oXMLField As K2Studio.XmlField
                        Dim oXMLFields As K2Studio.XmlFields
                        Dim oActivity As K2Studio.Activity
                        Dim oProcess As K2Studio.Process
                        Dim oNewNode As Windows.Forms.TreeNode
                        Dim k As Integer

                        'check the type of K2 object
                        If TypeOf (oK2Object) Is K2Studio.Process Then
                            ' The branch is filled from the K2Studio object, not from the schema,
                            ' so each XML field listed on the process or activity gets its own
                            ' node.
                            oProcess = oK2Object
                            oXMLFields = oProcess.XmlFields
                        ElseIf TypeOf (oK2Object) Is K2Studio.Activity Then
                            oActivity = oK2Object
                            oXMLFields = oActivity.XmlFields
                        End If

                        'iterate through xmlfields
                        For k = 0 To oXMLFields.Count - 1
                            oXMLField = oXMLFields.Item(k)
                            oNewNode = oNode.Nodes.Add(oXMLField.Name)
                            oPDataField = New DataField
                            oPDataField.DataType = oElement.SchemaTypeName.Name
                            oPDataField.xPath = oNewNode.FullPath
                            oPDataField.Name = oNewNode.Text
                            oPDataField.TargetNameSpace = strTargetNameSpace
                            oNewNode.Tag = oPDataField
                            ' Each XML field's own schema text is loaded under its node with
                            ' parent type "XMLFIELDS", so its elements get the XML-field icon and
                            ' become XML-field kinds in DetermineK2Type.
                            LoadXSDTree(oXMLField.Schema, oNewNode, oK2Object, strTargetNameSpace, strParentType)
                        Next
                        ' Jumps past the complex-type walk for this element, because its children
                        ' were already built from the K2Studio XmlFields collection.
                        GoTo SKIP
                    Else
                        ' A nested element that happens to be named XmlFields is treated as an
                        ' ordinary element.
                        oNode = oTreeNode.Nodes.Add(oElement.Name)
                        Dim oPDataField As DataField
                        oPDataField = New DataField
                        oPDataField.DataType = oElement.SchemaTypeName.Name
                        oPDataField.xPath = oNode.FullPath
                        oPDataField.Name = oElement.Name
                        oPDataField.TargetNameSpace = strTargetNameSpace
                        oNode.Tag = oPDataField
                        If strParentType = "XMLFIELDS" Then
                            oNode.ImageIndex = 4
                        Else
                            oNode.ImageIndex = 1
                        End If
                    End If
                Case Else 'Case ELSE is for if there is more than one NameSpace used for the incoming Schema.
                    ' Covers every other named element, including the data fields under DataFields
                    ' and the elements inside XML field schemas; ImageIndex 4 marks XML-field
                    ' descendants and 1 marks the rest.
                    oNode = oTreeNode.Nodes.Add(oElement.Name)
                    Dim oPDataField As DataField = New DataField
                    oPDataField.DataType = oElement.SchemaTypeName.Name
                    oPDataField.xPath = oNode.FullPath
                    oPDataField.Name = oElement.Name
                    oPDataField.TargetNameSpace = strTargetNameSpace
                    oNode.Tag = oPDataField
                    If strParentType = "XMLFIELDS" Then
                        oNode.ImageIndex = 4
                    Else
                        oNode.ImageIndex = 1
                    End If
            End Select

            ' Only inline complex types are walked; an element typed by a named complex type adds
            ' no children, because SchemaType is not filled in without schema compilation.
            If TypeOf (oElement.SchemaType) Is System.Xml.Schema.XmlSchemaComplexType Then
                Dim theComplexType As System.Xml.Schema.XmlSchemaComplexType
                theComplexType = CType(oElement.SchemaType, System.Xml.Schema.XmlSchemaComplexType)
                ' Under XML fields, an element with inline structure switches its parent node to
                ' ImageIndex 2.
                If strParentType = "XMLFIELDS" Then
                    oTreeNode.ImageIndex = 2
                End If
                If TypeOf (theComplexType.Particle) Is System.Xml.Schema.XmlSchemaSequence Then
                    Try
                        xss = CType(theComplexType.Particle, System.Xml.Schema.XmlSchemaSequence)
                    Catch ex As Exception
                        Debug.Print(ex.Message)
                    End Try
                    Try
                        ' A non-element item, such as xs:any or a nested group, is passed over
                        ' and the rest of this sequence is still added.
                        For Each oSchemaObject As System.Xml.Schema.XmlSchemaObject In xss.Items
                            If TypeOf (oSchemaObject) Is System.Xml.Schema.XmlSchemaElement Then
                                Dim theElement As System.Xml.Schema.XmlSchemaElement = CType(oSchemaObject, System.Xml.Schema.XmlSchemaElement)
                                buf += ReadXSDElement(theElement, oNode, oK2Object, strTargetNameSpace, strParentType)
                            End If
                        Next
                    Catch ex As Exception
                        Debug.Print(ex.Message)
                    End Try
                    ' Attributes add no tree nodes; they only add lines to the returned text.
                    For Each oSchemaObject As System.Xml.Schema.XmlSchemaObject In theComplexType.Attributes
                        Dim theAttribute As System.Xml.Schema.XmlSchemaAttribute
                        theAttribute = CType(oSchemaObject, System.Xml.Schema.XmlSchemaAttribute)
                        buf = buf & "    Attribute: " & theAttribute.Name & vbCrLf
                        buf = buf & "    Attribute Data Type: " & theAttribute.SchemaTypeName.Name & vbCrLf
                    Next
                ElseIf TypeOf (theComplexType.Particle) Is System.Xml.Schema.XmlSchemaChoice Then
                    ' Choice branches are walked like a sequence, so every alternative appears as
                    ' a child node.
                    Dim xsc As System.Xml.Schema.XmlSchemaChoice = CType(theComplexType.Particle, System.Xml.Schema.XmlSchemaChoice)
                    Try
                        For Each oSchemaObject As System.Xml.Schema.XmlSchemaObject In xsc.Items
                            If TypeOf (oSchemaObject) Is System.Xml.Schema.XmlSchemaElement Then
                                Dim theElement As System.Xml.Schema.XmlSchemaElement = CType(oSchemaObject, System.Xml.Schema.XmlSchemaElement)
                                buf += ReadXSDElement(theElement, oNode, oK2Object, strTargetNameSpace, strParentType)
                                buf = buf & "Element Data Type: " + theElement.SchemaTypeName.Name & vbCrLf
                            End If
                        Next
                    Catch ex As Exception
                        Debug.Print(ex.Message)
                    End Try
                ElseIf strParentType = "XMLFIELDS" Then
                    ' A complex type with no sequence or choice particle still switches its parent
                    ' to ImageIndex 2 under XML fields.
                    oTreeNode.ImageIndex = 2
                End If

                buf += vbCrLf
            Else
                ' A simple-typed leaf under XML fields gets ImageIndex 4, and its parent gets 2.
                If strParentType = "XMLFIELDS" Then
                    oTreeNode.ImageIndex = 2
                    oNode.ImageIndex = 4
                End If
            End If

            ' Text collected from nested calls and attributes is handed to the caller, which
            ' appends it to its own text.
            Return buf
SKIP:
        End If
    End Function

    ''' <summary>
    ''' Trims the input, turns the five predefined XML entities back into characters, and trims
    ''' again; numeric character references are left as they are.
    ''' </summary>
    Public Function UnescapeXML(ByVal strXML As String)
        Dim strWork As String = ""

        strWork = Trim(strXML)

        strWork = strWork.Replace("&lt;", "<")
        strWork = strWork.Replace("&gt;", ">")
        strWork = strWork.Replace("&quot;", Chr(34))
        strWork = strWork.Replace("&apos;", Chr(39))
        ' &amp; must be decoded last. Decoding it first would turn the text "&amp;lt;" into "<"
        ' instead of the literal "&lt;".
        strWork = strWork.Replace("&amp;", "&")

        Return Trim(strWork)

    End Function

    ''' <summary>
    ''' Trims the input and replaces &amp;, &lt;, &gt;, double quote and apostrophe with their
    ''' entities, e.g. " a&lt;b " gives "a&amp;lt;b".
    ''' </summary>
    Public Function EscapeXML(ByVal strXML As String)
        Dim strWork As String = ""

        strWork = Trim(strXML)

        ' & must be encoded first, or the & in each "&lt;", "&gt;", "&quot;" and "&apos;" added
        ' below would be encoded again.
        strWork = strWork.Replace("&", "&amp;")
        strWork = strWork.Replace("<", "&lt;")
        strWork = strWork.Replace(">", "&gt;")
        strWork = strWork.Replace(Chr(34), "&quot;")
        strWork = strWork.Replace(Chr(39), "&apos;")

        Return Trim(strWork)

    End Function

End Class
