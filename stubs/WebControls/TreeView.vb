' Stand-in for the IE web-controls TreeView (Microsoft.Web.UI.WebControls), an outside library no
' registry serves. It has the members the smart forms' document attachment control calls: a
' WebControl that renders its nested nodes as HTML and raises SelectedIndexChange and Expand when
' a node's text or its plus sign posts back (__doPostBack through IPostBackEventHandler). The nodes
' and the selected index are kept in view state, so a tree filled on one request is there on the next.
'
' A node index is the node's place at each level from the top, joined by dots: "0" is the first
' top node, "0.2" its third child.
Namespace Microsoft.Web.UI.WebControls

    ' When a node shows a plus sign: Auto when it has child nodes, Always even before it has any.
    Public Enum ExpandableValue
        Auto
        Always
    End Enum

    Public Class TreeViewSelectEventArgs
        Inherits EventArgs
        Private ReadOnly _oldNode As String
        Private ReadOnly _newNode As String

        Public Sub New(ByVal OldNode As String, ByVal NewNode As String)
            _oldNode = OldNode
            _newNode = NewNode
        End Sub

        Public ReadOnly Property OldNode() As String
            Get
                Return _oldNode
            End Get
        End Property

        Public ReadOnly Property NewNode() As String
            Get
                Return _newNode
            End Get
        End Property
    End Class

    Public Class TreeViewClickEventArgs
        Inherits EventArgs
        Private ReadOnly _node As String

        Public Sub New(ByVal Node As String)
            _node = Node
        End Sub

        Public ReadOnly Property Node() As String
            Get
                Return _node
            End Get
        End Property
    End Class

    ' Inline CSS properties given to every node's text, written as one style attribute. A name
    ' added again replaces its value.
    Public Class CssCollection
        Private ReadOnly _values As New System.Collections.Specialized.NameValueCollection

        Public Sub Add(ByVal Name As String, ByVal Value As String)
            _values(Name) = Value
        End Sub

        Public Overrides Function ToString() As String
            Dim sStyle As String = ""
            For Each sName As String In _values.AllKeys
                sStyle &= sName & ":" & _values(sName) & ";"
            Next
            Return sStyle
        End Function
    End Class

    Public Class TreeNodeCollection
        Private ReadOnly _nodes As New List(Of TreeNode)
        Private ReadOnly _tree As TreeView

        ' Tree is the owning TreeView for its top level, Nothing for a node's children.
        Friend Sub New(ByVal Tree As TreeView)
            _tree = Tree
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return _nodes.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As TreeNode
            Get
                Return _nodes(Index)
            End Get
        End Property

        Public Sub Add(ByVal Node As TreeNode)
            _nodes.Add(Node)
        End Sub

        ' Clearing the top level also sets the tree's selection back to the first node.
        Public Sub Clear()
            _nodes.Clear()
            If Not _tree Is Nothing Then _tree.SelectedNodeIndex = "0"
        End Sub
    End Class

    Public Class TreeNode
        Private ReadOnly _nodes As New TreeNodeCollection(Nothing)
        Private _text As String = ""
        Private _nodeData As String = ""
        Private _imageUrl As String = ""
        Private _selectedImageUrl As String = ""
        Private _expandable As ExpandableValue = ExpandableValue.Auto
        Private _expanded As Boolean

        Public ReadOnly Property Nodes() As TreeNodeCollection
            Get
                Return _nodes
            End Get
        End Property

        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal Value As String)
                _text = Value
            End Set
        End Property

        ' Text the page keeps with the node; never shown.
        Public Property NodeData() As String
            Get
                Return _nodeData
            End Get
            Set(ByVal Value As String)
                _nodeData = Value
            End Set
        End Property

        Public Property ImageUrl() As String
            Get
                Return _imageUrl
            End Get
            Set(ByVal Value As String)
                _imageUrl = Value
            End Set
        End Property

        Public Property SelectedImageUrl() As String
            Get
                Return _selectedImageUrl
            End Get
            Set(ByVal Value As String)
                _selectedImageUrl = Value
            End Set
        End Property

        Public Property Expandable() As ExpandableValue
            Get
                Return _expandable
            End Get
            Set(ByVal Value As ExpandableValue)
                _expandable = Value
            End Set
        End Property

        Public Property Expanded() As Boolean
            Get
                Return _expanded
            End Get
            Set(ByVal Value As Boolean)
                _expanded = Value
            End Set
        End Property

        ' The node and its children as plain arrays, which view state can hold.
        Friend Function SaveState() As Object
            Dim oChildren(_nodes.Count - 1) As Object
            Dim i As Integer
            For i = 0 To _nodes.Count - 1
                oChildren(i) = _nodes(i).SaveState()
            Next
            Return New Object() {_text, _nodeData, _imageUrl, _selectedImageUrl, CInt(_expandable), _expanded, oChildren}
        End Function

        Friend Shared Function FromState(ByVal State As Object) As TreeNode
            Dim oState() As Object = State
            Dim oNode As New TreeNode
            With oNode
                .Text = oState(0)
                .NodeData = oState(1)
                .ImageUrl = oState(2)
                .SelectedImageUrl = oState(3)
                .Expandable = oState(4)
                .Expanded = oState(5)
                For Each oChild As Object In oState(6)
                    .Nodes.Add(FromState(oChild))
                Next
            End With
            Return oNode
        End Function
    End Class

    Public Class TreeView
        Inherits System.Web.UI.WebControls.WebControl
        Implements IPostBackEventHandler

        Private ReadOnly _nodes As TreeNodeCollection
        Private ReadOnly _defaultStyle As New CssCollection
        Private _selectedNodeIndex As String = "0"
        Private _autoPostBack As Boolean
        Private _selectExpands As Boolean
        Private _showLines As Boolean

        ' Raised whenever a node's text is clicked (AutoPostBack), also when it was already selected.
        Public Event SelectedIndexChange(ByVal sender As Object, ByVal e As TreeViewSelectEventArgs)
        ' Raised when a node's plus sign is clicked; the selection is left as it is.
        Public Event Expand(ByVal sender As Object, ByVal e As TreeViewClickEventArgs)

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
            _nodes = New TreeNodeCollection(Me)
        End Sub

        Public ReadOnly Property Nodes() As TreeNodeCollection
            Get
                Return _nodes
            End Get
        End Property

        Public ReadOnly Property DefaultStyle() As CssCollection
            Get
                Return _defaultStyle
            End Get
        End Property

        Public Property SelectedNodeIndex() As String
            Get
                Return _selectedNodeIndex
            End Get
            Set(ByVal Value As String)
                _selectedNodeIndex = Value
            End Set
        End Property

        ' Without it a node's text is not a link: selecting needs a postback here.
        Public Property AutoPostBack() As Boolean
            Get
                Return _autoPostBack
            End Get
            Set(ByVal Value As Boolean)
                _autoPostBack = Value
            End Set
        End Property

        ' Selecting a node also expands it.
        Public Property SelectExpands() As Boolean
            Get
                Return _selectExpands
            End Get
            Set(ByVal Value As Boolean)
                _selectExpands = Value
            End Set
        End Property

        ' Draws a dotted line down the left of each level of child nodes.
        Public Property ShowLines() As Boolean
            Get
                Return _showLines
            End Get
            Set(ByVal Value As Boolean)
                _showLines = Value
            End Set
        End Property

        ' The node at a dotted index such as "0.2", or Nothing when there is none.
        Public Function GetNodeFromIndex(ByVal Index As String) As TreeNode
            Dim oNodes As TreeNodeCollection = _nodes
            Dim oNode As TreeNode = Nothing
            Dim iPlace As Integer
            If Index Is Nothing OrElse Index = "" Then Return Nothing
            For Each sPlace As String In Index.Split("."c)
                If Not Integer.TryParse(sPlace, iPlace) OrElse iPlace < 0 OrElse iPlace >= oNodes.Count Then Return Nothing
                oNode = oNodes(iPlace)
                oNodes = oNode.Nodes
            Next
            Return oNode
        End Function

        ' The argument is "s:" (select), "e:" (expand) or "c:" (collapse) and a node index.
        Public Sub RaisePostBackEvent(ByVal eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            If eventArgument Is Nothing OrElse eventArgument.Length < 3 Then Exit Sub
            Dim sIndex As String = eventArgument.Substring(2)
            Dim oNode As TreeNode = GetNodeFromIndex(sIndex)
            If oNode Is Nothing Then Exit Sub
            Select Case eventArgument.Substring(0, 2)
                Case "s:"
                    Dim sOldIndex As String = _selectedNodeIndex
                    _selectedNodeIndex = sIndex
                    If _selectExpands Then oNode.Expanded = True
                    RaiseEvent SelectedIndexChange(Me, New TreeViewSelectEventArgs(sOldIndex, sIndex))
                Case "e:"
                    oNode.Expanded = True
                    RaiseEvent Expand(Me, New TreeViewClickEventArgs(sIndex))
                Case "c:"
                    oNode.Expanded = False
            End Select
        End Sub

        Protected Overrides Function SaveViewState() As Object
            Dim oNodes(_nodes.Count - 1) As Object
            Dim i As Integer
            For i = 0 To _nodes.Count - 1
                oNodes(i) = _nodes(i).SaveState()
            Next
            Return New Object() {MyBase.SaveViewState(), oNodes, _selectedNodeIndex}
        End Function

        Protected Overrides Sub LoadViewState(ByVal savedState As Object)
            Dim oState() As Object = savedState
            If oState Is Nothing Then Exit Sub
            MyBase.LoadViewState(oState(0))
            _nodes.Clear()
            For Each oNode As Object In oState(1)
                _nodes.Add(TreeNode.FromState(oNode))
            Next
            _selectedNodeIndex = oState(2)
        End Sub

        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            MyBase.OnPreRender(e)
            ' Makes the page write its __doPostBack script.
            If Not Page Is Nothing Then Page.ClientScript.GetPostBackEventReference(Me, "")
        End Sub

        Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
            MyBase.AddAttributesToRender(writer)
            writer.AddStyleAttribute("overflow", "auto")
        End Sub

        Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
            RenderNodes(writer, _nodes, "")
        End Sub

        ' One div per node: its plus or minus sign, image and text, then its children when expanded.
        Private Sub RenderNodes(ByVal writer As HtmlTextWriter, ByVal oNodes As TreeNodeCollection, ByVal sParentIndex As String)
            Dim i As Integer
            For i = 0 To oNodes.Count - 1
                Dim oNode As TreeNode = oNodes(i)
                Dim sIndex As String = IIf(sParentIndex = "", "", sParentIndex & ".") & i
                Dim bSelected As Boolean = (sIndex = _selectedNodeIndex)
                writer.AddStyleAttribute("white-space", "nowrap")
                writer.RenderBeginTag(HtmlTextWriterTag.Div)

                writer.AddStyleAttribute("font-family", "monospace")
                writer.AddStyleAttribute("text-decoration", "none")
                If oNode.Nodes.Count > 0 OrElse (oNode.Expandable = ExpandableValue.Always AndAlso Not oNode.Expanded) Then
                    RenderLink(writer, IIf(oNode.Expanded, "c:", "e:") & sIndex, IIf(oNode.Expanded, "[-]", "[+]"), True)
                Else
                    RenderLink(writer, "", "&nbsp;&nbsp;&nbsp;", False)
                End If

                Dim sImage As String = IIf(bSelected AndAlso oNode.SelectedImageUrl <> "", oNode.SelectedImageUrl, oNode.ImageUrl)
                If sImage <> "" Then
                    writer.AddAttribute(HtmlTextWriterAttribute.Src, ResolveClientUrl(sImage))
                    writer.AddAttribute(HtmlTextWriterAttribute.Alt, "")
                    writer.AddStyleAttribute("vertical-align", "middle")
                    writer.RenderBeginTag(HtmlTextWriterTag.Img)
                    writer.RenderEndTag()
                End If

                writer.AddAttribute(HtmlTextWriterAttribute.Style, _defaultStyle.ToString() & IIf(bSelected, "background-color:highlight;color:highlighttext;", ""))
                RenderLink(writer, "s:" & sIndex, HttpUtility.HtmlEncode(oNode.Text), _autoPostBack)

                If oNode.Expanded AndAlso oNode.Nodes.Count > 0 Then
                    writer.AddStyleAttribute("margin-left", "8px")
                    writer.AddStyleAttribute("padding-left", "8px")
                    If _showLines Then writer.AddStyleAttribute("border-left", "1px dotted gray")
                    writer.RenderBeginTag(HtmlTextWriterTag.Div)
                    RenderNodes(writer, oNode.Nodes, sIndex)
                    writer.RenderEndTag()
                End If
                writer.RenderEndTag()
            Next
        End Sub

        ' A link that posts sArgument back, or a plain span when the tree is disabled or bLink is off.
        ' The style attributes already added go on the link or span.
        Private Sub RenderLink(ByVal writer As HtmlTextWriter, ByVal sArgument As String, ByVal sHtml As String, ByVal bLink As Boolean)
            If bLink AndAlso Enabled AndAlso Not Page Is Nothing Then
                writer.AddAttribute(HtmlTextWriterAttribute.Href, Page.ClientScript.GetPostBackClientHyperlink(Me, sArgument))
                writer.RenderBeginTag(HtmlTextWriterTag.A)
            Else
                writer.RenderBeginTag(HtmlTextWriterTag.Span)
            End If
            writer.Write(sHtml)
            writer.RenderEndTag()
        End Sub

    End Class

End Namespace
