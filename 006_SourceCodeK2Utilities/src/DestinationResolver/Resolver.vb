' Turns a Destination into a collection of directory entry paths. Each item's path is bound and
' handled by its schema class and behaviour. Recipients and exclusions go into two separate
' path-keyed collections. Exclusions are removed at the end, so the result depends only on which
' items exist, not on their order. GetManager supplies the manager path for SendToManagerOf.
Imports System
Imports System.DirectoryServices
Imports sc = SourceCode.K2Utilities.DirectoryServices
Namespace DestinationResolver

Public Class Resolver

    ''' <summary>
    ''' Returns the entry named in a container's managedBy. For a user, that container is the user's
    ''' parent. For any other class it is the entry itself. Returns Nothing when the attribute is
    ''' absent. Entries opened here are closed, except the one returned.
    ''' </summary>
    Public Function GetManager(ByVal psDomainReference As String) As DirectoryEntry

        Dim loEntry As DirectoryEntry
        Dim loSchemaClassName As String
        Dim loDirectoryEntry As DirectoryEntry
        loEntry = New DirectoryEntry(psDomainReference)

        loSchemaClassName = loEntry.SchemaClassName.ToLower
        If loSchemaClassName = "user" Then
            Dim lsParent As String
            lsParent = loEntry.Parent.Path
            loEntry.Close()
            loEntry = New DirectoryEntry(lsParent)
        End If

        If loEntry.Properties.Contains("managedBy") Then
            ' managedBy holds a distinguished name. FixDomainReference makes it bindable, and only
            ' the first value is used.
            loDirectoryEntry = New DirectoryEntry(New SourceCode.K2Utilities.DSHelper().FixDomainReference(loEntry.Properties("managedBy")(0).ToString))
            loEntry.Close()
            Return loDirectoryEntry
        Else
            loEntry.Close()
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Returns a Collection of path strings in the order they were first added, with excluded paths
    ''' removed.
    ''' </summary>
    Public Function ResolveDestination(ByVal poDestination As DestinationResolver.Destination) As Collection

        Dim loADHelper As SourceCode.K2Utilities.DSHelper
        Dim loItem As DestinationResolver.DestinationItem
        Dim loSendToItems As Collection
        Dim loExcludeItems As Collection
        Dim loDirectoryEntry As System.DirectoryServices.DirectoryEntry
        Dim loSearchResult As SearchResult
        Dim loSearchResultCollection As SearchResultCollection
        Dim lsChildSearchFilter As String
        Dim lsExcludeItem As String
        Dim loItemBehaviour As ItemBehaviourEnum
        Dim loManagerDirectoryEntry As DirectoryEntry


        ' These are VB Collections keyed by path. Adding a duplicate key throws, and the empty
        ' Catch blocks turn that into deduplication. Keys compare ignoring case, so paths must
        ' otherwise match exactly to merge or cancel.
        loSendToItems = New Collection
        loExcludeItems = New Collection
        loADHelper = New SourceCode.K2Utilities.DSHelper(SourceCode.K2Utilities.DSHelper.DSHelperNewOptionsEnum.None)
        loADHelper.ADServer = "corp.example"
        ' Item "path" values may lack the ADPath prefix; FixDomainReference adds it when binding entries.

        'Build the destination list
        For Each loItem In poDestination.DestinationItemCollection
            ' Matches person objects that have a SID. Rule 1.2.840.113556.1.4.804 is the
            ' bitwise-OR matching rule, so the negation drops entries whose samAccountType shares
            ' any bit with 3.
            lsChildSearchFilter = "(&(objectCategory=person)(objectSid=*)(!(samAccountType:1.2.840.113556.1.4.804:=3)))"
            loDirectoryEntry = New DirectoryEntry(loADHelper.FixDomainReference(loItem.Properties("path").ToString))
            ' CInt throws if the "behaviour" property is missing or not numeric.
            loItemBehaviour = CInt(loItem.Properties("behaviour"))
            Select Case loDirectoryEntry.SchemaClassName.ToLower
                Case "user"
                    Select Case loItemBehaviour
                        Case ItemBehaviourEnum.Exclude
                            Try
                                loExcludeItems.Add(loDirectoryEntry.Path, loDirectoryEntry.Path)
                            Catch
                                'Item is already a excluded
                            End Try
                        Case ItemBehaviourEnum.SendTo
                            Try
                                loSendToItems.Add(loDirectoryEntry.Path, loDirectoryEntry.Path)
                            Catch
                                'Item has already been added to the destination queue
                            End Try
                        Case ItemBehaviourEnum.SendToManagerOf
                            loManagerDirectoryEntry = GetManager(loADHelper.FixDomainReference(loItem.Properties("path").ToString))
                            If loManagerDirectoryEntry Is Nothing Then Continue For
                            Try
                                loSendToItems.Add(loManagerDirectoryEntry.Path, loManagerDirectoryEntry.Path)
                            Catch
                                'manager is already a destination
                            End Try
                        Case ItemBehaviourEnum.SendToPeersOf
                            If loItem.Properties("resolveDepth") = ResolveDepthEnum.OneLevel Then
                                loSearchResultCollection = loADHelper.GetDomainObjectsRAW(Replace(loDirectoryEntry.Parent.Path, "LDAP://", ""), SearchScope.OneLevel, lsChildSearchFilter)
                            Else
                                loSearchResultCollection = loADHelper.GetDomainObjectsRAW(Replace(loDirectoryEntry.Parent.Path, "LDAP://", ""), SearchScope.Subtree, lsChildSearchFilter)
                            End If
                            For Each loSearchResult In loSearchResultCollection
                                Try
                                    loSendToItems.Add(loSearchResult.Path, loSearchResult.Path)
                                Catch
                                    'Item has already been added to the destination queue
                                End Try
                            Next
                            loSearchResultCollection.Dispose()
                            Try
                                ' The user is excluded from their own peer list. Exclusions apply
                                ' to the whole result, so this also removes the user if another
                                ' item sends to them directly.
                                loExcludeItems.Add(loDirectoryEntry.Path, loDirectoryEntry.Path)
                            Catch
                                'Item is already a excluded
                            End Try
                    End Select
                ' For an organizational unit, SendTo and Exclude use the same search and differ
                ' only in which collection receives the results.
                Case "organizationalunit"
                    Select Case loItemBehaviour
                        Case ItemBehaviourEnum.SendTo, ItemBehaviourEnum.Exclude
                            If loItem.Properties("resolveDepth") = ResolveDepthEnum.OneLevel Then
                                ' Unlike the bound entry above, the search uses the stored path as
                                ' it is, without FixDomainReference.
                                loSearchResultCollection = loADHelper.GetDomainObjectsRAW(loItem.Properties("path").ToString, SearchScope.OneLevel, lsChildSearchFilter)
                            Else
                                loSearchResultCollection = loADHelper.GetDomainObjectsRAW(loItem.Properties("path").ToString, SearchScope.Subtree, lsChildSearchFilter)
                            End If
                            Select Case loItemBehaviour
                                Case ItemBehaviourEnum.SendTo
                                    For Each loSearchResult In loSearchResultCollection
                                        Try
                                            loSendToItems.Add(loSearchResult.Path, loSearchResult.Path)
                                        Catch
                                            'Item has already been added to the destination queue
                                        End Try
                                    Next
                                Case ItemBehaviourEnum.Exclude
                                    For Each loSearchResult In loSearchResultCollection
                                        Try
                                            loExcludeItems.Add(loSearchResult.Path, loSearchResult.Path)
                                        Catch
                                            'Item is already a excluded
                                        End Try
                                    Next
                            End Select
                            loSearchResultCollection.Dispose()
                        Case ItemBehaviourEnum.SendToManagerOf
                            ' An OU is not a user, so GetManager reads the OU's own managedBy.
                            loManagerDirectoryEntry = GetManager(loADHelper.FixDomainReference(loItem.Properties("path").ToString))
                            If loManagerDirectoryEntry Is Nothing Then Continue For
                            Try
                                loSendToItems.Add(loManagerDirectoryEntry.Path, loManagerDirectoryEntry.Path)
                            Catch
                                'manager is already a destination
                            End Try
                        Case ItemBehaviourEnum.SendToPeersOf
                            'Do nothing
                    End Select
                ' Groups, and any class not listed, add nothing.
                Case "group"

            End Select

        Next

        'Loop through all the Exclude items, and exclude them
        For Each lsExcludeItem In loExcludeItems
            ' Exclusions win no matter where they appear. For example, an OU sent to with members
            ' A, B and C, plus user B excluded, returns A and C. Remove throws for a key that is
            ' not present, and that error is swallowed.
            Try
                loSendToItems.Remove(lsExcludeItem)
            Catch
                'item does not exist
            End Try
        Next


        Return loSendToItems

    End Function

End Class

End Namespace
