' Lets the user pick a node path inside the XSD of a process or activity XML field and returns it
' through the XPath property. On Load, GetK2Objects resolves the running studio's solution,
' project, process and activity from the names held by ParentPage. GetSchema then reads the
' field's schema into DataSchema, and LoadXSDTree with ReadXSDElement builds the tree from it.
' SelectNode and FindNode then highlight the node matching the incoming XPath. A path is a node's
' FullPath with the DataField prefix cut off. ParentPage and DataField must be set before the form
' loads, because Load reads both.
Imports System.Xml
Imports System.Xml.Schema
Imports System.IO
Public Class frmXMLSchemaBrowser

#Region " Declarations "
    'Form property storage
    Private _xpath As String
    ''' <summary>
    ''' Source of the solution, project, process and activity names read in GetK2Objects; Load fails
    ''' if it is Nothing.
    ''' </summary>
    Private _page As K2SmartForm
    ''' <summary>
    ''' Expected as "prefix : item name", with the prefix choosing process or activity XML; it must
    ''' contain a colon or GetSchema fails. It is also the root node's text.
    ''' </summary>
    Private _datafield As String

    ''' <summary>
    ''' Filled by GetK2Objects and read by GetSchema; Nothing when any lookup level fails.
    ''' </summary>
    Private Process As K2Studio.Process
    Private Activity As K2Studio.Activity
    ''' <summary>
    ''' Stays Nothing when no schema could be read, which leaves the tree with only its root node.
    ''' </summary>
    Private DataSchema As XmlSchema
    ''' <summary>
    ''' Shared result of SelectNode and FindNode; set on the first match and checked after each
    ''' subtree to stop the search.
    ''' </summary>
    Private FoundNode As TreeNode

#End Region

#Region " Properties "
    Public Property DataField() As String
        Get
            DataField = _datafield
        End Get
        Set(ByVal Value As String)
            _datafield = Value
        End Set
    End Property

    ''' <summary>
    ''' On entry it holds the path to preselect. AfterSelect rewrites it whenever a non-root node is
    ''' selected, not only on OK.
    ''' </summary>
    Public Property XPath() As String
        Get
            XPath = _xpath
        End Get
        Set(ByVal Value As String)
            _xpath = Value
        End Set
    End Property

    Public Property ParentPage() As K2SmartForm
        Get
            ParentPage = _page
        End Get
        Set(ByVal Value As K2SmartForm)
            _page = Value
        End Set
    End Property
#End Region

