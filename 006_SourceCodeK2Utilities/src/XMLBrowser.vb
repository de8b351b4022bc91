''' <summary>
''' A modal dialog that lets the user pick a leaf node from a tree and hands back that node's path,
''' with slashes as separators, in the public XPath field. On load the tree is filled from the
''' schema string through XMLObject, or, when no schema was given, with a single Root node; any
''' default path is then expanded and selected. Mouse-down and after-select events keep selectedNode
''' current and enable OK only for nodes without children. OK and a double-click both convert that
''' node's FullPath and close the dialog with DialogResult.OK, after which the caller reads XPath.
''' </summary>
Public Class XMLBrowser

    Public Sub New(ByVal XMLSchema As String, Optional ByVal lDefaultXPath As String = "")
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Load reads both values, so they take effect only if set here before the form is shown.
        Me.XMLSchema = XMLSchema
        DefaultXPath = lDefaultXPath.Trim
        'Add any initialization after the InitializeComponent() call

    End Sub

    Private XMLSchema As String = ""
    Private DefaultXPath As String = ""
    Public XPath As String = ""
    ''' <summary>
    ''' Starts as an unattached node rather than Nothing, so the Nothing checks below only trip
    ''' after GetNodeAt misses.
    ''' </summary>
    Private selectedNode As New System.Windows.Forms.TreeNode
    Private PrevSelectedNode As New System.Windows.Forms.TreeNode
    Private oXMLObject As New XMLObject
    Private xMouse As Long
    Private yMouse As Long
    Private Sub DataViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The default path is applied only when a schema was loaded, not for the fallback
            ' tree.
            If XMLSchema.Length > 0 Then
                Call oXMLObject.LoadXSDTree(XMLSchema, DataTree)
                If DefaultXPath.Trim.Length > 0 Then
                    GotoDefaultNode(DefaultXPath.Trim)
                End If
            Else
                Call LoadMainTree()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try

    End Sub
#Region "Tree"
    '***************************************************************
    '   Populate the main tree
    '***************************************************************
    Public Sub LoadMainTree()
        Try

            Dim xnSchemaDefinitionNode As System.Windows.Forms.TreeNode
            Dim xnNode As System.Windows.Forms.TreeNode
            Dim xnSubNode As System.Windows.Forms.TreeNode
            Dim xnDataNode As System.Windows.Forms.TreeNode

            'Create XML Document
            Dim xDoc As New System.Xml.XmlDocument
            Dim xDataRoot As System.Xml.XmlNode

            ''Add the root schema node
            xnDataNode = DataTree.Nodes.Add("Root")
            ' Each node's Tag holds an XMLObject describing its data type; the fallback root is
            ' typed as a string.
            Dim oXMLObject As New XMLObject
            oXMLObject.DataType = XMLObject.DataTypeEnum.dString
            xnDataNode.Tag = oXMLObject
            xnDataNode.ImageIndex = 0
            DataTree.Refresh()

            xnDataNode = Nothing
            xnSchemaDefinitionNode = Nothing
            xnNode = Nothing
            xnSubNode = Nothing

            xDoc = Nothing
            xDataRoot = Nothing


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try

    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            ' selectedNode is Nothing only after a mouse-down that hit no node, and that case also
            ' disables OK.
            If Not IsNothing(selectedNode) Then
                XPath = FormatXPath(selectedNode.FullPath)
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    Private Sub DataTree_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataTree.MouseDown
        Try

            ' GetNodeAt takes client coordinates, which MouseEventArgs already supplies, and
            ' returns Nothing when the point is on empty space.
            selectedNode = DataTree.GetNodeAt(New Point(e.X, e.Y))
            If selectedNode Is Nothing Then 'If no node was hit then disable OK
                cmdOK.Enabled = False
                Exit Sub
            End If
            ' GetNodeCount(False) counts only direct children, so any node with children is
            ' rejected as a result even though it stays selected in the tree.
            If selectedNode.GetNodeCount(False) > 0 Then 'If the selected node has child then re-select the old one
                selectedNode.TreeView.SelectedNode = selectedNode
                cmdOK.Enabled = False
                Exit Sub
            End If
            cmdOK.Enabled = True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

