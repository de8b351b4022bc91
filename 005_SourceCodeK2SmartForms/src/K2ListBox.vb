' Binds the selection of a list box to a repeating element inside a K2 process or activity XML
' field. Bind finds the document through the shared cache on the K2SmartForm page and records the
' namespace and the sibling order from CreateNodeOrder. It then reads every value under the parent
' of DataXPath and selects the matching items. GetData works the other way: BuildXML rewrites the
' repeating elements from the selected items, places them where NodeOrder says, and stores the new
' text back in the cache slot. GetData relies on the XMLIndex, NodeOrder and cached document that
' Bind sets up.
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Xml
Imports SourceCode.K2ROM
Imports System.ComponentModel
Imports SourceCode.K2Utilities
Imports System.Drawing.Design
Imports SourceCode.K2Utilities.XMLFieldMod
Imports System.ComponentModel.Design

<DefaultProperty("DataField"), ToolboxData("<K2:K2Listbox runat=server></K2:K2Listbox>")> _
Public Class K2Listbox
    Inherits ListBox

#Region "Properties"

    ''' <summary>
    ''' The backing fields are reloaded from ViewState on each read, so ViewState holds the real
    ''' values across postbacks.
    ''' </summary>
    Private _dataField As String
    Private _dataXpath As String
    Private _xmlTargetNamespace As String
    Private _nodeorder As New ArrayList
    Private _xmlIndex As Integer

    <Category("K2"), DefaultValue(""), Editor(GetType(Design.K2DataFieldTypeEditor), GetType(Drawing.Design.UITypeEditor)), Bindable(False), DesignOnly(True)> _
    Public Property DataField() As String
        Get
            _dataField = ViewState("DataField")
            If _dataField Is Nothing Then _dataField = ""
            Return _dataField
        End Get
        Set(ByVal Value As String)
            _dataField = Value
            ViewState("DataField") = _dataField
        End Set
    End Property

    <Category("K2"), DefaultValue(""), Editor(GetType(Design.K2SchemaBrowserTypeEditor), GetType(UITypeEditor)), Bindable(False)> _
    Public Property DataXPath() As String
        Get
            _dataXpath = ViewState("DataXPath")
            Return _dataXpath
        End Get
        Set(ByVal Value As String)
            _dataXpath = Value
            ViewState("DataXPath") = _dataXpath
        End Set
    End Property


    <Category("K2"), DefaultValue(""), Browsable(False), Bindable(False)> _
    Public Property XmlTargetNamespace() As String
        Get
            _xmlTargetNamespace = ViewState("XmlTargetNamespace")
            Return _xmlTargetNamespace
        End Get
        Set(ByVal Value As String)
            _xmlTargetNamespace = Value
            ViewState("XmlTargetNamespace") = _xmlTargetNamespace
        End Set
    End Property

    <Category("K2"), DefaultValue(""), Browsable(False), Bindable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property NodeOrder() As ArrayList
        Get
            ' When nothing is stored, a new list is returned but not put into ViewState, so
            ' changes to it are lost unless it is assigned back through the setter.
            _nodeorder = ViewState("NodeOrder")
            If _nodeorder Is Nothing Then _nodeorder = New ArrayList
            Return _nodeorder
        End Get
        Set(ByVal Value As ArrayList)
            _nodeorder = Value
            ViewState("NodeOrder") = _nodeorder
        End Set
    End Property

    <Category("K2"), DefaultValue(""), Browsable(False), Bindable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property XMLIndex() As Integer
        Get
            ' An unset entry converts to 0, so a control that was never bound points at slot 0.
            _xmlIndex = ViewState("XMLIndex")
            Return _xmlIndex
        End Get
        Set(ByVal Value As Integer)
            _xmlIndex = Value
            ViewState("XMLIndex") = _xmlIndex
        End Set
    End Property

#End Region


