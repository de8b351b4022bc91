' The directory controls against the directory stand-in (stubs/Directory, started by .ci/run).
Public Class DirectoryTests

    ''' <summary>
    ''' The directory's root DN. Every other DN in these tests is built under it.
    ''' </summary>
    Private Const BASE As String = "DC=corp,DC=example"
    Private Const SALES As String = "OU=Sales," & BASE
    Private Const JOHN As String = "CN=John Smith," & SALES
    Private Const JANE As String = "CN=Jane Doe," & SALES
    Private Const MARY As String = "CN=Mary Manager," & SALES

    Shared Sub New()
        ' Starts the stand-in when .ci/run has not.
        Try
            ' A connection that succeeds means something is already listening on the directory
            ' port, so nothing is started. The Using block closes the probe at once.
            Using c As New Net.Sockets.TcpClient("127.0.0.1", 3890)
            End Using
        Catch
            ' Four levels above the test assembly's folder is taken as the root that holds the
            ' start script.
            Dim root As String = IO.Path.GetFullPath(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(DirectoryTests).Assembly.Location), "..\..\..\.."))
            ' WaitForExit blocks until the script returns, so no test runs before the start script
            ' has finished.
            Process.Start("bash", IO.Path.Combine(root, "stubs/Directory/start.sh")).WaitForExit()
        End Try
    End Sub

    ''' <summary>
    ''' Builds a destination item whose Properties carry the path, the behaviour and the depth, with
    ''' both enums stored as Integer. The depth defaults to SubTree.
    ''' </summary>
    Private Shared Function Item(ByVal path As String, ByVal behaviour As SourceCode.K2Utilities.DestinationResolver.ItemBehaviourEnum, Optional ByVal depth As SourceCode.K2Utilities.DestinationResolver.ResolveDepthEnum = SourceCode.K2Utilities.DestinationResolver.ResolveDepthEnum.SubTree) As SourceCode.K2Utilities.DestinationResolver.DestinationItem
        Dim i As New SourceCode.K2Utilities.DestinationResolver.DestinationItem(path)
        i.Properties.Add("path", path)
        i.Properties.Add("behaviour", CInt(behaviour))
        i.Properties.Add("resolveDepth", CInt(depth))
        Return i
    End Function

    ''' <summary>
    ''' Puts every item into one destination and resolves it. Each result is bound as a
    ''' DirectoryEntry path and its sAMAccountName is read. The names are sorted, so the asserts do
    ''' not depend on the order in which the resolver returns entries.
    ''' </summary>
    Private Shared Function Resolve(ByVal ParamArray items() As SourceCode.K2Utilities.DestinationResolver.DestinationItem) As List(Of String)
        Dim d As New SourceCode.K2Utilities.DestinationResolver.Destination("d")
        For Each i As SourceCode.K2Utilities.DestinationResolver.DestinationItem In items
            d.DestinationItemCollection.Add(i)
        Next
        Dim names As New List(Of String)
        For Each p As String In New SourceCode.K2Utilities.DestinationResolver.Resolver().ResolveDestination(d)
            names.Add(New System.DirectoryServices.DirectoryEntry(p).Properties("sAMAccountName").Value.ToString)
        Next
        names.Sort()
        Return names
    End Function

    <Fact>
    Public Sub ResolverSendsToUsersAndExcludes()
        ' A unit to its whole subtree, minus an excluded user; a user dropped from the tree with its full path.
        Assert.Equal({"eeast", "jsmith", "mmanager"}, Resolve(Item(SALES, SourceCode.K2Utilities.DestinationResolver.ItemBehaviourEnum.SendTo), Item(JANE, SourceCode.K2Utilities.DestinationResolver.ItemBehaviourEnum.Exclude)))
        ' A full LDAP URL, with host and port, is accepted as the item path just like a bare DN.
        Assert.Equal({"bbuilder"}, Resolve(Item("LDAP://127.0.0.1:3890/CN=Bob Builder,OU=Engineering," & BASE, SourceCode.K2Utilities.DestinationResolver.ItemBehaviourEnum.SendTo)))
    End Sub

    <Fact>
    Public Sub ResolverUnitDepthOneLevelLeavesSubUnitsOut()
        ' Worked example: at OneLevel, Sales yields only its direct users jdoe, jsmith and
        ' mmanager. The SubTree result above also holds eeast, who sits in the sub-unit East, as
        ' the tree test below shows.
        Assert.Equal({"jdoe", "jsmith", "mmanager"}, Resolve(Item(SALES, SourceCode.K2Utilities.DestinationResolver.ItemBehaviourEnum.SendTo, SourceCode.K2Utilities.DestinationResolver.ResolveDepthEnum.OneLevel)))
    End Sub

    <Fact>
    Public Sub ResolverManagerAndPeers()
        ' The manager of a user is the managedBy of the user's unit.
        Assert.Equal({"mmanager"}, Resolve(Item(JOHN, SourceCode.K2Utilities.DestinationResolver.ItemBehaviourEnum.SendToManagerOf)))
        ' For a unit rather than a user, the unit's own manager is returned.
        Assert.Equal({"aadmin"}, Resolve(Item("OU=Engineering," & BASE, SourceCode.K2Utilities.DestinationResolver.ItemBehaviourEnum.SendToManagerOf)))
        ' John's peers at OneLevel are the other direct users of his unit, jdoe and mmanager. John
        ' himself is left out.
        Assert.Equal({"jdoe", "mmanager"}, Resolve(Item(JOHN, SourceCode.K2Utilities.DestinationResolver.ItemBehaviourEnum.SendToPeersOf, SourceCode.K2Utilities.DestinationResolver.ResolveDepthEnum.OneLevel)))
    End Sub

    <Fact>
    Public Sub GroupMembersResolveThroughNestedGroups()
        Dim h As New SourceCode.K2Utilities.DSHelper()
        Dim names As New List(Of String)
        For Each e As System.DirectoryServices.DirectoryEntry In h.GetUsersForGroup(h.FixDomainReference("CN=Sales Team," & SALES))
            names.Add(h.GetProperty(e, "sAMAccountName"))
        Next
        names.Sort()
        ' Sales Team's direct members are jsmith, jdoe and the group East Team, as the tree test
        ' below shows. Resolving the nested group adds eeast, which gives three users.
        Assert.Equal({"eeast", "jdoe", "jsmith"}, names)
        ' This counts direct members, the three entries jsmith, jdoe and East Team, not the
        ' resolved users.
        Assert.Equal(3, h.GetMembersForGroup(h.FixDomainReference("CN=Sales Team," & SALES)).Count)
    End Sub

    <Fact>
    Public Sub DSHelperFindsUsersGroupsAndManagers()
        ' This helper is constructed with BASE, unlike the parameterless helpers in the other
        ' tests.
        Dim h As New SourceCode.K2Utilities.DSHelper(BASE)
        Assert.Equal("John Smith", h.GetProperty(h.GetUser("jsmith"), "cn"))
        Assert.Equal("Jane Doe", h.GetProperty(h.GetUser("jdoe@corp.example"), "cn"))
        ' A NetBIOS-qualified name finds its domain through K2Server.Config's DataSources.
        Assert.Equal("Jane Doe", h.GetProperty(h.GetUser("CORP\jdoe"), "cn"))
        ' An unknown account gives Nothing rather than an exception. FindGroup below behaves the
        ' same way.
        Assert.Null(h.GetUser("nobody"))
        Assert.Equal("salesteam", h.GetProperty(h.FindGroup("Sales Team"), "sAMAccountName"))
        Assert.Null(h.FindGroup("No Team"))
        Assert.Equal("Mary Manager", h.GetProperty(h.GetManager(h.FixDomainReference(JOHN)), "cn"))
        Assert.Equal(2, h.GetContainersForManager(MARY).Count)
        ' GetGroups returns a DataSet. Its Groups table holds the two groups under BASE.
        Assert.Equal(2, h.GetGroups(BASE).Tables("Groups").Rows.Count)
        ' Worked example: the four users are jdoe, jsmith, mmanager and eeast, the same set the
        ' SendTo subtree resolution above yields before Jane is excluded.
        Assert.Equal(4, h.GetUsers(SALES).Count)
    End Sub

    <Fact>
    Public Sub DomainObjectsComeUnitsFirstAndNamesGetTheirDomain()
        Dim h As New SourceCode.K2Utilities.DSHelper()
        Dim classes As New List(Of String)
        For Each e As System.DirectoryServices.DirectoryEntry In h.GetDomainObjects(SALES)
            classes.Add(e.SchemaClassName)
        Next
        ' The first entry is a unit and the second a group, so units come before groups.
        Assert.Equal("organizationalUnit", classes(0))
        Assert.Equal("group", classes(1))
        ' The NetBIOS name comes back with a trailing backslash, ready to be joined to an account
        ' name.
        Assert.Equal("CORP\", h.GetNetBiosNameFromDNS(h.FixDomainReference(JOHN)))
        ' The account name gets the domain prefix derived from the user's DN.
        Assert.Equal("CORP\jsmith", New SourceCode.K2Utilities.InternalSharedClasses.CSendToItem("jsmith", JOHN, "user").Name)
    End Sub

    <Fact>
    Public Sub DomainNameIsTheNetBiosNameTheDirectoryHolds()
        Dim h As New SourceCode.K2Utilities.DSHelper()
        Assert.Equal("CORP\", h.GetDomainName(h.FixDomainReference(JOHN)))
        ' A DN in a domain the directory does not hold throws. Only the message text is checked.
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Function() h.GetDomainName("LDAP://127.0.0.1:3890/DC=other,DC=example"))
        Assert.Contains("could not be resolved", ex.Message)
    End Sub

    <Fact>
    Public Sub DirectoryTreeExpandsUnitsToTheirMembers()
        ' The tree sits on a shown form so that its handle and nodes exist before they are used.
        Using f As New Form, t As New SourceCode.K2Utilities.ADTreeView
            f.Controls.Add(t)
            f.Show()
            t.RefreshObjects("LDAP://127.0.0.1:3890/" & BASE)
            ' Joins the text of a node's direct children with commas, in display order.
            Dim names = Function(n As TreeNode) String.Join(",", n.Nodes.Cast(Of TreeNode)().Select(Function(c) c.Text))
            Dim domain As TreeNode = t.Nodes(0).Nodes(0)
            Assert.Equal("corp", domain.Text)
            Assert.Equal("Sales,Engineering", names(domain))
            ' Expand is what fills the unit's children, which is why it comes before the read.
            domain.Nodes(0).Expand()
            Assert.Equal("East,Sales Team,jdoe,jsmith,mmanager", names(domain.Nodes(0)))
            ' A group expands to its members.
            domain.Nodes(0).Nodes(1).Expand()
            ' Members appear in the directory's own order, not sorted, with the nested group last.
            Assert.Equal("jsmith,jdoe,East Team", names(domain.Nodes(0).Nodes(1)))
        End Using
    End Sub

    ' Exposes the tree's own drag and drop handlers to the test.
    Private Class Tree
        Inherits SourceCode.K2Utilities.DestinationTreeView
        Public Sub Drop(ByVal node As TreeNode, ByVal data As Object)
            ' Aims two pixels inside the target node's bounds and converts to screen coordinates,
            ' because DragEventArgs carries screen coordinates. OnDragDrop is raised directly,
            ' without a real drag.
            Dim p As Drawing.Point = PointToScreen(New Drawing.Point(node.Bounds.X + 2, node.Bounds.Y + 2))
            OnDragDrop(New DragEventArgs(New DataObject(data), 0, p.X, p.Y, DragDropEffects.All, DragDropEffects.Copy))
        End Sub
    End Class

    <Fact>
    Public Sub TreePlacesItemsByBehaviourAndRemoves()
        Using f As New Form, t As New Tree
            ' Fill docking gives the tree room, so the nodes have bounds that Drop can aim at.
            t.Dock = DockStyle.Fill
            f.Controls.Add(t)
            f.Show()
            Dim d As New SourceCode.K2Utilities.DestinationResolver.Destination("Sales")
            d.DestinationItemCollection.Add(Item(JOHN, SourceCode.K2Utilities.DestinationResolver.ItemBehaviourEnum.Exclude))
            d.DestinationItemCollection.Add(Item(JANE, SourceCode.K2Utilities.DestinationResolver.ItemBehaviourEnum.SendToManagerOf))
            ' LoadDestinations expects the destination XML wrapped in a Destinations root.
            t.LoadDestinations("<Destinations>" & d.XML & "</Destinations>")
            Dim root As TreeNode = t.Nodes(0)
            ' The root's children are the behaviour containers. Index 3 holds the excluded John
            ' and index 1 holds Jane under manager-of.
            Assert.Equal(JOHN, root.Nodes(3).Nodes(0).Text)
            Assert.Equal(JANE, root.Nodes(1).Nodes(0).Text)
            ' ExpandAll makes the item nodes visible, so Drop gets real bounds for them.
            t.ExpandAll()

            ' A directory item dropped on the destination lands in Send To; one dropped on an item joins that item's container.
            Dim ad As New SourceCode.K2Utilities.ADTreeView.ADDragItem
            ad.name = "Mary Manager" : ad.path = MARY : ad.schemaClassName = "user"
            t.Drop(root, ad)
            t.Drop(root.Nodes(3).Nodes(0), ad)
            Assert.Equal("Mary Manager", root.Nodes(0).Nodes(0).Text)
            ' The second drop landed in the exclude container, which now holds John and Mary.
            Assert.Equal(2, root.Nodes(3).Nodes.Count)

            root.Nodes(1).Nodes(0).Remove()
            ' Element 1 of ReturnDestinations is read as the Sales destination.
            Dim got As SourceCode.K2Utilities.DestinationResolver.Destination = CType(t.ReturnDestinations()(1), SourceCode.K2Utilities.DestinationResolver.Destination)
            Dim behaviours As New List(Of Integer)
            For Each i As SourceCode.K2Utilities.DestinationResolver.DestinationItem In got.DestinationItemCollection
                behaviours.Add(CInt(i.Properties("behaviour")))
            Next
            ' Worked example: Mary under SendTo gives 0, and John and Mary under exclude give 3
            ' each. Jane's removed manager-of item has no entry at all.
            Assert.Equal("0,3,3", String.Join(",", behaviours))
            ' The XML from GetDestinations holds the same three items.
            Assert.Equal(3, t.GetDestinations().SelectNodes("Destination/DestinationItemCollection/DestinationItem").Count)
        End Using
    End Sub

End Class
