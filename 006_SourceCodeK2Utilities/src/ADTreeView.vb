' Shows Active Directory users, groups and organizational units in a TreeView whose nodes can be
' dragged. RefreshObjects copies ADPath and ADServer into a lazily created DSHelper and adds a
' labelled root for the bound entry. PopulateFromNode then runs a one-level search under each
' node's path. In the default rmOnTreeExpand mode, non-user nodes get a marker child so they show
' a plus box, and BeforeExpand swaps that marker for the real children on first expansion;
' rmAllAtOnce recurses through the whole subtree instead. Each loaded node carries an ADDragItem,
' which ItemDrag hands to DoDragDrop.
Option Strict Off
Option Explicit On
Imports System
Imports System.ComponentModel
Imports System.DirectoryServices
Imports System.Windows.Forms
Imports System.Drawing
Public Class ADTreeView

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' set up the image manager to put the correct images in the list
        Dim imgManager As New MyImgManager
        ' Images are added in the order user, group, org_unit, domain, directory, giving indices 0
        ' to 4, which are the numbers GetImageIndex returns, so reordering these lines changes
        ' every node's icon.
        ImageList.Images.Add(imgManager.GetIcon(MyImgManager.MyImgManagerEnum.user))
        ImageList.Images.Add(imgManager.GetIcon(MyImgManager.MyImgManagerEnum.group))
        ImageList.Images.Add(imgManager.GetIcon(MyImgManager.MyImgManagerEnum.org_unit))
        ImageList.Images.Add(imgManager.GetIcon(MyImgManager.MyImgManagerEnum.domain))
        ImageList.Images.Add(imgManager.GetIcon(MyImgManager.MyImgManagerEnum.directory))
        imgManager = Nothing
    End Sub

#Region " Declares "
    ''' <summary>
    ''' Marker used as both text and Tag of a placeholder child; BeforeExpand compares the first
    ''' child's Tag with it to tell an unloaded node from a loaded one.
    ''' </summary>
    Private Const DUMMY_NODE As String = "{B0F8D8C6-201B-45fe-8E6F-12D55ED21EA9}"
    Private Const FILTER_USER As String = "(&(objectCategory=person)(objectSid=*)(!(samAccountType:1.2.840.113556.1.4.804:=3)))"
    Private Const FILTER_GROUP As String = "(&(objectCategory=group)(groupType:1.2.840.113556.1.4.804:=14))"
    Private Const FILTER_CONTACT As String = "(&(objectCategory=person)(!objectSid=*))"
    Private Const FILTER_OU As String = "(objectCategory=organizationalUnit)"
    ''' <summary>
    ''' ORs together the user, group and organizational unit filters above, so contacts are not
    ''' listed; this is the filter PopulateFromNode passes to every search.
    ''' </summary>
    Private Const DEFAULT_FILTER As String = "(|(&(objectCategory=person)(objectSid=*)(!(samAccountType:1.2.840.113556.1.4.804:=3)))(&(objectCategory=group)(groupType:1.2.840.113556.1.4.804:=14))(objectCategory=organizationalUnit))"

    ''' <summary>
    ''' Payload kept in each loaded node's Tag and passed to DoDragDrop; PopulateFromNode fills only
    ''' name, path and the lowercased schemaClassName.
    ''' </summary>
    Public Class ADDragItem
        Public name As String
        Public schemaClassName As String
        Public path As String
        Public tag As Object
        Public text As String
        Public imageIndex As Integer
    End Class

    Public retrieveMethod As RetrieveMethodEnum = RetrieveMethodEnum.rmOnTreeExpand
    Public listFilter() As String


    Public Enum RetrieveMethodEnum As Integer
        rmOnTreeExpand
        rmAllAtOnce
    End Enum

    Private m_ADServer As String = String.Empty
    ''' <summary>
    ''' Defaults to the path a freshly built DSHelper reports; RefreshObjects pushes this and
    ''' ADServer into the shared helper.
    ''' </summary>
    Private m_ADPath As String = New DSHelper().ADPath

