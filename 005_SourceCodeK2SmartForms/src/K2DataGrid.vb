#Region "Imports Statements"
Imports System
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml
Imports System.Drawing.Design
Imports SourceCode.K2ROM
Imports SourceCode.K2Utilities
#End Region

''' <summary>
''' Columns are matched to XML by position: BuildDataRows and OnDataBinding pair column i with child
''' element i of a repeating node, and GetData writes children in column order. The schema-derived
''' columns must therefore come first, in the schema's child order, with the command columns after
''' them.
''' </summary>
<ToolboxData("<K2:K2DataGrid runat=server></K2:K2DataGrid>"), _
DefaultProperty("DataField")> _
Public Class K2DataGrid
    Inherits System.Web.UI.WebControls.DataGrid

#Region "Fields"
    ''' <summary>
    ''' The private fields only cache values: each property getter reloads its field from ViewState,
    ''' so the ViewState entry, not the field, is what persists between requests.
    ''' </summary>
    Private _dataField As String = ""
    Private _dataXpath As String = ""

    Private _allowAdd As Boolean
    Private _allowEdit As Boolean
    Private _allowDelete As Boolean
    Private _schema As String

    ''' <summary>
    ''' Holds the full XML text captured by OnEditCommand when a row enters edit mode;
    ''' OnCancelCommand rebinds to it so that values typed into the edit row are discarded.
    ''' </summary>
    Private _backupdata As String

    'indicates wether the control has finished the OnInit phase
    Private _initialized As Boolean

    ''' <summary>
    ''' Pixel width that AddColumn applies to both the header style and the item style of each
    ''' schema-derived BoundColumn.
    ''' </summary>
    Private Const DEFAULTWIDTH As Integer = 200
    ''' <summary>
    ''' Cursor shared by LoadXSDTree and the recursive ReadXSDElement: XPathNodes holds the
    ''' DataXPath segments and NodeIndex the next segment still to be matched against schema element
    ''' names. GetData declares locals with the same names, which hide these fields.
    ''' </summary>
    Private NodeIndex As Integer
    Private XPathNodes As Array

    Private _xmlTargetNamespace As String
    Private _datacolumns As New ArrayList
    Private _nodeorder As New ArrayList
    ''' <summary>
    ''' Position of this grid's document in the page's XMLDocuments list; grids bound to the same
    ''' DataField end up sharing one position.
    ''' </summary>
    Private _xmlIndex As Integer = 0
#End Region

#Region "Properties"
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '++++ Define standard design time properties for the ++++
    '++++ control.                                       ++++
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    <Category("K2"), _
    Bindable(False), _
    DefaultValue(""), _
    Editor(GetType(SourceCode.K2SmartForms.Design.K2DataFieldTypeEditor), GetType(UITypeEditor))> _
    Public Property DataField() As String
        Get
            ' ViewState yields Nothing for a key that was never set; it is turned into "" so
            ' callers such as Bind can call Trim without a null check.
            _dataField = ViewState("DataField")
            If _dataField Is Nothing Then
                _dataField = ""
            End If
            Return _dataField
        End Get
        Set(ByVal Value As String)
            _dataField = Value
            ViewState("DataField") = _dataField
        End Set
    End Property

    <Category("K2"), _
    Bindable(False), _
    DefaultValue(""), _
    Editor(GetType(SourceCode.K2SmartForms.Design.K2SchemaBrowserTypeEditor), GetType(UITypeEditor))> _
    Public Property DataXPath() As String
        Get
            _dataXpath = ViewState("DataXPath")
            If _dataXpath Is Nothing Then
                _dataXpath = ""
            End If
            Return _dataXpath
        End Get
        Set(ByVal Value As String)
            _dataXpath = Value
            ViewState("DataXPath") = _dataXpath
            ' Columns are rebuilt only when there is no HTTP context and OnInit has completed.
            ' Unlike the Allow setters, this setter always fetches the schema again instead of
            ' reusing a stored LinkedSchema.
            If Me.Context Is Nothing And Initialized = True Then
                LinkedSchema = CommonFunctions.GetColumnDefinition(Me)
                SetColumns(LinkedSchema)
            End If
        End Set
    End Property

    <Category("K2"), _
        Bindable(False), _
        DefaultValue(""), _
        Browsable(False)> _
        Public Property XmlTargetNamespace() As String
        Get
            _xmlTargetNamespace = ViewState("XmlTargetNamespace")
            If _xmlTargetNamespace Is Nothing Then
                _xmlTargetNamespace = ""
            End If
            Return _xmlTargetNamespace
        End Get
        Set(ByVal Value As String)
            _xmlTargetNamespace = Value
            ViewState("XmlTargetNamespace") = _xmlTargetNamespace
        End Set
    End Property

    ''' <summary>
    ''' Names of the child nodes of the repeating node as returned by GetDataColumns, qualified (for
    ''' example ns:Price) when the document uses a prefix. BuildDataRows makes one DataTable column
    ''' per entry, and AddBlankRow takes element names from it by column index.
    ''' </summary>
    <Category("K2"), Bindable(False), _
    DefaultValue(""), _
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
        Browsable(False)> Public Property DataColumns() As ArrayList
        Get
            ' When nothing is stored, a fresh empty list is returned without being saved, so items
            ' added to it are lost unless the list is assigned back through the setter.
            _datacolumns = ViewState("DataColumns")
            If _datacolumns Is Nothing Then
                _datacolumns = New ArrayList
            End If
            Return _datacolumns
        End Get
        Set(ByVal Value As ArrayList)
            _datacolumns = Value
            ViewState("DataColumns") = _datacolumns
        End Set
    End Property

    ''' <summary>
    ''' Ordering data built by CommonFunctions.CreateNodeOrder in Bind; GetData uses it to find the
    ''' repeating element's sibling and to decide whether rows go before or after that sibling.
    ''' </summary>
    <Category("K2"), Bindable(False), DefaultValue(""), _
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
        Browsable(False)> Public Property NodeOrder() As ArrayList
        Get
            _nodeorder = ViewState("NodeOrder")
            If _nodeorder Is Nothing Then
                _nodeorder = New ArrayList
            End If
            Return _nodeorder
        End Get
        Set(ByVal Value As ArrayList)
            _nodeorder = Value
            ViewState("NodeOrder") = _nodeorder
        End Set
    End Property

    ''' <summary>
    ''' Guards the column-regenerating setters: OnInit sets it to False before the base
    ''' initialization and to True after it.
    ''' </summary>
    <Category("K2"), _
    DefaultValue(GetType(Boolean), "False")> _
    Private Property Initialized() As Boolean
        Get
            ' An unset ViewState entry converts to False, so a fresh control counts as not
            ' initialized; the Allow flags read the same way.
            _initialized = ViewState("Initialized")
            Return _initialized
        End Get
        Set(ByVal Value As Boolean)
            _initialized = Value
            ViewState("Initialized") = _initialized
        End Set
    End Property

    <Category("K2"), _
    DefaultValue(""), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    Browsable(False)> _
    Public Property LinkedSchema() As String
        Get
            ' No default is substituted here, unlike DataField, so this can be Nothing; the Allow
            ' setters test for that before fetching the schema.
            _schema = ViewState("LinkedSchema")
            Return _schema
        End Get
        Set(ByVal Value As String)
            _schema = Value
            ViewState("LinkedSchema") = _schema
        End Set
    End Property

    <Category("K2"), _
    DefaultValue(GetType(Boolean), "False")> _
    Public Property AllowEdit() As Boolean
        Get
            _allowEdit = ViewState("AllowEdit")
            Return _allowEdit
        End Get
        Set(ByVal Value As Boolean)
            _allowEdit = Value
            ViewState("AllowEdit") = _allowEdit
            ' Same regeneration rule as DataXPath, but the schema is fetched only when none is
            ' stored yet; the Add and Edit command columns both depend on this flag.
            If Me.Context Is Nothing And Initialized = True Then
                If LinkedSchema Is Nothing Then
                    LinkedSchema = CommonFunctions.GetColumnDefinition(Me)
                End If
                SetColumns(LinkedSchema)
            End If
        End Set
    End Property

    <Category("K2"), _
    DefaultValue(GetType(Boolean), "False")> _
    Public Property AllowDelete() As Boolean
        Get
            _allowDelete = ViewState("AllowDelete")
            Return _allowDelete
        End Get
        Set(ByVal Value As Boolean)
            _allowDelete = Value
            ViewState("AllowDelete") = _allowDelete
            If Me.Context Is Nothing And Initialized = True Then
                If LinkedSchema Is Nothing Then
                    LinkedSchema = CommonFunctions.GetColumnDefinition(Me)
                End If
                SetColumns(LinkedSchema)
            End If
        End Set
    End Property

    <Category("K2"), _
    DefaultValue(GetType(Boolean), "False"), _
    Description("Get or Set the users right to add a row into the grid. AllowEdit has to be set to True aswell, otherwise this property will have no impact.")> _
    Public Property AllowAdd() As Boolean
        Get
            _allowAdd = ViewState("AllowAdd")
            Return _allowAdd
        End Get
        Set(ByVal Value As Boolean)
            _allowAdd = Value
            ViewState("AllowAdd") = _allowAdd
            ' SetColumns adds the Add column only inside its AllowEdit branch, which is why the
            ' description requires AllowEdit. GetData's switch from delete to add, however, checks
            ' this flag alone.
            If Me.Context Is Nothing And Initialized = True Then
                If LinkedSchema Is Nothing Then
                    LinkedSchema = CommonFunctions.GetColumnDefinition(Me)
                End If
                SetColumns(LinkedSchema)
            End If
        End Set
    End Property

    <Category("K2"), _
    DefaultValue("")> _
    Private Property BackupData() As String
        Get
            ' Stays Nothing until the first Edit command stores a snapshot; BuildDataRows treats
            ' Nothing as an empty document and shows one blank row.
            _backupdata = ViewState("BackupData")
            Return _backupdata
        End Get
        Set(ByVal Value As String)
            _backupdata = Value
            ViewState("BackupData") = _backupdata
        End Set
    End Property

    <Category("K2"), _
        DefaultValue(""), _
        Bindable(False), _
        Browsable(False), _
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property XMLIndex() As Integer
        Get
            ' Reads as 0 until Bind sets it, so an unbound grid uses the first document in the
            ' page list.
            _xmlIndex = ViewState("XMLIndex")
            Return _xmlIndex
        End Get
        Set(ByVal Value As Integer)
            _xmlIndex = Value
            ViewState("XMLIndex") = _xmlIndex
        End Set
    End Property
