' Shows Active Directory as a tree control that loads its branches only when they are opened.
' RefreshTree builds a fixed "Active Directory" folder that holds one domain node. That node comes
' from the default naming context or from RootReference, depending on RootMethod, so callers set
' those fields before calling RefreshTree. Every expandable node gets a placeholder child whose
' text is DUMMY_NODE; BeforeExpand replaces it with the results of RefreshNode, which runs a
' one-level search under the Path stored in the node's Tag. ItemDrag starts a copy drag of that
' Tag when its Draggable flag is set.
Imports System.ComponentModel
Imports System.DirectoryServices
Public Class ADBrowser
    Inherits System.Windows.Forms.TreeView

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Each index field is set right after its icon is added, so it records that icon's
        ' position in imglIcons. Reordering the Add calls without updating the indices would show
        ' the wrong icons. The icons are read from resources embedded next to this type.
        imglIcons.Images.Add(New System.Drawing.Icon(Me.GetType, "directory_folder_closed.ico"))
        INDEX_FOLDER = 0
        imglIcons.Images.Add(New System.Drawing.Icon(Me.GetType, "domain.ico"))
        INDEX_DOMAIN = 1
        imglIcons.Images.Add(New System.Drawing.Icon(Me.GetType, "directory.ico"))
        INDEX_DIRECTORY = 2
        imglIcons.Images.Add(New System.Drawing.Icon(Me.GetType, "user.ico"))
        INDEX_USER = 3
        imglIcons.Images.Add(New System.Drawing.Icon(Me.GetType, "groups.ico"))
        INDEX_GROUPS = 4

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Enum RootMethodEnum
        DefaultDomain = 0
        Custom = 1
    End Enum
    Public RootMethod As RootMethodEnum = RootMethodEnum.DefaultDomain
    ''' <summary>
    ''' Read only when RootMethod is Custom; it becomes both the domain node's text and the Path
    ''' that RefreshNode searches, passed through unchanged.
    ''' </summary>
    Public RootReference As String

    Private INDEX_FOLDER As Integer = 0
    Private INDEX_DOMAIN As Integer = 1
    Private INDEX_DIRECTORY As Integer = 2
    Private INDEX_USER As Integer = 3
    Private INDEX_GROUPS As Integer = 4

    ''' <summary>
    ''' Text of the placeholder child that gives an unloaded node its expand button; BeforeExpand
    ''' loads a node only when its first child carries this text.
    ''' </summary>
    Private Const DUMMY_NODE As String = "{928D7261-0720-41b6-B237-A05D0B67FC39}"

    Private Const FILTER_USER As String = "(&(objectCategory=person)(objectSid=*)(!samAccountType:1.2.840.113556.1.4.804:=3))"
    Private Const FILTER_GROUP As String = "(&(objectCategory=group)(groupType:1.2.840.113556.1.4.804:=14))"
    Private Const FILTER_CONTACT As String = "(&(objectCategory=person)(!objectSid=*))"
    Private Const FILTER_OU As String = "(objectCategory=organizationalUnit)"

    ''' <summary>
    ''' Joins the user, group and organizational unit clauses of the filters above with an OR,
    ''' leaving contacts out.
    ''' </summary>
    Private Const DEFAULT_FILTER As String = "(|(&(objectCategory=person)(objectSid=*)(!samAccountType:1.2.840.113556.1.4.804:=3))(&(objectCategory=group)(groupType:1.2.840.113556.1.4.804:=14))(objectCategory=organizationalUnit))"

    Private Class DSHelper

        Public Class CDefaultDomain

            Private mdeDomain As System.DirectoryServices.DirectoryEntry

            Public Sub New()
                ' Serverless RootDSE bind, so the domain is taken from the caller's logon context.
                mdeDomain = New System.DirectoryServices.DirectoryEntry("LDAP://RootDSE")
            End Sub

            Public ReadOnly Property deDomain() As System.DirectoryServices.DirectoryEntry
                Get
                    Return mdeDomain
                End Get
            End Property

            Public ReadOnly Property DisplayName() As String
                Get
                    Dim s As String
                    ' Converts the naming context to dotted form: "DC=corp,DC=example,DC=com"
                    ' becomes "DC=corp.example.com" after the first Replace and "corp.example.com"
                    ' after the second. Item(0) throws if the attribute is absent.
                    s = deDomain.Properties("defaultNamingContext").Item(0).ToString
                    s = Replace(s, ",DC=", ".")
                    s = Replace(s, "DC=", "")
                    Return s
                End Get
            End Property

        End Class

        Private mDefaultDomain As CDefaultDomain

        Public Sub New()

        End Sub

        Public ReadOnly Property DefaultDomain() As CDefaultDomain
            Get
                ' Created on first use and reused afterwards, so the RootDSE bind happens only
                ' when a default-domain tree is built.
                If mDefaultDomain Is Nothing Then mDefaultDomain = New CDefaultDomain
                Return mDefaultDomain
            End Get
        End Property

        Public Function FixDomainReference(ByVal psDomainReference As String) As String
            If Strings.Left(psDomainReference, 7).ToLower = "ldap://" Then
                Return psDomainReference
            Else
                Return "LDAP://" & psDomainReference
            End If
        End Function

    End Class

    Private oDSHelper As New DSHelper
    Private oDSH As New SourceCode.K2Utilities.DSHelper(SourceCode.K2Utilities.DSHelper.DSHelperNewOptionsEnum.None)

    ''' <summary>
    ''' Discards all nodes, including loaded branches, and rebuilds only the folder and the domain
    ''' node; deeper levels load again on the next expansion. The two branches differ only in the
    ''' domain node's text.
    ''' </summary>
    Public Sub RefreshTree()
        Nodes.Clear()

        Dim DomainNode As System.Windows.Forms.TreeNode
        Dim Folder As System.Windows.Forms.TreeNode

        If RootMethod = RootMethodEnum.DefaultDomain Then
            Folder = New System.Windows.Forms.TreeNode("Active Directory")
            Folder.ImageIndex = INDEX_DIRECTORY
            Folder.SelectedImageIndex = INDEX_DIRECTORY
            DomainNode = New Windows.Forms.TreeNode(oDSHelper.DefaultDomain.DisplayName)
        Else
            Folder = New System.Windows.Forms.TreeNode("Active Directory")
            Folder.ImageIndex = INDEX_DIRECTORY
            Folder.SelectedImageIndex = INDEX_DIRECTORY
            DomainNode = New Windows.Forms.TreeNode(RootReference)
        End If

        Folder.Expand()

        ' For the default domain this Path is the bare distinguished name from defaultNamingContext;
        ' a custom root uses RootReference as it is given. Child items instead
        ' store the full path returned by the search.
        Dim o As Object = If(RootMethod = RootMethodEnum.DefaultDomain, New ADBrowserItem(oDSHelper.DefaultDomain.DisplayName, oDSHelper.DefaultDomain.deDomain.Properties("defaultNamingContext").Item(0).ToString, "domainDNS"), New ADBrowserItem(RootReference, RootReference, "domainDNS"))

        DomainNode.Tag = o
        DomainNode.Nodes.Add(DUMMY_NODE)
        DomainNode.ImageIndex = INDEX_DOMAIN
        DomainNode.SelectedImageIndex = INDEX_DOMAIN
        Folder.Nodes.Add(DomainNode)
        Nodes.Add(Folder)

    End Sub

    ''' <summary>
    ''' Loads the direct children of one node. If the Tag is not an ADBrowserItem, the cast throws
    ''' and the error is shown like a search failure. If an entry lacks the attribute used for its
    ''' name, the loop stops there and the nodes already added stay.
    ''' </summary>
    Private Sub RefreshNode(ByVal TreeNodeToRefresh As Windows.Forms.TreeNode)
        Try


            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            Dim HasChildren As Boolean = True
            Dim CurrADBrowserItem As ADBrowserItem = DirectCast(TreeNodeToRefresh.Tag, ADBrowserItem)

            Dim ChildTreeNodes As Collection
            ChildTreeNodes = oDSH.GetDomainObjects(CurrADBrowserItem.Path, DirectoryServices.SearchScope.OneLevel, DEFAULT_FILTER)
            For Each dse As System.DirectoryServices.DirectoryEntry In ChildTreeNodes
                Dim ImageIndex As Integer
                Dim CurrChildAdBrowserItem As New ADBrowserItem

                With CurrChildAdBrowserItem
                    .SchemaClassName = dse.SchemaClassName
                    .Path = dse.Path

                    ' Chosen by lowercased class name. Users are named by samAccountName and are
                    ' leaves. Groups and organizational units are named by name and are draggable
                    ' and expandable. Any other class gets the folder icon, stays expandable and
                    ' cannot be dragged. Every case sets HasChildren, so no value carries over
                    ' from the previous entry.
                    Select Case .SchemaClassName.ToLower
                        Case "user"
                            .Name = dse.Properties("samAccountName").Item(0).ToString
                            .Draggable = True
                            ImageIndex = INDEX_USER
                            HasChildren = False
                        Case "group"
                            .Name = dse.Properties("name").Item(0).ToString
                            .Draggable = True
                            ImageIndex = INDEX_GROUPS
                            HasChildren = True
                        Case "organizationalunit"
                            .Name = dse.Properties("name").Item(0).ToString
                            .Draggable = True
                            ImageIndex = INDEX_FOLDER
                            HasChildren = True
                        Case Else
                            .Name = dse.Properties("name").Item(0).ToString
                            ImageIndex = INDEX_FOLDER
                            HasChildren = True
                    End Select
                End With

                Dim ChildNode As New Windows.Forms.TreeNode(CurrChildAdBrowserItem.Name)
                ChildNode.SelectedImageIndex = ImageIndex
                ChildNode.ImageIndex = ImageIndex
                ChildNode.Tag = CurrChildAdBrowserItem
                If HasChildren Then
                    ChildNode.Nodes.Add(DUMMY_NODE)
                End If
                TreeNodeToRefresh.Nodes.Add(ChildNode)
            Next

        Catch ex As Exception
            ' Restored before the message box so the dialog does not appear under the wait cursor;
            ' Finally restores it again on both paths.
            Me.Cursor = System.Windows.Forms.Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    Private Sub ADBrowser_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles MyBase.BeforeExpand
        ' Only a node still holding its placeholder starts a search, so expanding a loaded node
        ' again adds no duplicates; RefreshTree is the way to reload.
        If e.Node.FirstNode.Text = DUMMY_NODE Then
            e.Node.Nodes.Clear()
            RefreshNode(e.Node)
        End If
    End Sub

    ''' <summary>
    ''' Accepts Tags of type ADBrowserItem or QueueBrowser.QueueBrowserItem. Draggable is read
    ''' through late binding on e.Item.Tag, so it works for either type. Any error ends the drag
    ''' silently.
    ''' </summary>
    Private Sub ADBrowser_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles MyBase.ItemDrag
        Try
            Dim t As TreeNode = DirectCast(e.Item, TreeNode)
            If t.Tag Is Nothing Then Return
            If Not (TypeOf t.Tag Is ADBrowserItem Or TypeOf t.Tag Is QueueBrowser.QueueBrowserItem) Then Return
            If Not e.Item.Tag.Draggable Then Return
            Me.DoDragDrop(e.Item.Tag, DragDropEffects.Copy)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Data carried in each node's Tag and used as the drag payload. The domain node is built
    ''' without the Draggable argument, so it cannot be dragged.
    ''' </summary>
    Friend Class ADBrowserItem

        Public Sub New()

        End Sub

        Public Sub New(ByVal Name As String, ByVal Path As String, ByVal SchemaClassName As String, Optional ByVal Draggable As Boolean = False)
            Me.Draggable = Draggable
            Me.Name = Name
            Me.Path = Path
            Me.SchemaClassName = SchemaClassName
        End Sub

        Public Name As String
        Public Path As String
        Public SchemaClassName As String
        Public Draggable As Boolean = False

    End Class

End Class
