' Builds a lazily loaded tree from pluggable data sources, with icons looked up by name.
' RefreshTree adds one top-level node per IDataSource, each with a placeholder child. On first
' expansion, BeforeExpand removes the placeholder and calls DoFetch, which asks the owning
' source's FetchData for children and adds placeholders under items reporting HasDummyNode. Item
' nodes find their source by walking up to the root node. Dragging a draggable item passes its
' Tag, not the item.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Drawing

Public Class DataSourceTreeView

    ''' <summary>
    ''' A source lists its top-level items and returns the children of any item through FetchData;
    ''' returning Nothing adds no children.
    ''' </summary>
    Public Interface IDataSource
        Property Name() As String
        Property ImageName() As String
        Property DataSourceItems() As IDataSourceList
        Function FetchData(ByVal DataSourceItem As IDataSourceItem) As IDataSourceList
    End Interface

    Public Interface IDataSourceItem
        Property Name() As String
        Property HasDummyNode() As Boolean
        Property Tag() As Object
        Property Draggable() As Boolean
        Property ImageName() As String

    End Interface

    Public Interface IDataSourceList
        Inherits System.Collections.IEnumerable

        Default Property Item(ByVal Index As Integer) As IDataSourceItem
        Sub Add(ByVal Item As IDataSourceItem)
    End Interface

    ''' <summary>
    ''' Added as node text, so BeforeExpand checks FirstNode.Text rather than the Tag.
    ''' </summary>
    Private Const DUMMY_NODE As String = "{87077D2E-89B9-4664-9337-F245E62BECA9}"

    ''' <summary>
    ''' Sources are stored by key but read by position in RefreshTree, so insertion order sets the
    ''' order of top-level nodes.
    ''' </summary>
    Public Class CDataSources
        Inherits Specialized.NameObjectCollectionBase


        Public Overloads Sub Add(ByVal Item As IDataSource, ByVal Key As String)
            BaseAdd(Key, Item)
        End Sub

        Overloads Sub Remove(ByVal Key As String)
            BaseRemove(Key)
        End Sub

        Default Public Property Item(ByVal Index As Integer) As IDataSource
            Get
                Return BaseGet(Index)
            End Get
            Set(ByVal Value As IDataSource)
                BaseSet(Index, Value)
            End Set
        End Property
    End Class

    Dim mNamesList As New ArrayList
    Dim mImageList As New ImageList
    Public DataSources As New CDataSources

    ''' <summary>
    ''' mNamesList and mImageList grow together, so a name's list index equals its image index; a
    ''' repeated name is ignored to keep them aligned, leaving the first icon in place.
    ''' </summary>
    Public Sub AddIcon(ByVal Icon As Icon, ByVal Name As String)
        If mNamesList.IndexOf(Name) >= 0 Then Exit Sub
        mImageList.Images.Add(Icon)
        mNamesList.Add(Name)
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ImageList = mImageList
    End Sub

#Region "Populate Tree"

    ''' <summary>
    ''' Appends to Nodes without clearing them; a source whose ImageName was never registered gets
    ''' index -1.
    ''' </summary>
    Sub RefreshTree()
        Dim i As Integer
        For i = 0 To DataSources.Count - 1
            Dim ds As IDataSource = DataSources(i)
            Dim tn As New TreeNode(ds.Name)
            tn.SelectedImageIndex = mNamesList.IndexOf(ds.ImageName)
            tn.ImageIndex = mNamesList.IndexOf(ds.ImageName)
            tn.Nodes.Add(DUMMY_NODE)
            tn.Tag = ds
            Nodes.Add(tn)
        Next
    End Sub

    Private Sub DoFetch(ByVal DataSource As IDataSource, ByVal DataSourceItem As IDataSourceItem, ByVal TreeNode As TreeNode)
        Dim ChildItem As IDataSourceItem
        Try
            Dim List As IDataSourceList = DataSource.FetchData(DataSourceItem)
            If List Is Nothing Then Exit Sub
            For Each ChildItem In List
                Dim tn As New TreeNode(ChildItem.Name)
                tn.Tag = ChildItem
                Dim ImageIndex As Integer
                ' With no ImageName the index is Images.Count, one past the last icon, e.g. 3 when
                ' three icons are registered; an empty name leaves the index at 0.
                If ChildItem.ImageName Is Nothing Then
                    ImageIndex = ImageList.Images.Count
                ElseIf ChildItem.ImageName.Length > 0 Then
                    ImageIndex = mNamesList.IndexOf(ChildItem.ImageName)
                End If
                tn.SelectedImageIndex = ImageIndex
                tn.ImageIndex = ImageIndex
                If ChildItem.HasDummyNode Then tn.Nodes.Add(DUMMY_NODE)
                TreeNode.Nodes.Add(tn)
            Next
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub TreeViewEx_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles Me.BeforeExpand
        Try
            Me.Cursor = Cursors.WaitCursor
            If e.Node.FirstNode.Text = DUMMY_NODE Then
                e.Node.FirstNode.Remove()
                If TypeOf e.Node.Tag Is IDataSource Then
                    Dim DS As IDataSource = e.Node.Tag
                    Dim DSI As IDataSourceItem
                    ' Every item of a source is fetched into the same node, so the node's children
                    ' are each item's FetchData results in turn.
                    For Each DSI In DS.DataSourceItems
                        DoFetch(DS, DSI, e.Node)
                    Next
                ElseIf TypeOf e.Node.Tag Is IDataSourceItem Then
                    Dim DSI As IDataSourceItem
                    Dim Parent As TreeNode = e.Node
                    ' The root node's Tag is the IDataSource set by RefreshTree, so child items
                    ' are fetched through the source that owns their branch.
                    While Not Parent.Parent Is Nothing
                        Parent = Parent.Parent
                    End While
                    DSI = e.Node.Tag
                    Dim DS As IDataSource = Parent.Tag
                    DoFetch(DS, DSI, e.Node)
                End If
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            Throw ex
        Finally
            ' Restores the cursor whether or not the fetch throws.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#End Region

    Private Sub TreeViewEx_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles Me.ItemDrag
        If e.Item.tag Is Nothing Then Exit Sub
        If Not TypeOf (e.Item.tag) Is IDataSourceItem Then Exit Sub
        Dim DSBI As IDataSourceItem = e.Item.Tag
        ' Only items marked Draggable with a non-null Tag start a drag, offered as a copy.
        If DSBI.Draggable = True Then
            If DSBI.Tag Is Nothing Then Exit Sub
            DoDragDrop(DSBI.Tag, DragDropEffects.Copy)
        End If


    End Sub

End Class