#Region " Methods "
    ''' <summary>
    ''' Works down solution, project, process, activity. An empty name or a failing lookup leaves
    ''' that level Nothing, and lower levels are then not searched, so Process and Activity stay as
    ''' they were.
    ''' </summary>
    Private Sub GetK2Objects()
        Dim colSolutions As Collection
        Dim SolutionName As String = ""
        Dim ProjectName As String = ""
        Dim ProcessName As String = ""
        Dim ActvityName As String = ""

        Dim Solution As K2Studio.Solution
        Dim Project As K2Studio.Project
        ' next two can drill down
        Dim pFolder As K2Studio.ProcessFolder
        Dim i As Integer
        Dim arrThePath As String()
        Dim ProcessItem As Object

        colSolutions = New Collection

        With ParentPage
            ' IIf evaluates both branches, which is harmless here since both are plain values; a
            ' Nothing name becomes "".
            SolutionName = IIf(Not .Solution Is Nothing, .Solution, "")
            ProjectName = IIf(Not .Project Is Nothing, .Project, "")
            ProcessName = IIf(Not .Process Is Nothing, .Process, "")
            ActvityName = IIf(Not .Activity Is Nothing, .Activity, "")
        End With


        colSolutions = K2StudioROT.GetRunningK2Studio()

        If colSolutions.Count > 0 Then

            'get the solution
            Try
                If SolutionName = "" Then
                    Solution = Nothing
                Else
                    ' Collection.Item with a string looks up by key and throws when the key is
                    ' absent, hence the Try.
                    Solution = colSolutions.Item(SolutionName)
                End If
            Catch
                Solution = Nothing
            End Try

            If Not Solution Is Nothing Then
                Try
                    If ProjectName = "" Then
                        Project = Nothing
                    Else
                        Project = Solution.Projects.Item(ProjectName)
                    End If
                Catch
                    Project = Nothing
                End Try

                If Not Project Is Nothing Then
                    pFolder = Project.ProcessFolder

                    ' ProcessList is replaced before LoadProcesses runs and is searched afterwards
                    ' for the process by name.
                    CommonFunctions.ProcessList = New Collection
                    ' A process name with backslashes is a folder path. For "A\B\Proc" the loop
                    ' walks folders A then B from the project's ProcessFolder, and "Proc" becomes
                    ' the name to match. A missing folder exits with Process unset.
                    If InStr(ProcessName, "\") > 0 Then
                        'get processpath from Project node
                        arrThePath = ProcessName.Split("\")
                        Try
                            For i = 0 To arrThePath.Length - 2
                                pFolder = pFolder.ProcessFolders.Item(arrThePath(i))
                            Next
                        Catch
                            Exit Sub
                        End Try
                        'call function to get processes
                        CommonFunctions.LoadProcesses(pFolder)
                        ProcessName = arrThePath(arrThePath.Length - 1)
                    Else
                        'call method to load processes
                        CommonFunctions.LoadProcesses(pFolder)
                    End If


                    If Not CommonFunctions.ProcessList Is Nothing Then
                        For Each ProcessItem In CommonFunctions.ProcessList
                            ' Late-bound name comparison. The loop does not stop on a match, so
                            ' the last process with that name wins.
                            If ProcessItem.name = ProcessName Then
                                Process = ProcessItem
                                If ActvityName = "" Then
                                    Activity = Nothing
                                Else
                                    Try
                                        ' An activity lookup failure is reported to the user and
                                        ' ends the lookup, leaving Activity Nothing.
                                        Activity = Process.Activities.Item(ActvityName)
                                    Catch
                                        Activity = Nothing
                                        MsgBox("Could not load activity data for " & ActvityName & ".")
                                        Exit Sub
                                    End Try
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Splits DataField at the colon, trims both parts and upper-cases the prefix. "ActXml : Order"
    ''' gives prefix "ACTXML" and item "Order". Only the two XML prefixes produce a schema. The
    ''' three data prefixes clear DataSchema, and an unknown prefix leaves it untouched.
    ''' </summary>
    Private Sub GetSchema()
        Dim dataitem As String = DataField
        Dim ObjectName As String
        Dim ItemName As String
        Dim SchemaText As StringReader
        Dim SchemaText2 As StringReader
        Dim xt As String


        'Get the clean object name
        ObjectName = dataitem.Split(":")(0).Trim
        ItemName = DataField.Split(":")(1).Trim

        xt = ObjectName.ToUpper
        Select Case xt
            Case "PROCXML"
                'get schema stored for that field
                If Not Process Is Nothing Then
                    Try
                        SchemaText = New StringReader(Process.XmlFields.Item(ItemName).Schema)

                        ' With no validation handler, an invalid schema throws, and the Catch
                        ' turns that into Nothing.
                        DataSchema = XmlSchema.Read(SchemaText, Nothing)
                    Catch
                        DataSchema = Nothing
                    End Try
                Else
                    DataSchema = Nothing
                End If


            Case "ACTXML"
                'get schema stored for that field
                If Not Activity Is Nothing Then
                    Try
                        SchemaText2 = New StringReader(Activity.XmlFields.Item(ItemName).Schema)

                        DataSchema = XmlSchema.Read(SchemaText2, Nothing)
                    Catch
                        DataSchema = Nothing
                    End Try
                Else
                    DataSchema = Nothing
                End If

            Case "PROCDATA", "ACTDATA", "PROC"
                DataSchema = Nothing

        End Select


    End Sub

    ''' <summary>
    ''' The root node is tagged "ROOT", which AfterSelect and cmdOK_Click use to refuse it. Every
    ''' top-level schema item is cast to an element; items that are not elements throw on the cast
    ''' and are skipped by the empty Catch.
    ''' </summary>
    Private Sub LoadXSDTree()
        Dim mRootNode As System.Windows.Forms.TreeNode
        Dim field As System.Xml.Schema.XmlSchemaObject
        Dim element As XmlSchemaElement
        Dim TempNode As TreeNode
        mRootNode = tvSchema.Nodes.Add(DataField)
        mRootNode.Tag = "ROOT"
        mRootNode.ImageIndex = 2
        mRootNode.SelectedImageIndex = 2

        If Not DataSchema Is Nothing Then
            For Each field In DataSchema.Items
                Try

                    element = field
                    If Not element.Name = "" Then
                        TempNode = mRootNode.Nodes.Add(element.Name)
                    End If
                    TempNode.ImageIndex = 0
                    TempNode.SelectedImageIndex = 1

                    ReadXSDElement(element, TempNode)
                Catch
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Recurses only into inline complex types whose particle is a sequence or a choice. Elements
    ''' using a named type or a ref have no inline SchemaType and end as leaves. Attributes and
    ''' other particle kinds add no nodes.
    ''' </summary>
    Private Sub ReadXSDElement(ByVal oElement As XmlSchemaElement, ByVal oTreeNode As System.Windows.Forms.TreeNode)
        Dim xsdct As XmlSchemaComplexType
        Dim xsdObj As XmlSchemaObject
        Dim xsds As XmlSchemaSequence
        Dim TempNode As TreeNode
        Dim xsde As XmlSchemaElement

        If TypeOf oElement.SchemaType Is XmlSchemaComplexType Then
            'display sequence items
            xsdct = oElement.SchemaType
            ' Image indices follow the order of the icons added in New: 3 and 4 are the closed and
            ' open node icons, 5 marks child elements.
            oTreeNode.ImageIndex = 3
            oTreeNode.SelectedImageIndex = 4

            If TypeOf xsdct.Particle Is XmlSchemaSequence Then
                xsds = xsdct.Particle
                For Each xsdObj In xsds.Items
                    If TypeOf xsdObj Is XmlSchemaElement Then
                        xsde = xsdObj
                        If Not xsde.Name = "" Then
                            TempNode = oTreeNode.Nodes.Add(xsde.Name)
                        Else
                            ' A ref element has an empty Name, so the referenced element's local
                            ' name labels the node.
                            TempNode = oTreeNode.Nodes.Add(xsde.RefName.Name)
                        End If
                        TempNode.ImageIndex = 5
                        TempNode.SelectedImageIndex = 5
                        ReadXSDElement(xsde, TempNode)
                    End If
                Next
            ElseIf TypeOf xsdct.Particle Is XmlSchemaChoice Then
                Dim xsds2 As XmlSchemaChoice
                xsds2 = xsdct.Particle
                Dim xsde2 As XmlSchemaElement
                For Each xsdObj In xsds2.Items
                    If TypeOf xsdObj Is XmlSchemaElement Then
                        xsde2 = xsdObj
                        If Not xsde2.Name = "" Then
                            TempNode = oTreeNode.Nodes.Add(xsde2.Name)
                        Else
                            TempNode = oTreeNode.Nodes.Add(xsde2.RefName.Name)
                        End If
                        TempNode.ImageIndex = 5
                        TempNode.SelectedImageIndex = 5
                        ReadXSDElement(xsde2, TempNode)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Compares each node's FullPath, minus the DataField characters, with the wanted path. Cutting
    ''' there keeps the separator after the root, so the values begin with the tree's PathSeparator.
    ''' An empty or Nothing path equals the root's remainder "", so it selects the root.
    ''' </summary>
    Private Sub SelectNode(ByVal ThisXPath As String)
        Dim TempNode As TreeNode
        tvSchema.Select()
        For Each TempNode In tvSchema.Nodes
            If Mid(TempNode.FullPath, Len(DataField) + 1) = ThisXPath Then
                TempNode.TreeView.SelectedNode = TempNode
                TempNode.Expand()
                FoundNode = TempNode
                Exit For
            End If
            ' Searches the node's whole subtree depth-first; a match there ends the outer loop
            ' with this top node expanded.
            FindNode(TempNode, ThisXPath)
            If Not FoundNode Is Nothing Then
                TempNode.Expand()
                Exit For
            End If
        Next
        If Not FoundNode Is Nothing Then
            tvSchema.SelectedNode = FoundNode
            tvSchema.SelectedNode.Expand()
        End If
    End Sub

    ''' <summary>
    ''' Depth-first and pre-order, so the first matching node in display order is the one kept in
    ''' FoundNode.
    ''' </summary>
    Private Sub FindNode(ByVal Node As TreeNode, ByVal ThisXPath As String)
        Dim TempNode As TreeNode
        For Each TempNode In Node.Nodes
            If Mid(TempNode.FullPath, Len(DataField) + 1) = ThisXPath Then
                TempNode.TreeView.SelectedNode = TempNode
                FoundNode = TempNode
                Exit For
            End If
            FindNode(TempNode, ThisXPath)
            If Not FoundNode Is Nothing Then
                Exit For
            End If
        Next
    End Sub

#End Region


#Region " Events "
    Private Sub frmXMLSchemaBrowser_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Connect to K2 Studio either running or not running

        GetK2Objects()
        GetSchema()

        LoadXSDTree()

        'select the node
        SelectNode(XPath)
    End Sub

    Private Sub tvSchema_AfterExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        'Select the treenode
        tvSchema.SelectedNode = e.Node
    End Sub

    ''' <summary>
    ''' Keeps XPath in step with the selection and disables OK for the root, whose path remainder
    ''' would be empty.
    ''' </summary>
    Private Sub tvSchema_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) _
        Handles tvSchema.AfterSelect
        'Show the total path of the selected node
        If tvSchema.SelectedNode.Tag = "ROOT" Then
            'Cannot select the root
            cmdOK.Enabled = False
        Else
            'Get the xpath, include the / between root & the other nodes
            XPath = Mid(tvSchema.SelectedNode.FullPath, Len(DataField) + 1)
            cmdOK.Enabled = True
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        'Close the form returning the selected path
        Dim NodeType As String
        ' Only the root has a Tag, so every other node has Nothing, which falls through to Case
        ' Else.
        NodeType = tvSchema.SelectedNode.Tag
        Select Case NodeType
            Case "ROOT"
                'Cannot select the root
            Case Else
                ' Recomputed from the current selection, so the returned path matches the node
                ' that is highlighted when OK is pressed.
                XPath = Mid(tvSchema.SelectedNode.FullPath, Len(DataField) + 1)
                DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
        End Select

    End Sub

    Private Sub tvSchema_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvSchema.DoubleClick
        ' Double-clicking acts as OK; on the root nothing happens because cmdOK_Click ignores it.
        cmdOK_Click(tvSchema, System.EventArgs.Empty)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Callers can tell a cancel from an accepted path by DialogResult, since XPath may already
        ' have changed during selection.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Dim ilc As ImageList.ImageCollection = imlSchema.Images
        ' Icons are embedded resources found by name relative to this form's type. Adding them in
        ' this order fixes indices 0 to 5, which the tree-building methods use as numbers.
        ilc.Add(New Drawing.Icon(Me.GetType(), "xml-root_closed.ico"))
        ilc.Add(New Drawing.Icon(Me.GetType(), "xml-root_open.ico"))
        ilc.Add(New Drawing.Icon(Me.GetType(), "xml field.ico"))
        ilc.Add(New Drawing.Icon(Me.GetType(), "xml_node1_closed.ico"))
        ilc.Add(New Drawing.Icon(Me.GetType(), "xml_node1_open.ico"))
        ilc.Add(New Drawing.Icon(Me.GetType(), "xml-root.ico"))
    End Sub

End Class