#End Region

#Region "Methods"
    'Bind parameters
    Public Sub Bind(ByVal Data As Collection)
        Dim FieldName As String
        Dim XPath As String
        Dim dataObj As Object
        Dim actinst As SourceCode.K2ROM.ActivityInstanceDestination
        Dim procinst As SourceCode.K2ROM.ProcessInstance
        Dim xmlstr As String = ""
        Dim MDString, MetaType As String
        Dim SmartForm As K2SmartForm
        ' The hosting page must be a K2SmartForm: this assignment converts Me.Page to that type
        ' and fails for any other page type.
        SmartForm = Me.Page

        ' Instances are picked out of the collection by type. If several of one type are present,
        ' the last one is used; a missing one leaves its variable Nothing, which makes the
        ' matching branch below do nothing.
        For Each dataObj In Data
            If TypeOf dataObj Is ProcessInstance Then
                procinst = dataObj
            ElseIf TypeOf dataObj Is ActivityInstanceDestination Then
                actinst = dataObj
            End If
        Next

        If DataField.Trim.Length > 0 Then
            'Get XPath and DataField seperated
            XPath = DataField.Split(CChar(":"))(0).Trim
            FieldName = DataField.Split(CChar(":"))(1).Trim

            'Get XML and Schema from process or activity instance and set various properties.
            Select Case XPath.ToUpper
                Case "PROCXML"
                    If Not procinst Is Nothing Then
                        xmlstr = procinst.XmlFields.Item(FieldName).Value
                        If xmlstr Is Nothing Then
                            xmlstr = ""
                        End If
                        ' XMLDocIndex and XMLDocuments are parallel lists: the key (the trimmed
                        ' DataField) and its XML are appended together, so the index that Add
                        ' returns on the key list is also the index of the text. A second grid on
                        ' the same field reuses that index and shares the document.
                        If SmartForm.XMLDocIndex.Contains(DataField.Trim) Then
                            XMLIndex = SmartForm.XMLDocIndex.IndexOf(DataField.Trim)
                        Else
                            XMLIndex = SmartForm.XMLDocIndex.Add(DataField.Trim)
                            SmartForm.XMLDocuments.Add(xmlstr)
                        End If
                        LinkedSchema = procinst.XmlFields.Item(FieldName).Schema
                        MDString = procinst.XmlFields.Item(FieldName).MetaData
                        MetaType = CommonFunctions.CheckMetaType(MDString)
                        ' An empty field value is replaced by the metadata when there is any, and
                        ' otherwise by an empty instance built from the schema.
                        If xmlstr = "" Then
                            'If the xml is empty, based upon the schema or take it from the metadata
                            If MDString.Trim.Length = 0 Then
                                SmartForm.XMLDocuments(XMLIndex) = CommonFunctions.BuildEmptyXML(LinkedSchema)
                            Else
                                SmartForm.XMLDocuments(XMLIndex) = MDString
                            End If
                        End If
                        ' The namespace and node order are taken after the stored document is
                        ' settled, because CreateNodeOrder reads the text at XMLIndex rather than
                        ' the raw field value.
                        XmlTargetNamespace = CommonFunctions.GetTargetNameSpace(LinkedSchema)
                        NodeOrder = CommonFunctions.CreateNodeOrder(SmartForm.XMLDocuments(XMLIndex), DataXPath, XmlTargetNamespace)
                    End If
                ' Same steps as the PROCXML branch, reading from the activity instance
                ' destination's XML fields.
                Case "ACTXML"
                    If Not actinst Is Nothing Then
                        xmlstr = actinst.XmlFields.Item(FieldName).Value
                        If xmlstr Is Nothing Then
                            xmlstr = ""
                        End If
                        If SmartForm.XMLDocIndex.Contains(DataField.Trim) Then
                            XMLIndex = SmartForm.XMLDocIndex.IndexOf(DataField.Trim)
                        Else
                            XMLIndex = SmartForm.XMLDocIndex.Add(DataField.Trim)
                            SmartForm.XMLDocuments.Add(xmlstr)
                        End If
                        LinkedSchema = actinst.XmlFields.Item(FieldName).Schema
                        MDString = actinst.XmlFields.Item(FieldName).MetaData
                        MetaType = CommonFunctions.CheckMetaType(MDString)
                        If xmlstr = "" Then
                            'If the xml is empty, based upon the schema or take it from the metadata
                            If MDString.Trim.Length = 0 Then
                                SmartForm.XMLDocuments(XMLIndex) = CommonFunctions.BuildEmptyXML(LinkedSchema)
                            Else
                                SmartForm.XMLDocuments(XMLIndex) = MDString
                            End If
                        End If
                        XmlTargetNamespace = CommonFunctions.GetTargetNameSpace(LinkedSchema)
                        NodeOrder = CommonFunctions.CreateNodeOrder(SmartForm.XMLDocuments(XMLIndex), DataXPath, XmlTargetNamespace)
                    End If
            End Select
        End If

        'Get DataColumns
        DataColumns = GetDataColumns(SmartForm.XMLDocuments(XMLIndex), DataXPath, XmlTargetNamespace)

        'Build the datarows
        BuildDataRows(SmartForm.XMLDocuments(XMLIndex))

        'Update all formula controls on the page
        UpdateCalculationControls()

    End Sub

    ''' <summary>
    ''' Returns the names of all child nodes of the node that GetXMLNode finds for XPath, in
    ''' document order. Any failure is rethrown as a new Exception with the same message and the
    ''' original as the inner exception.
    ''' </summary>
    Private Function GetDataColumns(ByVal XMLText As String, ByVal XPath As String, ByVal TargetNamespace As String) As ArrayList
        Dim node As XmlNode
        Dim NodeList As ArrayList
        Dim RepeatingNode As XmlNode
        Dim testdoc As XmlDocument
        Try
            NodeList = New ArrayList
            testdoc = New XmlDocument
            RepeatingNode = K2Utilities.XMLFieldMod.GetXMLNode(XMLText, XPath)
            ' node.Name is the qualified name, so prefixed documents yield entries such as
            ' "ns:Price".
            For Each node In RepeatingNode.ChildNodes
                NodeList.Add(node.Name)
            Next
            Return NodeList
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' Formula controls are searched for only inside HtmlForm controls that sit directly under the
    ''' page; the form is matched by its full type name and its tree is walked by DoCalculation.
    ''' </summary>
    Private Sub UpdateCalculationControls()
        Dim ctl As Object

        For Each ctl In Me.Page.Controls
            If ctl.GetType.ToString = "System.Web.UI.HtmlControls.HtmlForm" Then
                DoCalculation(ctl)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Depth-first walk over a late-bound control tree. Errors from HasControls or from the
    ''' recursion are swallowed, so one failing branch cannot stop the walk.
    ''' </summary>
    Private Sub DoCalculation(ByVal ParentItem As Object)
        Dim ctl As Object
        Dim ex As Exception

        For Each ctl In ParentItem.Controls
            'Do recursive call if needed to go further down the controls tree
            Try
                If ctl.HasControls Then
                    DoCalculation(ctl)
                End If
            Catch
            End Try
            'Execute calculation control when it is referring to this datagrid 
            If ctl.GetType().Name = "K2GridFormula" Then
                Try
                    If ctl.GridName = Me.ID Then
                        ctl.Calculate(Me)
                    End If
                Catch ex
                    Me.Page.Response.Write(ex.Message & "<br>")
                End Try
            End If
        Next
    End Sub
    '++++++++++++++++++++++++++++++++++++++++++++++
    '++++ Set the grid columns based on the    ++++
    '++++ Definition of the appropriate schema ++++
    '++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub SetColumns(ByVal Definition As String)
        Dim colDelete As ButtonColumn
        Dim colEdit As EditCommandColumn
        Dim XmlDoc As New XmlDocument

        Columns.Clear()

        ' Nothing becomes ""; with no schema text, only the command columns are created.
        Definition = CStr(IIf(Definition Is Nothing, "", Definition))
        If Definition <> "" Then
            LoadXSDTree(Definition)
        End If
        If AllowEdit Then
            ' The Add button is an EditCommandColumn whose edit text is "Add", so clicking it
            ' raises EditCommand just like Edit does. OnEditCommand tells the two apart by the
            ' button text.
            If AllowAdd Then
                colEdit = New EditCommandColumn
                Columns.Add(colEdit)
                colEdit.EditText = "Add"
                colEdit.UpdateText = ""
                colEdit.CancelText = ""
            End If

            colEdit = New EditCommandColumn
            colEdit.EditText = "Edit"
            colEdit.UpdateText = "Update"
            colEdit.CancelText = "Cancel"
            Columns.Add(colEdit)
        End If

        If AllowDelete Then
            ' A ButtonColumn with CommandName "Delete" makes the DataGrid raise DeleteCommand,
            ' which OnDeleteCommand handles.
            colDelete = New ButtonColumn
            Columns.Add(colDelete)
            colDelete.Text = "Delete"
            colDelete.CommandName = "Delete"
        End If
        ' Turned off so the DataTable columns bound in BuildDataRows do not produce automatic
        ' columns beside the defined ones.
        AutoGenerateColumns = False
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
    End Sub

    ''' <summary>
    ''' Initialized is False while the base OnInit runs and True afterwards, so the property setters
    ''' regenerate columns only for assignments made after initialization.
    ''' </summary>
    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        Initialized = False
        MyBase.OnInit(e)
        Initialized = True
    End Sub

    'Edit command event. It will kick off a cancel command to refresh the datagrid when the user clicks
    'on the 'add' or 'edit' button of 1 row and then likewise on another row without hitting update/cancel
    Protected Overrides Sub OnEditCommand(ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        MyBase.OnEditCommand(e)
        ' A row left in edit mode by an earlier click is cancelled first, which restores the
        ' BackupData snapshot before the new command acts.
        If Not Me.EditItemIndex = -1 Then
            Me.OnCancelCommand(e)
        End If
        ' The command source is read late-bound, and its Text decides the action, because the Add
        ' and Edit buttons raise the same command.
        Select Case e.CommandSource.Text
            Case "Edit"
                ' For Edit, GetData(All) saves the current rows and returns them as the cancel
                ' snapshot; the row is then put in edit mode and rebound. GetData treats Edit like
                ' All, since it only checks for Add and Delete.
                BackupData = GetData(K2Enum.K2GetDataType.All)
                Me.EditItemIndex = e.Item.ItemIndex
                BuildDataRows(GetData(K2Enum.K2GetDataType.Edit))
            Case "Add"
                ' For Add, GetData(Add) rewrites the rows plus one blank repeating element, which
                ' the rebind shows as a new row; EditItemIndex is not changed here.
                BuildDataRows(GetData(K2Enum.K2GetDataType.Add))
        End Select
    End Sub

    Protected Overrides Sub OnUpdateCommand(ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        MyBase.OnUpdateCommand(e)
        Me.EditItemIndex = -1
        ' Items still hold the controls from the last binding, so GetData reads the values typed
        ' into the edit row before the grid is rebound with edit mode off; formulas are
        ' recalculated afterwards.
        BuildDataRows(GetData(K2Enum.K2GetDataType.Update))
        UpdateCalculationControls()
    End Sub

    Protected Overrides Sub OnCancelCommand(ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        MyBase.OnCancelCommand(e)
        Me.EditItemIndex = -1
        ' Rebinds to the snapshot taken when editing began. The page's stored document still holds
        ' what GetData saved at that moment, and that is what OnDataBinding reads back.
        BuildDataRows(BackupData)
        UpdateCalculationControls()
    End Sub

    Protected Overrides Sub OnDeleteCommand(ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        MyBase.OnDeleteCommand(e)
        Me.EditItemIndex = -1
        ' The clicked row's ItemIndex is passed as ExcludeItem, so GetData rebuilds the XML from
        ' every row except that one.
        BuildDataRows(GetData(K2Enum.K2GetDataType.Delete, e.Item.ItemIndex))
        UpdateCalculationControls()
    End Sub

    ''' <summary>
    ''' Rebuilds this grid's repeating elements from the current Items, stores the result at
    ''' XMLIndex in the page's XMLDocuments and returns the new text. Existing repeating elements
    ''' under the parent are removed first, and one element is recreated per item, skipping the item
    ''' whose index equals ExcludeItem; for Add, a blank element ends up after them. On any error
    ''' the message is written to the response and Nothing is returned, which BuildDataRows shows as
    ''' a single blank row.
    ''' </summary>
    Public Function GetData(Optional ByVal Type As K2Enum.K2GetDataType = K2Enum.K2GetDataType.All, Optional ByVal ExcludeItem As Integer = -1) As String
        Dim LastPath As String
        Dim ourDataTypeObject As Object
        Dim ourNode As XmlNode
        Dim XMLDocumentNode As XmlNode
        Dim ColumnNode As XmlNode
        Dim curColdefinition As String
        Dim XPathNodes As Array
        Dim nodename As String
        Dim NodeIndex, SiblingNodeIndex As Integer
        Dim RepeatingNode, SiblingNode As XmlNode
        Dim NodeAction As String
        Dim NodeObject, xmlobj As Object
        Dim NamespaceManager As XmlNamespaceManager
        Dim NameTable As XmlNameTable
        Dim DG As DataGridItem
        Dim cellcount As Integer
        Dim start, iend, step_size As Integer
        Dim SiblingNodeName As String
        Dim i As Integer
        Dim XMLText As String
        Dim ActualXMLData As String
        Dim XmlDoc As New XmlDocument
        Dim SmartForm As K2SmartForm
        Dim TargetNamespacePrefix As String

        Try
            SmartForm = Me.Page
            XMLText = SmartForm.XMLDocuments(XMLIndex)
            ' With no XmlResolver, LoadXml does not fetch external resources such as DTDs.
            XmlDoc.XmlResolver = Nothing
            XmlDoc.LoadXml(XMLText)
            ' The prefix and namespace URI come from the node actually found, overriding any
            ' earlier XmlTargetNamespace value.
            RepeatingNode = K2Utilities.XMLFieldMod.GetXMLNode(XMLText, DataXPath)
            TargetNamespacePrefix = RepeatingNode.Prefix
            XmlTargetNamespace = RepeatingNode.NamespaceURI
            ' For "/Order/Items/Item" the split gives "", "Order", "Items" and "Item"; nodename
            ' becomes "Item" and LastPath "/Order/Items", the parent whose children are rewritten.
            XPathNodes = DataXPath.Split(CChar("/"))
            nodename = XPathNodes(XPathNodes.Length - 1)

            LastPath = Left(DataXPath, DataXPath.LastIndexOf("/"))
            ' When the sibling index equals the node's own index, rows are appended. A greater
            ' sibling index puts the rows before that sibling and a smaller one puts them after
            ' it, so the rebuilt rows keep their place among the parent's other children.
            NodeIndex = CommonFunctions.GetNodeIndex(NodeOrder, nodename)
            SiblingNodeIndex = CInt(CommonFunctions.GetSiblingNodeIndex(NodeOrder, nodename))
            SiblingNodeName = CommonFunctions.GetNodeFromIndex(NodeOrder, SiblingNodeIndex)
            If SiblingNodeIndex = NodeIndex Then
                NodeAction = "INSERT"
            ElseIf SiblingNodeIndex > NodeIndex Then
                NodeAction = "INSERTBEFORE"
            Else
                NodeAction = "INSERTAFTER"
            End If

            If XmlTargetNamespace = "" Then
                XMLDocumentNode = XmlDoc.SelectSingleNode(LastPath)
                SiblingNode = XmlDoc.SelectSingleNode(LastPath & "/" & SiblingNodeName)
            Else
                NameTable = XmlDoc.NameTable
                NamespaceManager = New XmlNamespaceManager(NameTable)
                ' The document's own prefix is registered so that the prefixed LastPath resolves.
                NamespaceManager.AddNamespace(TargetNamespacePrefix, XmlTargetNamespace)
                XMLDocumentNode = XmlDoc.SelectSingleNode(LastPath, NamespaceManager)
                SiblingNode = XmlDoc.SelectSingleNode(LastPath & "/" & SiblingNodeName, NamespaceManager)
                ' With a namespace, the segment must carry a prefix: "ns:Item" becomes "Item", and
                ' a segment without a colon makes the index 1 lookup throw.
                nodename = Split(nodename, ":")(1)
            End If

            ' If the sibling is not present in this document, the rows are simply appended to the
            ' parent.
            If SiblingNode Is Nothing Then
                NodeAction = "INSERT"
            End If

            'Delete all repeating nodes.
            For i = XMLDocumentNode.ChildNodes.Count - 1 To 0 Step -1
                ' The loop counts down so that RemoveChild does not shift children still to be
                ' checked. Names are compared in qualified form, such as "ns:Item", when a
                ' namespace is in use.
                If XmlTargetNamespace = "" Then
                    If XMLDocumentNode.ChildNodes(i).Name = nodename.Trim Then
                        XMLDocumentNode.RemoveChild(XMLDocumentNode.ChildNodes(i))
                    End If
                Else
                    curColdefinition = TargetNamespacePrefix & ":" & nodename.Trim
                    If XMLDocumentNode.ChildNodes(i).Name = curColdefinition Then
                        XMLDocumentNode.RemoveChild(XMLDocumentNode.ChildNodes(i))
                    End If
                End If
            Next

            ' Each InsertAfter against the same sibling S puts the new node directly after S, so
            ' items are walked in reverse to keep grid order: inserting C, then B, then A gives S,
            ' A, B, C. InsertBefore works in forward order and gives A, B, C, S.
            Select Case NodeAction.ToUpper
                Case "INSERTBEFORE"
                    start = 0
                    iend = Items.Count - 1
                    step_size = 1
                Case "INSERTAFTER"
                    start = Items.Count - 1
                    iend = 0
                    step_size = -1
                Case Else
                    start = 0
                    iend = Items.Count - 1
                    step_size = 1
            End Select

            ' Deleting the only row while AllowAdd is set turns the call into an Add, so the grid
            ' is left with one blank row instead of none.
            If Type = K2Enum.K2GetDataType.Delete And Me.AllowAdd Then
                If Items.Count - 1 = 0 Then
                    Type = K2Enum.K2GetDataType.Add
                End If
            End If

            ' For INSERTAFTER the blank element goes in first, directly after the sibling. Rows
            ' inserted afterwards all land between the sibling and the blank, so the blank ends up
            ' last: S, blank becomes S, A, B, C, blank.
            If NodeAction = "INSERTAFTER" And Type = K2Enum.K2GetDataType.Add Then
                AddBlankRow(XmlDoc, XMLDocumentNode, SiblingNode, NodeAction, DataColumns, nodename, XmlTargetNamespace, TargetNamespacePrefix)
            End If

            Try
                For i = start To iend Step step_size

                    ' With no items the bounds are 0 to -1 with step 1, or -1 to 0 with step -1,
                    ' so the loop body does not run.
                    DG = Items.Item(i)
                    If DG.ItemIndex <> ExcludeItem Then
                        If XmlTargetNamespace = "" Then
                            ourNode = XmlDoc.CreateElement(nodename)
                        Else
                            ' Mid is 1-based: for "ns:Item" IndexOf returns 2, so Mid from 4 gives
                            ' "Item"; names without a colon are kept as they are.
                            If nodename.IndexOf(":") > 0 Then
                                nodename = Mid(nodename, nodename.IndexOf(":") + 2)
                            End If
                            ourNode = XmlDoc.CreateElement(TargetNamespacePrefix, nodename, XmlTargetNamespace)
                        End If

                        For cellcount = 0 To DG.Cells.Count - 1
                            ' Cells and columns correspond by position; command columns are
                            ' neither TemplateColumn nor BoundColumn and contribute nothing to the
                            ' element.
                            ourDataTypeObject = Me.Columns.Item(cellcount)

                            If ourDataTypeObject.GetType.Name = "TemplateColumn" Or ourDataTypeObject.GetType.Name() = "BoundColumn" Then
                                If ourDataTypeObject.GetType.Name = "TemplateColumn" Then
                                    ' A template cell's element name is the column header. Its
                                    ' value comes from the recognised controls in the cell, and
                                    ' when several are present the last one wins.
                                    ActualXMLData = ourDataTypeObject.HeaderText

                                    If XmlTargetNamespace = "" Then
                                        ColumnNode = XmlDoc.CreateElement(ActualXMLData)
                                    Else
                                        If ActualXMLData.IndexOf(":") > 0 Then
                                            ActualXMLData = Mid(ActualXMLData, ActualXMLData.IndexOf(":") + 2)
                                        End If

                                        ColumnNode = XmlDoc.CreateElement(TargetNamespacePrefix, ActualXMLData, XmlTargetNamespace)
                                    End If

                                    For Each xmlobj In DG.Cells(cellcount).Controls
                                        Select Case xmlobj.GetType.Name.ToUpper
                                            Case "TEXTBOX"
                                                ColumnNode.InnerText = xmlobj.Text
                                            Case "LABEL"
                                                ' Label text was HTML-encoded in OnDataBinding, so
                                                ' it is decoded before it is stored.
                                                ColumnNode.InnerText = System.Web.HttpUtility.HtmlDecode(xmlobj.Text)
                                            Case "CHECKBOX"
                                                ColumnNode.InnerText = xmlobj.Checked.ToString
                                            Case "DROPDOWNLIST"
                                                ColumnNode.InnerText = xmlobj.SelectedItem.Value
                                            Case "CALENDAR"
                                                ColumnNode.InnerText = xmlobj.SelectedDate
                                        End Select


                                    Next
                                End If

                                If ourDataTypeObject.GetType.Name() = "BoundColumn" Then
                                    ' A bound cell's element name is the column's DataField, with
                                    ' any prefix removed in the same way.
                                    ActualXMLData = ourDataTypeObject.DataField

                                    If XmlTargetNamespace = "" Then
                                        ColumnNode = XmlDoc.CreateElement(ActualXMLData)
                                    Else
                                        If ActualXMLData.IndexOf(":") > 0 Then
                                            ActualXMLData = Mid(ActualXMLData, ActualXMLData.IndexOf(":") + 2)
                                        End If

                                        ColumnNode = XmlDoc.CreateElement(TargetNamespacePrefix, ActualXMLData, XmlTargetNamespace)
                                    End If
                                    ' In edit mode a bound cell holds a TextBox, whose text is
                                    ' taken raw. In display mode the cell text was HTML-encoded by
                                    ' OnDataBinding and is decoded here.
                                    If DG.Cells(cellcount).HasControls Then
                                        NodeObject = DG.Cells(cellcount).Controls(0)
                                        ' DataGrid renders an empty cell as "&nbsp;". It is mapped
                                        ' back to an empty string so it is never stored as element
                                        ' text.
                                        If NodeObject.Text = "&nbsp;" Then
                                            NodeObject.Text = ""
                                        End If
                                        ColumnNode.InnerText = NodeObject.Text
                                    Else
                                        If DG.Cells(cellcount).Text = "&nbsp;" Then
                                            DG.Cells(cellcount).Text = ""
                                        End If
                                        ColumnNode.InnerText = System.Web.HttpUtility.HtmlDecode(DG.Cells(cellcount).Text)
                                    End If
                                End If
                                ' The column element is appended even when no recognised control
                                ' set its text, which yields an empty element.
                                ourNode.AppendChild(ColumnNode)
                            End If

                        Next

                        Select Case NodeAction.ToUpper
                            Case "INSERTBEFORE"
                                XMLDocumentNode.InsertBefore(ourNode, SiblingNode)
                            Case "INSERTAFTER"
                                XMLDocumentNode.InsertAfter(ourNode, SiblingNode)
                            Case Else
                                XMLDocumentNode.AppendChild(ourNode)
                        End Select
                    End If
                Next
            Catch ex As Exception
                ' A failure here stops the remaining rows and is passed to the outer handler, so
                ' the partly rebuilt document is not saved.
                Throw
            End Try


            ' For INSERTBEFORE and INSERT the blank element is added after all rows, so it is
            ' again the last row.
            If NodeAction = "INSERTBEFORE" Then
                If Type = K2Enum.K2GetDataType.Add Then
                    AddBlankRow(XmlDoc, XMLDocumentNode, SiblingNode, NodeAction, DataColumns, nodename, XmlTargetNamespace, TargetNamespacePrefix)
                End If
            ElseIf NodeAction = "INSERT" Then
                If Type = K2Enum.K2GetDataType.Add Then
                    AddBlankRow(XmlDoc, XMLDocumentNode, SiblingNode, NodeAction, DataColumns, nodename, XmlTargetNamespace, TargetNamespacePrefix)
                End If
            End If
            ' Writing InnerXml back into the page list is what carries the grid's changes into the
            ' shared document; the returned string is the text just saved.
            SmartForm.XMLDocuments(XMLIndex) = XmlDoc.InnerXml
            Return CStr(SmartForm.XMLDocuments(XMLIndex))

        Catch ex As Exception
            Me.Page.Response.Write("GetData: " & ex.Message & "<br>")

        End Try
    End Function

    ''' <summary>
    ''' Creates one repeating element that holds an empty child for each TemplateColumn and
    ''' BoundColumn, and places it by NodeAction just as GetData places rows. Each child is named
    ''' from ColumnList at the same index as its column, so ColumnList index i must line up with
    ''' Columns index i.
    ''' </summary>
    Private Sub AddBlankRow(ByRef XMLDoc As XmlDocument, ByRef RootNode As XmlNode, ByRef SiblingNode As XmlNode, ByVal NodeAction As String, ByVal ColumnList As ArrayList, ByVal Itemname As String, Optional ByVal TargetNamespace As String = "", Optional ByVal NodePrefix As String = "")
        Dim XMLDocumentNode As XmlNode
        Dim objcolumn As Object
        Dim i As Integer
        Dim ActualXMLData As String
        Dim ourNode As XmlNode

        If TargetNamespace = "" Then
            ourNode = XMLDoc.CreateElement(Itemname)
        Else
            ourNode = XMLDoc.CreateElement(NodePrefix, Itemname, TargetNamespace)
        End If

        For i = 0 To Columns.Count - 1
            objcolumn = Columns(i)
            If objcolumn.GetType.Name = "TemplateColumn" Then

                ActualXMLData = CStr(ColumnList(i))
                If TargetNamespace = "" Then
                    XMLDocumentNode = XMLDoc.CreateElement(ActualXMLData)
                Else
                    ' Template column names lose any prefix in the same way as in GetData; names
                    ' without a colon are kept.
                    If ActualXMLData.IndexOf(":") > 0 Then
                        ActualXMLData = Mid(ActualXMLData, ActualXMLData.IndexOf(":") + 2)
                    End If
                    XMLDocumentNode = XMLDoc.CreateElement(NodePrefix, ActualXMLData, TargetNamespace)
                End If

                XMLDocumentNode.InnerText = ""
                ourNode.AppendChild(XMLDocumentNode)
            End If

            If objcolumn.GetType.Name = "BoundColumn" Then

                ActualXMLData = CStr(ColumnList(i))

                If TargetNamespace = "" Then
                    XMLDocumentNode = XMLDoc.CreateElement(ActualXMLData)
                Else
                    ' With a namespace, bound column names must contain a colon; the part after
                    ' the first colon is used.
                    ActualXMLData = Split(ActualXMLData, ":")(1)
                    XMLDocumentNode = XMLDoc.CreateElement(NodePrefix, ActualXMLData, TargetNamespace)
                End If

                XMLDocumentNode.InnerText = ""
                ourNode.AppendChild(XMLDocumentNode)
            End If
        Next

        Select Case NodeAction.ToUpper
            Case "INSERTBEFORE"
                RootNode.InsertBefore(ourNode, SiblingNode)
            Case "INSERTAFTER"
                RootNode.InsertAfter(ourNode, SiblingNode)
            Case Else
                RootNode.AppendChild(ourNode)
        End Select
    End Sub

    ''' <summary>
    ''' Turns XML text into a DataTable with one column per DataColumns entry and one row per node
    ''' matching DataXPath, binds it through a DataView and lets OnDataBinding fill the cell
    ''' controls. Errors are written to the response together with the failing method's name, and
    ''' the grid is then not rebound.
    ''' </summary>
    Private Sub BuildDataRows(ByVal XMLData As String)
        Dim columnItem As Object
        Dim DtTable As New Data.DataTable
        Dim DtRow As Data.DataRow
        Dim i As Integer
        Dim rootNode As XmlNode
        Dim TargetNamespacePrefix As String
        Dim NamespaceManager As XmlNamespaceManager
        Dim NameTable As XmlNameTable
        Dim NodeList As XmlNodeList
        Dim RepeatingNode As XmlNode
        Dim XmlDoc As New XmlDocument

        Try
            If XMLData Is Nothing Then
                XMLData = ""
            End If

            'Add default columns from the XSD
            For Each columnItem In DataColumns
                DtTable.Columns.Add(New Data.DataColumn(columnItem))
            Next

            ' Empty text yields one row of empty strings, so the grid still shows a row that can
            ' be edited.
            If XMLData.Trim = "" Then
                DtRow = DtTable.NewRow()
                For i = 0 To DtTable.Columns.Count - 1
                    DtRow.Item(i) = ""
                Next i
                DtTable.Rows.Add(DtRow)
            Else
                ' The first matching node supplies the prefix and namespace, and that prefix is
                ' registered so prefixed DataXPath values resolve in SelectNodes.
                rootNode = K2Utilities.XMLFieldMod.GetXMLNode(XMLData, DataXPath)
                TargetNamespacePrefix = rootNode.Prefix
                XmlTargetNamespace = rootNode.NamespaceURI
                XmlDoc.XmlResolver = Nothing
                XmlDoc.LoadXml(XMLData)
                If XmlTargetNamespace = "" Then
                    NodeList = XmlDoc.SelectNodes(DataXPath)
                Else
                    NameTable = XmlDoc.NameTable
                    NamespaceManager = New XmlNamespaceManager(NameTable)
                    NamespaceManager.AddNamespace(TargetNamespacePrefix, XmlTargetNamespace)
                    NodeList = XmlDoc.SelectNodes(DataXPath, NamespaceManager)
                End If


                For Each RepeatingNode In NodeList
                    DtRow = DtTable.NewRow()

                    ' Values go by child position: child i fills DataTable column i.
                    ' TemplateColumn cells get a placeholder 0, because OnDataBinding sets their
                    ' controls from the XML; cells for other column types are left unset.
                    For i = 0 To RepeatingNode.ChildNodes.Count - 1
                        Select Case Me.Columns.Item(i).GetType.Name
                            Case "TemplateColumn"
                                DtRow.Item(i) = 0
                            Case "BoundColumn"
                                DtRow.Item(i) = RepeatingNode.ChildNodes.Item(i).InnerText
                        End Select
                    Next i
                    DtTable.Rows.Add(DtRow)
                Next
            End If

            Dim dv As Data.DataView
            dv = New Data.DataView(DtTable)
            Me.DataSource = dv
            Me.DataBind()
        Catch ex As Exception
            Me.Page.Response.Write(ex.Message.ToString & " " & ex.TargetSite.Name)
        End Try
    End Sub

    ''' <summary>
    ''' The base call builds Items from the DataTable. Afterwards the page's stored XML is read
    ''' again, and each child value is written into the cell at the same row and column position,
    ''' which covers template controls that the DataTable cannot fill. Any exception ends this pass
    ''' silently.
    ''' </summary>
    Protected Overrides Sub OnDataBinding(ByVal e As System.EventArgs)
        Dim i, j As Integer
        Dim ValueNode As XmlNode
        Dim SmartForm As K2SmartForm
        Dim ctl As Object
        Dim RepeatingNode As XmlNodeList
        Dim RepeatingNodeCollection As XmlNode
        Dim XMLdata As String
        Dim strout As String = ""
        Dim XmlDoc As New XmlDocument
        SmartForm = Me.Page

        MyBase.OnDataBinding(e)
        Try
            ' Skipped when there is no HTTP context.
            If Not Me.Context Is Nothing Then
                XMLdata = SmartForm.XMLDocuments(XMLIndex)
                If XMLdata Is Nothing Then
                    XMLdata = ""
                End If

                If XMLdata.Length > 0 Then
                    RepeatingNode = K2Utilities.XMLFieldMod.GetXMLNodeList(XMLdata, DataXPath)

                    For j = 0 To RepeatingNode.Count - 1
                        RepeatingNodeCollection = RepeatingNode.Item(j)
                        For i = 0 To RepeatingNodeCollection.ChildNodes.Count - 1
                            ValueNode = RepeatingNodeCollection.ChildNodes.Item(i)
                            If Me.Items(j).Cells(i).HasControls Then
                                For Each ctl In Me.Items(j).Cells(i).Controls
                                    Select Case Me.Columns.Item(i).GetType.Name
                                        Case "TemplateColumn"
                                            Select Case ctl.GetType.Name.ToUpper()
                                                Case "DROPDOWNLIST"
                                                    For k As Integer = 0 To CInt(ctl.Items.Count - 1)
                                                        ' The first item whose Value equals the XML text is
                                                        ' selected; when nothing matches, the selection is
                                                        ' left as it is.
                                                        If ctl.Items(k).Value = ValueNode.InnerText Then
                                                            ctl.SelectedIndex = k
                                                            Exit For
                                                        End If
                                                    Next
                                                Case "TEXTBOX", "LABEL"
                                                    strout = ValueNode.InnerText
                                                    ' A literal "&nbsp;" in any case is treated as
                                                    ' empty. Label text is HTML-encoded, which GetData
                                                    ' reverses with HtmlDecode, while TextBox text is
                                                    ' set raw.
                                                    If strout.ToUpper = "&NBSP;" Then
                                                        strout = ""
                                                    End If
                                                    If ctl.GetType.Name.ToUpper() = "LABEL" Then strout = System.Web.HttpUtility.HtmlEncode(strout)
                                                    ctl.Text = strout

                                                Case "CHECKBOX"
                                                    strout = ValueNode.InnerText.ToUpper
                                                    ' Only "true" in any case checks the box; every
                                                    ' other value, including an empty one, clears it.
                                                    If strout = "TRUE" Then
                                                        ctl.Checked = True
                                                    Else
                                                        ctl.Checked = False
                                                    End If

                                                Case "CALENDAR"
                                                    strout = ValueNode.InnerText
                                                    ' A valid date is selected and shown; anything else
                                                    ' clears the selection and shows the current month.
                                                    If IsDate(strout) Then
                                                        ctl.SelectedDate = strout
                                                        ctl.VisibleDate = strout
                                                    Else
                                                        ctl.SelectedDate = Nothing
                                                        ctl.VisibleDate = Now()

                                                    End If
                                            End Select
                                        ' A bound cell with controls is in edit mode, so its
                                        ' TextBox receives the raw value.
                                        Case "BoundColumn"
                                            strout = ValueNode.InnerText
                                            If strout.ToUpper = "&NBSP;" Then
                                                strout = ""
                                            End If
                                            ctl.Text = strout
                                    End Select

                                Next
                            Else
                                strout = ValueNode.InnerText
                                If strout.ToUpper = "&NBSP;" Then
                                    strout = ""
                                End If
                                ' Display cells get encoded text, which GetData decodes when it
                                ' reads them back.
                                Me.Items(j).Cells(i).Text = System.Web.HttpUtility.HtmlEncode(strout)
                            End If

                        Next

                    Next

                End If
            End If
        Catch
        End Try

    End Sub

#End Region

#Region "XSD Processing"

    ''' <summary>
    ''' Adds a BoundColumn for each child of the schema element named by DataXPath, and always
    ''' returns Nothing. Top-level elements are matched against the first path segment, and each
    ''' deeper segment against the elements of an inline complex type's sequence, with
    ''' ReadXSDElement going further down; AddColumns is called when the last segment matches.
    ''' </summary>
    Public Function LoadXSDTree(ByVal XSDString As String)
        Dim sValue As String
        Dim SubParentElement As New System.Text.StringBuilder
        Dim oElement, oMainElement As System.Xml.Schema.XmlSchemaElement
        Dim oSchema As System.Xml.Schema.XmlSchema
        Dim key As String = ""
        Dim SR As IO.StringReader

        SR = New System.IO.StringReader(XSDString)
        oSchema = System.Xml.Schema.XmlSchema.Read(SR, Nothing)
        XmlTargetNamespace = CommonFunctions.GetTargetNameSpace(XSDString)
        Try
            XPathNodes = DataXPath.Split(CChar("/"))
        Catch
            Exit Function
        End Try
        ' A path with no "/" gives one segment and no columns. NodeIndex starts at 1 because a
        ' leading "/" leaves segment 0 empty: "/Order/Items/Item" splits into "", "Order", "Items"
        ' and "Item".
        If XPathNodes.Length = 1 Then Exit Function
        Try
            NodeIndex = 1
            ' Trace for that path: "Order" matches a top-level element (NodeIndex 2); "Items"
            ' matches in its sequence (NodeIndex 3, not yet the length 4), which leads to
            ' ReadXSDElement; there "Item" matches, NodeIndex reaches 4 and AddColumns runs.
            For Each oMainElement In oSchema.Items   ' each top level element 'node'
                sValue = oMainElement.Name.Trim
                If sValue = XPathNodes(NodeIndex) Then
                    Dim oComplexType As System.Xml.Schema.XmlSchemaComplexType
                    NodeIndex += 1
                    ' Only elements with an inline complex type that contains a sequence are
                    ' followed. Anything else adds no columns, and errors thrown on the way are
                    ' shown in a message box.
                    oComplexType = oMainElement.SchemaType
                    If TypeOf (oComplexType.Particle) Is System.Xml.Schema.XmlSchemaSequence Then
                        Dim oSequence As System.Xml.Schema.XmlSchemaSequence
                        oSequence = oComplexType.Particle
                        For Each oElement In oSequence.Items
                            Try
                                sValue = oElement.Name.Trim
                                ' Reading past the last segment throws, and the inner Catch turns
                                ' that into leaving the loop.
                                If XPathNodes(NodeIndex) = sValue Then
                                    NodeIndex += 1
                                    If NodeIndex = XPathNodes.Length Then
                                        AddColumns(oElement)
                                        Exit For
                                    Else
                                        ReadXSDElement(oElement, XmlTargetNamespace)
                                    End If
                                End If
                            Catch
                                Exit For
                            End Try
                        Next
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Recursive step of the schema walk: among the sequence children of oElement it looks for the
    ''' segment at NodeIndex, advances the shared cursor on each match and calls AddColumns once the
    ''' final segment is reached. Always returns Nothing.
    ''' </summary>
    Public Function ReadXSDElement(ByVal oElement As System.Xml.Schema.XmlSchemaElement, ByVal TargetNamespace As String)
        Dim ChildNode As Object
        Dim DataTypeNode As New Collection
        Dim sValue As String

        'Recursive call for another element or level
        If TypeOf (oElement.SchemaType) Is System.Xml.Schema.XmlSchemaComplexType Then
            Dim oComplexType As System.Xml.Schema.XmlSchemaComplexType
            oComplexType = oElement.SchemaType
            If TypeOf (oComplexType.Particle) Is System.Xml.Schema.XmlSchemaSequence Then
                Dim oSequence As System.Xml.Schema.XmlSchemaSequence
                oSequence = oComplexType.Particle
                For Each ChildNode In oSequence.Items
                    Dim oChildElement As System.Xml.Schema.XmlSchemaElement
                    oChildElement = ChildNode
                    sValue = oChildElement.Name.Trim
                    Try
                        If XPathNodes(NodeIndex) = sValue Then
                            NodeIndex += 1
                            If NodeIndex = XPathNodes.Length Then
                                AddColumns(oChildElement)
                                Exit For
                            Else
                                ReadXSDElement(oChildElement, TargetNamespace)
                            End If
                        End If
                    Catch
                        Exit For
                    End Try
                Next
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Adds one BoundColumn per element in the repeating element's inline sequence, in schema
    ''' order, which is the order the positional XML mapping relies on.
    ''' </summary>
    Private Sub AddColumns(ByVal oElement As System.Xml.Schema.XmlSchemaElement)
        'Add a column for each child element of the repeating element
        If TypeOf (oElement.SchemaType) Is System.Xml.Schema.XmlSchemaComplexType Then
            Dim oComplexType As System.Xml.Schema.XmlSchemaComplexType
            oComplexType = oElement.SchemaType
            If TypeOf (oComplexType.Particle) Is System.Xml.Schema.XmlSchemaSequence Then
                Dim ChildNode As System.Xml.Schema.XmlSchemaObject
                Dim oSequence As System.Xml.Schema.XmlSchemaSequence
                oSequence = oComplexType.Particle
                For Each ChildNode In oSequence.Items
                    Dim oChildElement As System.Xml.Schema.XmlSchemaElement
                    Dim ColumnName, ColumnDataField As String
                    oChildElement = ChildNode
                    If XmlTargetNamespace = "" Then
                        ColumnDataField = oChildElement.Name
                        ColumnName = oChildElement.Name
                    Else
                        ' Mid from IndexOf + 2 keeps the text after the first colon. Without a
                        ' colon IndexOf is -1, so the whole name is kept.
                        ColumnDataField = Mid(oChildElement.Name, oChildElement.Name.IndexOf(":") + 2)
                        ColumnName = oChildElement.Name
                    End If
                    ' AddColumn's first parameter becomes the header and its second the DataField,
                    ' so here the stripped name is shown as the header and the full schema name
                    ' becomes the DataField.
                    AddColumn(ColumnDataField, ColumnName)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Underscores in the header become spaces, so "Unit_Price" shows as "Unit Price", while the
    ''' DataField keeps the name unchanged. The column is added to Columns before its properties are
    ''' set.
    ''' </summary>
    Private Sub AddColumn(ByVal ColumnName As String, ByVal ColumnDataField As String)
        ColumnName = Replace(ColumnName, "_", " ")
        Dim oBoundColumn As Object

        oBoundColumn = New BoundColumn
        Columns.Add(oBoundColumn)

        With oBoundColumn
            .HeaderText = ColumnName
            .HeaderStyle.Width = New Unit(DEFAULTWIDTH, UnitType.Pixel)
            .ItemStyle.Width = New Unit(DEFAULTWIDTH, UnitType.Pixel)
            .DataField = ColumnDataField
        End With
    End Sub
#End Region

End Class