#Region "Control Specific"
    ''' <summary>
    ''' Only the PROCXML and ACTXML prefixes are handled. Any other prefix, a blank DataField or a
    ''' missing instance returns early and leaves the items untouched.
    ''' </summary>
    Public Sub Bind(ByVal Data As Collection)
        Dim oItemCollection As New Collection
        Dim sFieldType As String
        Dim sFieldName As String
        Dim sFieldSubType As String
        Dim oDataField As Object
        Dim oCurrentObject As K2SmartForm = Page
        Dim oProcessInstance As ProcessInstance
        Dim oActivityInstanceDestination As ActivityInstanceDestination
        Dim sDoc As String
        Dim sMetaData As String
        Dim sSchema As String
        Dim sXMLType As String
        Dim oItem As ListItem
        Dim sValue As String
        Dim bFound As Boolean = False

        For Each oDataField In Data
            If TypeOf (oDataField) Is SourceCode.K2ROM.ProcessInstance Then
                oProcessInstance = oDataField
            ElseIf TypeOf (oDataField) Is SourceCode.K2ROM.ActivityInstanceDestination Then
                oActivityInstanceDestination = oDataField
            End If
        Next

        If Not (DataField.Trim.Length > 0) Then Exit Sub

        ' DataField must look like "Prefix:Name"; a value without a colon makes the index 1 lookup
        ' throw.
        sFieldType = DataField.Split(":")(0).Trim
        sFieldName = DataField.Split(":")(1).Trim
        sFieldSubType = sFieldType.ToUpper

        Select Case sFieldSubType
            Case "PROCXML"
                If Not oProcessInstance Is Nothing Then
                    sDoc = oProcessInstance.XmlFields.Item(sFieldName).Value
                    If sDoc Is Nothing Then sDoc = ""

                    ' Controls with the same trimmed DataField share one cache slot; the first one
                    ' appends the key and the document together so their positions match.
                    If oCurrentObject.XMLDocIndex.Contains(DataField.Trim) Then
                        XMLIndex = oCurrentObject.XMLDocIndex.IndexOf(DataField.Trim)
                    Else
                        XMLIndex = oCurrentObject.XMLDocIndex.Add(DataField.Trim)
                        oCurrentObject.XMLDocuments.Add(sDoc)
                    End If

                    sSchema = oProcessInstance.XmlFields.Item(sFieldName).Schema
                    sMetaData = oProcessInstance.XmlFields.Item(sFieldName).MetaData
                    sXMLType = CheckMetaType(sMetaData)

                    ' An empty stored document is replaced with the metadata when it is non-blank,
                    ' otherwise with an empty document built from the schema.
                    If sDoc = "" Then
                        If sMetaData.Trim.Length = 0 Then
                            oCurrentObject.XMLDocuments(XMLIndex) = BuildEmptyXML(sSchema)
                        Else
                            oCurrentObject.XMLDocuments(XMLIndex) = sMetaData
                        End If
                    End If

                    XmlTargetNamespace = GetTargetNameSpace(sSchema)

                    ' NodeOrder is saved now so BuildXML can later place new elements among their
                    ' siblings.
                    NodeOrder = CreateNodeOrder(oCurrentObject.XMLDocuments(XMLIndex), DataXPath, XmlTargetNamespace)
                Else
                    Exit Sub
                End If
            Case "ACTXML"
                If Not oActivityInstanceDestination Is Nothing Then
                    sDoc = oActivityInstanceDestination.XmlFields.Item(sFieldName).Value
                    If sDoc Is Nothing Then sDoc = ""

                    If oCurrentObject.XMLDocIndex.Contains(DataField.Trim) Then
                        XMLIndex = oCurrentObject.XMLDocIndex.IndexOf(DataField.Trim)
                    Else
                        XMLIndex = oCurrentObject.XMLDocIndex.Add(DataField.Trim)
                        oCurrentObject.XMLDocuments.Add(sDoc)
                    End If

                    sSchema = oActivityInstanceDestination.XmlFields.Item(sFieldName).Schema
                    sMetaData = oActivityInstanceDestination.XmlFields.Item(sFieldName).MetaData
                    sXMLType = CheckMetaType(sMetaData)

                    If sDoc = "" Then
                        If sMetaData.Trim.Length = 0 Then
                            oCurrentObject.XMLDocuments(XMLIndex) = BuildEmptyXML(sSchema)
                        Else
                            oCurrentObject.XMLDocuments(XMLIndex) = sMetaData
                        End If
                    End If

                    XmlTargetNamespace = GetTargetNameSpace(sSchema)

                    NodeOrder = CreateNodeOrder(oCurrentObject.XMLDocuments(XMLIndex), DataXPath, XmlTargetNamespace)

                Else
                    Exit Sub
                End If

            Case Else
                Exit Sub
        End Select

        ' Selections made earlier are not cleared; matching only adds selections.
        oItemCollection = BuildData(oCurrentObject.XMLDocuments(XMLIndex), XmlTargetNamespace)
        If Enabled Then
            For Each oItem In Items
                For Each sValue In oItemCollection
                    ' Each item is compared by its Value against the text that BuildData has
                    ' already decoded.
                    If sValue = oItem.Value Then

                        oItem.Selected = True
                        bFound = True
                        Exit For
                    End If
                Next
                ' In single-selection mode, once an item has matched, bFound stays True, so the
                ' outer loop ends after that item.
                If SelectionMode = ListSelectionMode.Single And bFound = True Then Exit For
            Next
        Else
            ' The control is enabled only while selections are set, then disabled again, so it
            ' keeps its disabled state.
            Enabled = True
            For Each oItem In Items
                For Each sValue In oItemCollection
                    If sValue = oItem.Value Then

                        oItem.Selected = True
                        bFound = True
                        Exit For
                    End If
                Next
                If SelectionMode = ListSelectionMode.Single And bFound = True Then Exit For
            Next
            Enabled = False
        End If


    End Sub

    ''' <summary>
    ''' Returns the rewritten XML from BuildXML, which also writes that text into the page's
    ''' document cache.
    ''' </summary>
    Public Function GetData() As String
        Dim oItemCollection As New Collection
        Dim oItem As ListItem
        Dim xdDoc As New System.Xml.XmlDocument

        For Each oItem In Items
            If oItem.Selected Then
                ' EncodeLocalName escapes characters that are not valid in XML names, which
                ' matches the DecodeName applied in BuildData.
                oItemCollection.Add(XmlConvert.EncodeLocalName(oItem.Value))
            End If
        Next

        Return BuildXML(oItemCollection, XmlTargetNamespace)

    End Function


    Private Function BuildData(ByVal Data As String, ByVal TargetNamespace As String) As Collection
        Dim sNewPath As String
        Dim oDataNode As System.Xml.XmlNode
        Dim xdDoc As New System.Xml.XmlDocument

        ' Cutting at the last slash leaves the parent path, so "/my:root/my:colors/my:color"
        ' becomes "/my:root/my:colors". DataXPath needs at least one slash, otherwise Left gets -1
        ' and throws.
        sNewPath = Left(DataXPath, DataXPath.LastIndexOf("/"))

        Dim ChildList As XmlNodeList
        Dim oChidListNode As XmlNode
        Dim oNode As XmlNode
        Dim oCollection As New Collection

        If Data.Trim.Length > 0 Then
            ChildList = GetXMLNodeList(Data, sNewPath)

            If Not ChildList Is Nothing Then

                ' The text of every child of each matched parent is collected, including children
                ' with other names, for example "Red" and "Blue" from two my:color elements.
                For Each oChidListNode In ChildList
                    For Each oNode In oChidListNode.ChildNodes
                        oCollection.Add(XmlConvert.DecodeName(oNode.InnerText))
                    Next
                Next

            End If
        End If

        Return oCollection


    End Function

    Private Function BuildXML(ByVal Values As Collection, ByVal TargetNamespace As String) As String
        ' The last step of DataXPath, such as "my:color", names the repeating element that is
        ' removed and created again.
        Dim sPath As Array = DataXPath.Split("/")
        Dim sName As String = sPath(sPath.Length - 1)
        Dim sPathToListBoxNode As String
        Dim oNewNode As XmlNode
        Dim i As Integer
        Dim oItem As ListItem
        Dim oCurrentObject As K2SmartForm = Page
        Dim xdTypeDoc As New System.Xml.XmlDocument
        Dim oCurrentNode As XmlNode
        Dim sOptionsNodeName As String
        Dim sPrefix As String
        Dim oNameSpaceManager As XmlNamespaceManager
        Dim oNameTable As System.Xml.XmlNameTable
        Dim oNodeToAddTo As XmlNode
        Dim iNodeIndex As Integer
        Dim iNewNodeIndex As Integer
        Dim sNewNodeName As String
        Dim oSpecifiedNode As XmlNode
        Dim iStart As Integer
        Dim iEnd As Integer
        Dim iIncrement As Integer
        Dim j As Integer
        Dim sTarget As String

        sPathToListBoxNode = Left(DataXPath, DataXPath.LastIndexOf("/"))
        sTarget = oCurrentObject.XMLDocuments(XMLIndex)
        oCurrentNode = GetXMLNode(sTarget, sPathToListBoxNode)
        ' The namespace and prefix come from the parent node as it appears in the cached document,
        ' replacing the value Bind took from the schema.
        XmlTargetNamespace = oCurrentNode.NamespaceURI
        sPrefix = oCurrentNode.Prefix

        xdTypeDoc.LoadXml(sTarget)
        ' These calls find the element and a reference sibling in NodeOrder. The same index means
        ' append, a later sibling means insert before it, and an earlier sibling means insert
        ' after it.
        iNodeIndex = CommonFunctions.GetNodeIndex(NodeOrder, sName)
        iNewNodeIndex = CommonFunctions.GetSiblingNodeIndex(NodeOrder, sName)
        sNewNodeName = CommonFunctions.GetNodeFromIndex(NodeOrder, iNewNodeIndex)

        If iNewNodeIndex = iNodeIndex Then
            sOptionsNodeName = "INSERT"
        ElseIf iNewNodeIndex > iNodeIndex Then
            sOptionsNodeName = "INSERTBEFORE"
        Else
            sOptionsNodeName = "INSERTAFTER"
        End If

        'If node doesn't exist in the XML document using the schema namespace, use the targetnamespace for appending/inserting/deleting child node


        Dim sTargetNode As String


        If XmlTargetNamespace = "" Then
            oNodeToAddTo = xdTypeDoc.SelectSingleNode(sPathToListBoxNode)
            oSpecifiedNode = xdTypeDoc.SelectSingleNode(sPathToListBoxNode & "/" & sNewNodeName)
        Else
            oNameTable = xdTypeDoc.NameTable
            oNameSpaceManager = New XmlNamespaceManager(oNameTable)
            ' Registering the parent's prefix lets SelectSingleNode resolve the prefixed steps of
            ' the path.
            oNameSpaceManager.AddNamespace(sPrefix, XmlTargetNamespace)

            oNodeToAddTo = xdTypeDoc.SelectSingleNode(sPathToListBoxNode, oNameSpaceManager)
            oSpecifiedNode = xdTypeDoc.SelectSingleNode(sPathToListBoxNode & "/" & sNewNodeName, oNameSpaceManager)
            ' sName is cut to its local part, so "my:color" becomes "color"; a last step without a
            ' colon makes this lookup throw.
            sName = Split(sName, ":")(1)
        End If

        ' When the reference sibling is not in the document there is nothing to insert against, so
        ' the new elements are appended.
        If oSpecifiedNode Is Nothing Then
            sOptionsNodeName = "INSERT"
        End If

        'Loop from top of nodelist and remove matching nodes
        For i = oNodeToAddTo.ChildNodes.Count - 1 To 0 Step -1
            ' The loop runs backwards so RemoveChild does not shift positions still to be visited.
            ' With a namespace, names are compared in prefix:local form.
            If XmlTargetNamespace = "" Then
                If oNodeToAddTo.ChildNodes(i).Name = sName.Trim Then oNodeToAddTo.RemoveChild(oNodeToAddTo.ChildNodes(i))
            Else
                sTargetNode = sPrefix & ":" & sName.Trim
                If oNodeToAddTo.ChildNodes(i).Name = sTargetNode Then oNodeToAddTo.RemoveChild(oNodeToAddTo.ChildNodes(i))
            End If
        Next

        ' InsertAfter puts each node directly behind the sibling, so items are walked in reverse
        ' to keep list order. For A and B after S, B goes first to give S,B, then A to give S,A,B.
        ' InsertBefore walks forward, giving A,S and then A,B,S.
        Select Case sOptionsNodeName.ToUpper
            Case "INSERTBEFORE"
                iStart = 0
                iEnd = Items.Count - 1
                iIncrement = 1
            Case "INSERTAFTER"
                iStart = Items.Count - 1
                iEnd = 0
                iIncrement = -1
            Case Else
                iStart = 0
                iEnd = Items.Count - 1
                iIncrement = 1
        End Select

        ' With no items the range is empty in both directions, so the elements stay removed and
        ' none are added.
        For j = iStart To iEnd Step iIncrement
            oItem = Items(j)

            If oItem.Selected Then

                If XmlTargetNamespace = "" Then
                    oNewNode = xdTypeDoc.CreateElement(sName)
                    oNewNode.InnerText = XmlConvert.EncodeLocalName(oItem.Value)
                Else
                    ' New elements take the parent's prefix and namespace, so they match the names
                    ' the removal loop compared against.
                    oNewNode = xdTypeDoc.CreateElement(sPrefix, sName, XmlTargetNamespace)
                    oNewNode.InnerText = XmlConvert.EncodeLocalName(oItem.Value)
                End If
                Select Case sOptionsNodeName.ToUpper
                    Case "INSERTBEFORE"
                        oNodeToAddTo.InsertBefore(oNewNode, oSpecifiedNode)
                    Case "INSERTAFTER"
                        oNodeToAddTo.InsertAfter(oNewNode, oSpecifiedNode)
                    Case Else
                        oNodeToAddTo.AppendChild(oNewNode)
                End Select

            End If


        Next

        ' Writing back to the cache slot means later reads through the same DataField see the
        ' updated document.
        oCurrentObject.XMLDocuments(XMLIndex) = xdTypeDoc.InnerXml
        Return oCurrentObject.XMLDocuments(XMLIndex)
    End Function
#End Region


End Class