#End Region
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DataTree_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataTree.DoubleClick
        Try

            ' No hit test of its own: it relies on selectedNode having been set by the MouseDown
            ' that precedes the double-click.
            If selectedNode Is Nothing Then 'If no node was hit then disable OK
                cmdOK.Enabled = False
                Exit Sub
            End If
            If selectedNode.GetNodeCount(False) > 0 Then 'If the selected node has child then re-select the old one
                selectedNode.TreeView.SelectedNode = selectedNode
                cmdOK.Enabled = False
                Exit Sub
            End If

            XPath = FormatXPath(selectedNode.FullPath)
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub
    Public Function FormatXPath(ByVal lXPath As String) As String
        ' FullPath joins node texts with the tree's PathSeparator, backslash by default; for
        ' example "Root\Order\Id" becomes "Root/Order/Id".
        Return lXPath.Replace("\", "/")
    End Function

    Private Sub DataTree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles DataTree.AfterSelect
        ' Keeps the selected icon the same as the normal one, so selecting a node does not swap
        ' its image.
        DataTree.SelectedNode.SelectedImageIndex = DataTree.SelectedNode.ImageIndex
        Try
            selectedNode = e.Node
            If selectedNode Is Nothing Then 'If the selected node is nothing then re-select the old one
                selectedNode.TreeView.SelectedNode = selectedNode
                cmdOK.Enabled = False
                Exit Sub
            End If
            ' Enables OK only for leaves, matching the rule used on mouse-down.
            cmdOK.Enabled = (selectedNode.GetNodeCount(False) = 0)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try

    End Sub
    Public Sub GotoDefaultNode(ByVal strDefaultXPath As String)
        FindNode(strDefaultXPath)
    End Sub
    ''' <summary>
    ''' Splits the path at its first slash into this level's name and the remainder, matches
    ''' children ignoring case and surrounding spaces, and recurses into each match. Tracing
    ''' "Root/Order/Id": "Root" is matched among top-level nodes with "Order/Id" left, then "Order"
    ''' with "Id" left, and "Id" with nothing left is expanded and selected. Every matching sibling
    ''' is followed, so with duplicates the last one reached ends up selected. No value is returned.
    ''' </summary>
    Public Function FindNode(ByVal strXPath As String, Optional ByVal oStartNode As System.Windows.Forms.TreeNode = Nothing)
        Try
            Dim oChildNode As Windows.Forms.TreeNode
            Dim strChildPath As String
            Dim strNodeName As String
            If strXPath.Length > 0 Then
                If InStr(strXPath, "/") > 0 Then
                    ' InStr is 1-based, so Left takes the characters before the slash and Right
                    ' those after it; a leading slash yields an empty name that only matches nodes
                    ' with blank text.
                    strNodeName = Microsoft.VisualBasic.Left(strXPath, InStr(strXPath, "/") - 1)
                    strChildPath = Microsoft.VisualBasic.Right(strXPath, strXPath.Length - InStr(strXPath, "/"))
                Else
                    strNodeName = strXPath
                    strChildPath = ""
                End If
            Else
                Exit Function
            End If
            ' With no start node, matching begins among the tree's top-level nodes.
            If oStartNode Is Nothing Then
                For Each oChildNode In DataTree.Nodes
                    If oChildNode.Text.Trim.ToLower = strNodeName.Trim.ToLower Then
                        If strChildPath.Length = 0 Then
                            ' Setting SelectedNode raises AfterSelect, which updates selectedNode
                            ' and the OK button for the found node.
                            oChildNode.Expand()
                            oChildNode.EnsureVisible()
                            oChildNode.TreeView.SelectedNode = oChildNode
                        Else
                            FindNode(strChildPath, oChildNode)
                        End If
                    End If
                Next
            Else
                For Each oChildNode In oStartNode.Nodes
                    If oChildNode.Text.Trim.ToLower = strNodeName.Trim.ToLower Then
                        If strChildPath.Length = 0 Then
                            oChildNode.Expand()
                            oChildNode.EnsureVisible()
                            oChildNode.TreeView.SelectedNode = oChildNode
                        Else
                            FindNode(strChildPath, oChildNode)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try

    End Function

End Class
