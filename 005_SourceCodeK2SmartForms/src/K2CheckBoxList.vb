' Binds a check box list to a repeating element inside a process or activity XML field and writes
' the selection back. Bind finds the process and activity instance in the passed collection and
' registers the field's XML under its DataField key in the page's parallel XMLDocIndex and
' XMLDocuments lists. It also records the namespace and NodeOrder, then selects each item whose
' value appears as a child text under the parent of DataXPath. GetData rebuilds those elements
' from the selected items in the same shared document, so Bind must run first to set XMLIndex,
' XmlTargetNamespace and NodeOrder. All five properties persist in ViewState, so they survive
' postbacks.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.ComponentModel
Imports SourceCode.K2ROM
Imports System.Drawing.Design

<DefaultProperty("DataField"), ToolboxData("<K2:K2CheckboxList runat=server></K2:K2CheckboxList>")> _
Public Class K2CheckboxList
    Inherits CheckBoxList

#Region "Private Variables"

    ''' <summary>
    ''' The backing fields only cache values; every getter reloads them from ViewState, which is the
    ''' real store.
    ''' </summary>
    Private _dataField As String
    Private _dataXpath As String
    Private _xmlTargetNamespace As String
    Private _nodeorder As New ArrayList
    Private _xmlIndex As Integer