#End Region

    Public Property ADServer() As String
        Get
            Return m_ADServer
        End Get
        Set(ByVal Value As String)
            m_ADServer = Value
        End Set
    End Property

    Public Property ADPath() As String
        Get
            Return m_ADPath
        End Get
        Set(ByVal Value As String)
            m_ADPath = Value
        End Set
    End Property

    Private m_DSHelper As DSHelper

    ''' <summary>
    ''' Created on first use with DSHelperNewOptionsEnum.None and reused by every lookup in the
    ''' control.
    ''' </summary>
    Private ReadOnly Property DSHelper() As DSHelper
        Get
            If m_DSHelper Is Nothing Then
                m_DSHelper = New DSHelper(DSHelper.DSHelperNewOptionsEnum.None)
            End If
            Return m_DSHelper
        End Get
    End Property

    ''' <summary>
    ''' The name is lowercased, so matching ignores case. Any class not listed reaches End Function
    ''' and returns the Integer default 0, the same index as user, while "computer" gets -1.
    ''' </summary>
    Private Function GetImageIndex(ByVal psSchemaClassName As String) As Integer
        '00 User
        '-1 Computer
        '01 Group
        '02 Organizational Unit
        '03 Domain


        Select Case psSchemaClassName.ToLower
            Case "user"
                Return 0
            Case "computer"
                Return -1
            Case "group"
                Return 1
            Case "organizationalunit"
                Return 2
            Case "domaindns"
                Return 3
            Case "directory"
                Return 4
        End Select
    End Function

    ''' <summary>
    ''' A user is shown by sAMAccountName when GetProperty can read it; if that call throws, the
    ''' name property is used instead, as it is for every other class.
    ''' </summary>
    Private Function GetDisplayName(ByVal de As DirectoryEntry) As String

        If de.SchemaClassName.ToLower = "user" Then
            Try
                Return Me.DSHelper.GetProperty(de, "sAMAccountName")
            Catch
                Return Me.DSHelper.GetProperty(de, "name")
            End Try
        Else
            Return Me.DSHelper.GetProperty(de, "name")
        End If
    End Function

    ' You Do Not have to have this function.
    ' you can simply call the other one passing in the correct value from here
    Public Function RefreshObjects()

        Dim sDomainReference As String
        ' The helper is shared, so the control's current path and server must be set on it before
        ' GetLDAPDomain resolves the domain reference.
        Me.DSHelper.ADPath = Me.ADPath
        Me.DSHelper.ADServer = Me.ADServer
        sDomainReference = Me.DSHelper.GetLDAPDomain()

        Me.RefreshObjects(sDomainReference)

    End Function

    Public Function RefreshObjects(ByVal psDomainReference As String)
        Dim nParentNode As TreeNode
        Dim nChildNode As TreeNode
        Dim deEntireDirectory As New DirectoryEntry(Me.DSHelper.FixDomainReference(psDomainReference))

        Me.DSHelper.ADPath = Me.ADPath
        Me.DSHelper.ADServer = Me.ADServer

        ' Quick note on this sub/function.  the treeview that calls this function will clear its own nodes
        If deEntireDirectory.SchemaClassName.ToLower = "domaindns" Then

            ' The root is labelled "Entire Directory" when the bound entry is a domainDNS object
            ' and "Partial Directory" otherwise; both branches build the same root-plus-child
            ' pair.
            nParentNode = New TreeNode("Entire Directory")
            nParentNode.ImageIndex = Me.GetImageIndex("directory")
            nParentNode.SelectedImageIndex = Me.GetImageIndex("directory")
            Me.Nodes.Add(nParentNode)

            nChildNode = New TreeNode(deEntireDirectory.Properties("name").Value)
            ' The child keeps the raw reference string as its Tag rather than an ADDragItem;
            ' PopulateFromNode reads it through Tag.ToString, and ItemDrag ignores it.
            nChildNode.Tag = psDomainReference
            nChildNode.ImageIndex = Me.GetImageIndex(deEntireDirectory.SchemaClassName)
            nChildNode.SelectedImageIndex = Me.GetImageIndex(deEntireDirectory.SchemaClassName)

            ' add child to parent
            nParentNode.Nodes.Add(nChildNode)

        Else
            nParentNode = New TreeNode("Partial Directory")
            nParentNode.ImageIndex = Me.GetImageIndex("directory")
            nParentNode.SelectedImageIndex = Me.GetImageIndex("directory")
            Me.Nodes.Add(nParentNode)

            nChildNode = New TreeNode(deEntireDirectory.Properties("name").Value)
            nChildNode.Tag = psDomainReference
            nChildNode.ImageIndex = Me.GetImageIndex(deEntireDirectory.SchemaClassName)
            nChildNode.SelectedImageIndex = Me.GetImageIndex(deEntireDirectory.SchemaClassName)

            ' add child to parent
            nParentNode.Nodes.Add(nChildNode)
        End If

        deEntireDirectory.Dispose()

        ' populate from this node down
        Me.PopulateFromNode(nChildNode)


    End Function

    ''' <summary>
    ''' Adds one level of children below node by searching its path with DEFAULT_FILTER; the path
    ''' comes from an ADDragItem tag or, for the domain node, the tag's string form.
    ''' </summary>
    Public Function PopulateFromNode(ByVal node As TreeNode)
        Dim col As Collection
        Dim de As DirectoryEntry
        Dim blPlusIsVisible As Boolean

        Dim nChildNode As TreeNode
        Dim dragItem As ADDragItem
        Dim sDisplayName, sSchemaClassName As String

        Try
            ' populate from this node down
            If TypeOf node.Tag Is ADDragItem Then
                col = Me.DSHelper.GetDomainObjects(CType(node.Tag, ADDragItem).path, DirectoryServices.SearchScope.OneLevel, DEFAULT_FILTER)
            Else
                col = Me.DSHelper.GetDomainObjects(node.Tag.ToString, DirectoryServices.SearchScope.OneLevel, DEFAULT_FILTER)
            End If

            ' Each child is fully built, including any recursive load, before it is attached to
            ' node, and its entry is disposed once Path has been copied into the ADDragItem.
            For Each de In col

                sSchemaClassName = de.SchemaClassName
                sDisplayName = GetDisplayName(de)
                nChildNode = New TreeNode(sDisplayName)
                blPlusIsVisible = True


                nChildNode.ImageIndex = Me.GetImageIndex(sSchemaClassName)
                nChildNode.SelectedImageIndex = Me.GetImageIndex(sSchemaClassName)
                If sSchemaClassName.ToLower = "user" Then
                    blPlusIsVisible = False
                End If
                ' create the dragItem object
                dragItem = New ADDragItem
                With dragItem
                    .name = sDisplayName
                    .path = de.Path
                    .schemaClassName = de.SchemaClassName.ToLower
                End With

                ' assign it as the tag of the node
                nChildNode.Tag = dragItem

                ' get the node's children tagged so that the 'plus box' is on it
                If Me.retrieveMethod = RetrieveMethodEnum.rmOnTreeExpand And blPlusIsVisible Then
                    ' In rmOnTreeExpand a group or OU gets one placeholder child, so it shows a
                    ' plus box without a search; a user fails the blPlusIsVisible test, falls to
                    ' the Else and is skipped by the "user" check. In rmAllAtOnce every non-user
                    ' recurses at once.
                    nChildNode.Nodes.Add(DUMMY_NODE).Tag = DUMMY_NODE
                Else
                    ' if you want to populte all the nodes at once
                    If sSchemaClassName <> "user" Then
                        Me.PopulateFromNode(nChildNode)
                    End If
                End If
                node.Nodes.Add(nChildNode)
                de.Dispose()
            Next


        Catch e As Exception
            Throw e
        End Try

    End Function

    Private Sub ADBrowserTree_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles Me.BeforeExpand
        Try
            ' Only the placeholder has DUMMY_NODE as Tag; loaded children hold an ADDragItem whose
            ' ToString differs, so a second expansion does not search again. Exceptions are shown
            ' in a message box rather than propagated.
            If e.Node.FirstNode.Tag.ToString = DUMMY_NODE Then
                e.Node.FirstNode.Remove()
                Me.PopulateFromNode(e.Node)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub ADBrowserTree_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles Me.ItemDrag
        Dim tagName As String = ""
        Dim nodeTagged As TreeNode
        'Set the drag node and initiate the DragDrop
        nodeTagged = CType(e.Item, TreeNode)
        ' The two labelled roots have no Tag and cannot be dragged.
        If nodeTagged.Tag Is Nothing Then Exit Sub

        'select the treenode of the drag event 
        If TypeOf (nodeTagged.Tag) Is ADDragItem Then
            ' Only nodes built by PopulateFromNode carry an ADDragItem, so only they start a drag,
            ' offering all effects.
            DoDragDrop(nodeTagged.Tag, DragDropEffects.All)

            Try
                tagName = CStr(nodeTagged.Tag)

                If tagName Is Nothing Then tagName = ""
            Catch
                Exit Sub
            End Try
            If tagName <> DUMMY_NODE And tagName.Length > 0 Then

                Dim adTagObject As New ADDragItem
                With adTagObject
                End With

                DoDragDrop(adTagObject, DragDropEffects.All)

            End If
        End If


    End Sub
End Class
