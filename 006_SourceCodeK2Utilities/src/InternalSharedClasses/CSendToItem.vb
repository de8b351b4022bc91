' Describes one recipient of a send-to behaviour by name, directory path and type string. For
' user, group and organizational unit types whose name has no backslash, the constructor prefixes
' the NetBIOS name that DSHelper derives from the path. The other listed types keep the name
' unchanged. domainDNS builds an LDAP URL: for field-like types it uses the name's domain prefix
' or the default domain, and for directory types it uses a domain controller looked up by path.
Option Compare Text
Option Explicit On
Option Strict On
Namespace InternalSharedClasses
Public Class CSendToItem
    Private m_Name As String
    Private m_Path As String
    Private m_Type As String
    Public Parent As CSentToItems
    Public _TreeObject As System.Windows.Forms.TreeNode

    Public Sub Remove()
        Parent.Remove(Me)
    End Sub
    Public Sub New()
    End Sub
    Public Sub New(ByVal Name As String, ByVal Path As String, ByVal Type As String, Optional ByVal K2Context As K2Utilities.DSHelper.K2Context = K2Utilities.DSHelper.K2Context.Studio)

        Dim DSHELPER As K2Utilities.DSHelper
        ' A type outside both lists leaves m_Name as Nothing, because the Name argument is then
        ' not stored.
        Select Case Type
            Case "originator", "xmlfield", "datafield", "destq"
                m_Name = Name
            Case "user", "organizationalunit", "group"
                If Name.IndexOf("\") > 0 Then
                    m_Name = Name
                Else
                    DSHELPER = New K2Utilities.DSHelper(K2Utilities.DSHelper.DSHelperNewOptionsEnum.None)
                    m_Name = DSHELPER.GetNetBiosNameFromDNS(Path, K2Context) & Name
                End If
        End Select
        m_Path = Path
        m_Type = Type
    End Sub
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal strName As String)
            If strName.IndexOf("\") > 0 Then
                m_Name = strName
            Else
                m_Name = strName
            End If
        End Set
    End Property
    Public Property Path() As String
        Get
            Return m_Path
        End Get
        Set(ByVal destPath As String)
            m_Path = destPath
        End Set
    End Property
    Public Property Type() As String
        Get
            Return m_Type
        End Get
        Set(ByVal destType As String)
            m_Type = destType
        End Set
    End Property
    Public ReadOnly Property domainDNS() As String
        Get
            Select Case Type
                Case "originator", "xmlfield", "datafield", "destq"
                    Dim sDomain As String = ""
                    Dim DSHELPER As K2Utilities.DSHelper = New K2Utilities.DSHelper(K2Utilities.DSHelper.DSHelperNewOptionsEnum.None)
                    If Name.IndexOf("\") > 0 Then
                        sDomain = DSHELPER.GetDNSNameFromNetBios(Name.Substring(0, Name.IndexOf("\")))
                        Return "LDAP://" & sDomain
                    Else
                        Return "LDAP://" & DSHELPER.GetDefaultLDAPDomain()
                    End If
                Case "user", "organizationalunit", "group"
                    Dim sDCName As String = ""
                    Dim DSHELPER As K2Utilities.DSHelper = New K2Utilities.DSHelper(K2Utilities.DSHelper.DSHelperNewOptionsEnum.None)
                    sDCName = DSHELPER.GetDCName(m_Path)
                    Return "LDAP://" & sDCName
            End Select
        End Get
    End Property
End Class
End Namespace