#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Expected form is 'TYPE:FieldName', for example 'ProcXml:Order'; Bind splits on the colon and
    ''' compares TYPE case-insensitively with PROCXML and ACTXML.
    ''' </summary>
    <Category("K2"), Editor(GetType(SourceCode.K2SmartForms.Design.K2DataFieldTypeEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    DefaultValue(""), Bindable(False), DesignOnly(True)> _
    Public Property DataField() As String
        Get
            ' A missing entry reads as an empty string, so callers can call Trim on it without a
            ' null check.
            _dataField = ViewState.Item("DataField")
            If _dataField Is Nothing Then
                _dataField = ""
            End If
            Return _dataField
        End Get
        Set(ByVal Value As String)
            _dataField = Value
            ViewState.Item("DataField") = _dataField
        End Set
    End Property

    ''' <summary>
    ''' Path of the repeating element itself, for example '/ns:Order/ns:Items/ns:Item'; the part
    ''' before the last '/' selects the container and the last segment names the elements read and
    ''' rewritten.
    ''' </summary>
    <Category("K2"), Editor(GetType(SourceCode.K2SmartForms.Design.K2SchemaBrowserTypeEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    DefaultValue(""), Bindable(False)> _
    Public Property DataXPath() As String
        Get
            ' Unlike DataField, an unset value comes back as Nothing.
            _dataXpath = ViewState.Item("DataXPath")
            Return _dataXpath
        End Get
        Set(ByVal Value As String)
            _dataXpath = Value
            ViewState.Item("DataXPath") = _dataXpath
        End Set
    End Property

    ''' <summary>
    ''' Set in Bind from the node at DataXPath and again in BuildXML from the container node; an
    ''' empty string selects the un-namespaced XPath branches in BuildXML.
    ''' </summary>
    <Category("K2"), Bindable(False), DefaultValue(""), Browsable(False)> _
    Public Property XmlTargetNamespace() As String
        Get
            _xmlTargetNamespace = ViewState.Item("XmlTargetNamespace")
            Return _xmlTargetNamespace
        End Get
        Set(ByVal Value As String)
            _xmlTargetNamespace = Value
            ViewState.Item("XmlTargetNamespace") = _xmlTargetNamespace
        End Set
    End Property

    <Category("K2"), Bindable(False), DefaultValue(""), Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property NodeOrder() As ArrayList
        Get
            ' When nothing is stored, a new empty list is returned but not written to ViewState,
            ' so adding to it is not kept.
            _nodeorder = CType(Me.ViewState.Item("NodeOrder"), ArrayList)
            If _nodeorder Is Nothing Then
                _nodeorder = New ArrayList
            End If
            Return _nodeorder
        End Get
        Set(ByVal Value As ArrayList)
            _nodeorder = Value
            ViewState.Item("NodeOrder") = _nodeorder
        End Set
    End Property

    <Category("K2"), Browsable(False), Bindable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DefaultValue("")> _
    Public Property XMLIndex() As Integer
        Get
            ' Position of this control's document in the page's XMLDocuments list; converting a
            ' missing entry gives 0, so before Bind runs it points at the first document.
            _xmlIndex = CType(ViewState.Item("XMLIndex"), Integer)
            Return _xmlIndex
        End Get
        Set(ByVal Value As Integer)
            _xmlIndex = Value
            ViewState.Item("XMLIndex") = _xmlIndex
        End Set
    End Property

#End Region

#Region "Public Methods "

    ''' <summary>
    ''' If Data holds several instances of one type, the last one wins. If the instance needed for
    ''' the field type is absent, nothing is parsed and the current selection is left as it is. A
    ''' non-empty DataField must contain a colon, otherwise taking the second split part throws.
    ''' </summary>
    Public Sub Bind(ByVal Data As Collection)
        Dim Value As New Collection
        ' Every property of this control lives in ViewState, so it is switched on here so that the
        ' values set below are still there when GetData runs on postback.
        Me.EnableViewState = True

        Dim Pg As K2SmartForm
        Pg = CType(Me.Page, K2SmartForm)
        Dim Aid As ActivityInstanceDestination
        Dim pid As ProcessInstance
        Dim DataType, FieldName As String
        Dim DocBound As Boolean = False
        For Each o As Object In Data
            If TypeOf o Is ProcessInstance Then
                pid = CType(o, ProcessInstance)
            ElseIf TypeOf o Is ActivityInstanceDestination Then
                Aid = CType(o, ActivityInstanceDestination)
            End If
        Next

        If DataField.Trim.Length > 0 Then
            DataType = DataField.Split(":")(0).Trim
            FieldName = DataField.Split(":")(1).Trim

            Select Case DataType.ToUpper
                Case "PROCXML"
                    If Not pid Is Nothing Then
                        DocBound = True
                        Dim Values As String
                        Values = pid.XmlFields(FieldName).Value
                        If Values Is Nothing Then
                            Values = ""
                        End If
                        ' Controls bound to the same DataField share one document: the first
                        ' appends its key and XML together, keeping both lists parallel so that
                        ' Add's return value is the document's index; later controls reuse that
                        ' index and their own copy of the value is not stored.
                        If Pg.XMLDocIndex.Contains(DataField.Trim) Then
                            XMLIndex = Pg.XMLDocIndex.IndexOf(DataField.Trim)
                        Else
                            XMLIndex = Pg.XMLDocIndex.Add(DataField.Trim)
                            Pg.XMLDocuments.Add(Values)
                        End If

                        Dim sSchema As String = pid.XmlFields(FieldName).Schema
                        Dim MT As String = pid.XmlFields(FieldName).MetaData
                        Dim MetaType As String = CommonFunctions.CheckMetaType(MT)
                        ' An empty field value is replaced by the metadata text if there is any,
                        ' otherwise by an empty document built from the schema, so the XPath
                        ' lookups below always have XML to work on.
                        If Values = "" Then
                            If MT.Trim.Length = 0 Then
                                Pg.XMLDocuments(XMLIndex) = CommonFunctions.BuildEmptyXML(sSchema)
                            Else
                                Pg.XMLDocuments(XMLIndex) = MT
                            End If
                        End If
                        Dim n As System.Xml.XmlNode
                        ' The node at DataXPath must exist in the document, otherwise reading its
                        ' NamespaceURI fails.
                        n = K2Utilities.XMLFieldMod.GetXMLNode(Pg.XMLDocuments(XMLIndex), DataXPath)
                        XmlTargetNamespace = n.NamespaceURI
                        NodeOrder = CommonFunctions.CreateNodeOrder(Pg.XMLDocuments(XMLIndex), DataXPath, XmlTargetNamespace)
                    End If
                ' Same steps as PROCXML, reading the activity instance's XML field instead.
                Case "ACTXML"
                    If Not Aid Is Nothing Then
                        DocBound = True
                        Dim Values As String
                        Values = Aid.XmlFields(FieldName).Value
                        If Values Is Nothing Then
                            Values = ""
                        End If
                        If Pg.XMLDocIndex.Contains(DataField.Trim) Then
                            XMLIndex = Pg.XMLDocIndex.IndexOf(DataField.Trim)
                        Else
                            XMLIndex = Pg.XMLDocIndex.Add(DataField.Trim)
                            Pg.XMLDocuments.Add(Values)
                        End If

                        Dim sSchema As String = Aid.XmlFields(FieldName).Schema
                        Dim MT As String = Aid.XmlFields(FieldName).MetaData
                        Dim MetaType As String = CommonFunctions.CheckMetaType(MT)
                        If Values = "" Then
                            If MT.Trim.Length = 0 Then
                                Pg.XMLDocuments(XMLIndex) = CommonFunctions.BuildEmptyXML(sSchema)
                            Else
                                Pg.XMLDocuments(XMLIndex) = MT
                            End If
                        End If
                        Dim n As System.Xml.XmlNode
                        n = K2Utilities.XMLFieldMod.GetXMLNode(Pg.XMLDocuments(XMLIndex), DataXPath)
                        XmlTargetNamespace = n.NamespaceURI
                        NodeOrder = CommonFunctions.CreateNodeOrder(Pg.XMLDocuments(XMLIndex), DataXPath, XmlTargetNamespace)
                    End If
            End Select
            ' Values are read only when a document was bound in this call; otherwise Value stays
            ' empty and no item is matched.
            If DocBound Then Value = BuildData(Pg.XMLDocuments.Item(XMLIndex), XmlTargetNamespace)
            ' Selection is only ever set to True here; unmatched items keep their earlier Selected
            ' state. Matching is an exact, case-sensitive comparison with ListItem.Value.
            If Me.Enabled Then
                For Each item As ListItem In Me.Items
                    For Each i As String In Value
                        If i = item.Value Then
                            item.Selected = True
                            Exit For
                        End If
                    Next
                Next
            Else
                ' A disabled list is enabled only for the selection loop and disabled again
                ' afterwards, so Enabled ends as it started.
                Me.Enabled = True
                For Each item As ListItem In Me.Items
                    For Each i As String In Value
                        If i = item.Value Then
                            item.Selected = True
                            Exit For
                        End If
                    Next
                Next
                Me.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the whole shared document after rewriting the selected values; a disabled list
    ''' reaches the end without a Return, yields Nothing and leaves the document unchanged.
    ''' </summary>
    Public Function GetData() As String
        Dim values As New Collection
        If Me.Enabled Then
            For Each item As ListItem In Me.Items
                If item.Selected Then
                    values.Add(item.Value)
                End If
            Next
            Return BuildXML(values, XmlTargetNamespace)
        End If
    End Function

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Collects every child of each node matched by the parent path, not only children named like
    ''' the last segment, and decodes each text to undo the encoding from BuildXML. For example
    ''' '/Order/Items/Item' selects '/Order/Items'; two Items nodes holding 'a', 'b' and 'c' give a,
    ''' b, c. Blank Data gives an empty collection.
    ''' </summary>
    Private Function BuildData(ByVal Data As String, ByVal TargetNamespace As String) As Collection
        Dim xDoc As New System.Xml.XmlDocument
        ' DataXPath must contain a '/', otherwise LastIndexOf returns -1 and Left throws.
        Dim Nodeselection As String = Left(DataXPath, DataXPath.LastIndexOf("/"))
        Dim TN As System.Xml.XmlNode

        Dim Nodes As System.Xml.XmlNodeList
        Dim col As New Collection
        If Data.Trim.Length > 0 Then
            Nodes = K2Utilities.XMLFieldMod.GetXMLNodeList(Data, Nodeselection)
            If Not Nodes Is Nothing Then
                Dim Node As System.Xml.XmlNode
                For Each Node In Nodes
                    For Each TN In Node.ChildNodes
                        col.Add(System.Xml.XmlConvert.DecodeName(TN.InnerText))
                    Next
                Next
            End If
        End If
        Return col
    End Function

    ''' <summary>
    ''' Removes every element named by DataXPath's last segment under the container, then adds one
    ''' element per selected item next to a sibling taken from NodeOrder, so the container's element
    ''' order is kept. The result replaces the page's document at XMLIndex.
    ''' </summary>
    Private Function BuildXML(ByVal Values As Collection, ByVal TargetNamespace As String) As String
        Dim xDoc As New System.Xml.XmlDocument
        Dim TargetNamespaceDocPrefix As String
        Dim Pg As K2SmartForm
        Pg = CType(Me.Page, K2SmartForm)

        Dim xpArr As Array
        xpArr = DataXPath.Split("/")
        ' For '/ns:Order/ns:Items/ns:Item' this gives 'ns:Item'.
        Dim nodeName As String = xpArr(xpArr.Length - 1)

        Dim Nodeselection As String = Left(DataXPath, DataXPath.LastIndexOf("/"))

        Dim xmlNodeName As String
        Dim NodeMode As String

        Dim TargetNode As System.Xml.XmlNode
        Dim SiblingNode As System.Xml.XmlNode

        Dim nsMgr As System.Xml.XmlNamespaceManager

        'Loads the Xml into the xmlbuilder-Document
        Dim sXml As String = CStr(Pg.XMLDocuments.Item(XMLIndex))
        Dim Node As System.Xml.XmlNode
        Node = K2Utilities.XMLFieldMod.GetXMLNode(sXml, Nodeselection)
        ' Namespace and prefix come from the container node in the stored document and overwrite
        ' XmlTargetNamespace.
        XmlTargetNamespace = Node.NamespaceURI
        TargetNamespaceDocPrefix = Node.Prefix
        xDoc.LoadXml(CStr(sXml))

        'Sets some vars
        Dim NodeIndex As Integer = CommonFunctions.GetNodeIndex(NodeOrder, nodeName)
        ' The sibling index chosen from NodeOrder decides on which side of that sibling the new
        ' elements go.
        Dim SibNodeIndex As Integer = CInt(CommonFunctions.GetSiblingNodeIndex(NodeOrder, nodeName))
        Dim SibNode As String = CommonFunctions.GetNodeFromIndex(NodeOrder, SibNodeIndex)

        'Calc NodeMode
        If SibNodeIndex = NodeIndex Then
            ' Equal indexes append; a later sibling inserts before it; an earlier one inserts
            ' after it. For example NodeIndex 2 and sibling 4 give INSERTBEFORE.
            NodeMode = "INSERT"
        ElseIf SibNodeIndex > NodeIndex Then
            NodeMode = "INSERTBEFORE"
        Else
            NodeMode = "INSERTAFTER"
        End If

        If XmlTargetNamespace = "" Then
            TargetNode = xDoc.SelectSingleNode(Nodeselection)
            SiblingNode = xDoc.SelectSingleNode(Nodeselection & "/" & SibNode)
        Else
            nsMgr = New System.Xml.XmlNamespaceManager(xDoc.NameTable)
            ' The document's own prefix is registered so the prefixed names in DataXPath resolve.
            nsMgr.AddNamespace(TargetNamespaceDocPrefix, XmlTargetNamespace)
            TargetNode = xDoc.SelectSingleNode(Nodeselection, nsMgr)
            SiblingNode = xDoc.SelectSingleNode(Nodeselection & "/" & SibNode, nsMgr)
            ' The prefix is dropped because CreateElement below takes prefix and local name
            ' separately; in a namespaced document the last segment must therefore carry a prefix,
            ' or index 1 of the split does not exist.
            nodeName = Split(nodeName, ":")(1)
        End If

        'In case the sibling node does not already exist (i.e. No other child nodes of the current Node have been populated yet)
        If SiblingNode Is Nothing Then
            NodeMode = "INSERT"
        End If


        ' The removal loop runs backwards because RemoveChild shifts the positions of the children
        ' after it.
        Dim node1 As Integer
        'deletes all "nodeName"-child-nodes so that they can be updated with the new values
        For node1 = TargetNode.ChildNodes.Count - 1 To 0 Step -1 'Clean out all nodes of the same type before updating them
            If XmlTargetNamespace = "" Then
                If TargetNode.ChildNodes(node1).Name = nodeName.Trim Then
                    TargetNode.RemoveChild(TargetNode.ChildNodes(node1))
                End If
            Else
                ' Names in the namespaced case are compared with the document's prefix, for
                ' example 'ns:Item'.
                xmlNodeName = TargetNamespaceDocPrefix & ":" & nodeName.Trim
                If TargetNode.ChildNodes(node1).Name = xmlNodeName Then
                    TargetNode.RemoveChild(TargetNode.ChildNodes(node1))
                End If
            End If
        Next

        'Sets the loop to go thru the Items depending on the NodeMode i.e. if INSERTAFTER then reversed

        Dim BoundNode As System.Xml.XmlNode
        Dim LoopMin, LoopMax, LoopStep As Integer
        Select Case NodeMode.ToUpper
            Case "INSERTBEFORE"
                LoopMin = 0
                LoopMax = Items.Count - 1
                LoopStep = 1
            Case "INSERTAFTER"
                ' Items run backwards because each insert lands directly after the same sibling S
                ' and pushes earlier inserts down: with A, B, C selected, C gives S C, B gives S B
                ' C, A gives S A B C, matching list order. INSERTBEFORE runs forwards: A gives A
                ' S, then B gives A B S.
                LoopMin = Items.Count - 1
                LoopMax = 0
                LoopStep = -1
            Case Else
                LoopMin = 0
                LoopMax = Items.Count - 1
                LoopStep = 1
        End Select

        'Loops thru the items
        For node1 = LoopMin To LoopMax Step LoopStep
            Dim itm As ListItem
            itm = Me.Items.Item(node1)
            If itm.Selected Then
                If XmlTargetNamespace = "" Then
                    BoundNode = xDoc.CreateElement(nodeName)
                    ' Values are encoded as XML names so that DecodeName in BuildData returns the
                    ' original text; a space, for example, becomes _x0020_.
                    BoundNode.InnerText = System.Xml.XmlConvert.EncodeLocalName(itm.Value)
                Else
                    BoundNode = xDoc.CreateElement(TargetNamespaceDocPrefix, nodeName, XmlTargetNamespace)
                    BoundNode.InnerText = System.Xml.XmlConvert.EncodeLocalName(itm.Value)
                End If
                'inserts the new node
                Select Case NodeMode.ToUpper
                    Case "INSERTBEFORE"
                        TargetNode.InsertBefore(BoundNode, SiblingNode)
                    Case "INSERTAFTER"
                        TargetNode.InsertAfter(BoundNode, SiblingNode)
                    Case Else
                        TargetNode.AppendChild(BoundNode)
                End Select
            End If

        Next

        'Saves the built XML back to the page's XML documents
        Pg.XMLDocuments(XMLIndex) = xDoc.InnerXml

        ' The whole document is returned, not only the rewritten elements.
        Return CType(Pg.XMLDocuments.Item(XMLIndex), String)

    End Function

#End Region

End Class
