' Stand-in for the document-library web service that the smart forms' K2SPS proxy
' (005 K2SPS/K2SPSList.vb) calls at {server}_vti_bin/K2SpsList.asmx; that server cannot be had here.
' It answers the operations K2DocAttachment and the library dialog call, with the proxy's SOAP
' namespace ("SourceCode"), actions ("SourceCode/<operation>"), element names and reply shapes
' (a ByRef ErrorMessage comes back beside the result). example/_vti_bin/K2SpsList.asmx serves it.
'
' Sites and folders are directories and documents are files under the folder named by the
' appSetting "DocumentLibraryRoot" (a relative path is taken from the site root; default
' App_Data/Library). The root is the top site "/"; any other directory holding a file named ".site"
' is a site, the rest are folders of the nearest site above them. A folder's check-out state is kept
' beside its documents in ".checkouts.xml":
'   <CheckOuts><Document Name="a.txt" Status="CheckedOut" CheckedOutBy="user" Comment="" /></CheckOuts>
' (Status None after a check-in, Comment the last check-in comment). Names starting with "." are
' not part of the library. Paths are matched without regard to case, as the callers lower-case URLs.
' When the root is missing it is made with one site, sites/demo, holding the folders
' "Shared Documents" and "Shared Documents/Reports".
'
' Replies: GetPortalSites and GetSubSites <Sites><Site>/sites/demo</Site>...</Sites>;
' GetSiteFolderTree <Folders><Folder Name="Shared Documents" Url="Shared Documents"><Folder
' Name="Reports" Url="Shared Documents/Reports" /></Folder></Folders> (Url relative to the site);
' DocumentDetailFromUrl <DocumentDetail><CheckOutStatus>None|CheckedOut</CheckOutStatus>
' <CheckedOutBy>user</CheckedOutBy></DocumentDetail>. A site argument is a path from the root
' without the leading "/" ("sites/demo"); a file URL is a full URL whose path is taken.
<WebService(Namespace:="SourceCode"), WebServiceBinding(Name:="K2SPSListSoap", Namespace:="SourceCode")> _
Public Class K2SpsList
    Inherits WebService

    Private Const SiteMarker As String = ".site"
    Private Const StateFile As String = ".checkouts.xml"
    Private Shared ReadOnly _lock As New Object

    <WebMethod(), SoapDocumentMethod("SourceCode/UploadDocumentFromUrl")> _
    Public Function UploadDocumentFromUrl(ByVal SiteUrl As String, ByVal FileUrl As String, <System.Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal oByte() As Byte, ByVal overWrite As Boolean, ByRef ErrorMessage As String) As Boolean
        SyncLock _lock
            Dim sFile As String = Document(SiteUrl, FileUrl, ErrorMessage)
            If sFile Is Nothing Then Return False
            If File.Exists(sFile) Then
                If Not overWrite Then
                    ErrorMessage = "The document " & FileUrl & " already exists."
                    Return False
                End If
                Dim oEntry As XmlElement = Entry(LoadState(sFile), sFile)
                If Not oEntry Is Nothing AndAlso oEntry.GetAttribute("Status") = "CheckedOut" AndAlso Not SameUser(oEntry.GetAttribute("CheckedOutBy")) Then
                    ErrorMessage = "The document " & FileUrl & " is checked out to " & oEntry.GetAttribute("CheckedOutBy") & "."
                    Return False
                End If
            End If
            If oByte Is Nothing Then oByte = New Byte() {}
            File.WriteAllBytes(sFile, oByte)
            ErrorMessage = ""
            Return True
        End SyncLock
    End Function

    <WebMethod(), SoapDocumentMethod("SourceCode/DeleteDocumentFromUrl")> _
    Public Function DeleteDocumentFromUrl(ByVal SiteUrl As String, ByVal FileUrl As String, ByRef ErrorMessage As String) As Boolean
        SyncLock _lock
            Dim sFile As String = ExistingDocument(SiteUrl, FileUrl, ErrorMessage)
            If sFile Is Nothing Then Return False
            Dim oState As XmlDocument = LoadState(sFile)
            Dim oEntry As XmlElement = Entry(oState, sFile)
            If Not oEntry Is Nothing Then
                If oEntry.GetAttribute("Status") = "CheckedOut" AndAlso Not SameUser(oEntry.GetAttribute("CheckedOutBy")) Then
                    ErrorMessage = "The document " & FileUrl & " is checked out to " & oEntry.GetAttribute("CheckedOutBy") & "."
                    Return False
                End If
                oState.DocumentElement.RemoveChild(oEntry)
                SaveState(oState, sFile)
            End If
            File.Delete(sFile)
            ErrorMessage = ""
            Return True
        End SyncLock
    End Function

    <WebMethod(), SoapDocumentMethod("SourceCode/DocumentDetailFromUrl")> _
    Public Function DocumentDetailFromUrl(ByVal SiteUrl As String, ByVal FileUrl As String, ByRef ErrorMessage As String) As String
        SyncLock _lock
            Dim sFile As String = ExistingDocument(SiteUrl, FileUrl, ErrorMessage)
            If sFile Is Nothing Then Return ""
            Dim oEntry As XmlElement = Entry(LoadState(sFile), sFile)
            Dim oDetail As New XmlDocument
            oDetail.AppendChild(oDetail.CreateElement("DocumentDetail"))
            If oEntry Is Nothing OrElse oEntry.GetAttribute("Status") <> "CheckedOut" Then
                oDetail.DocumentElement.AppendChild(oDetail.CreateElement("CheckOutStatus")).InnerText = "None"
                oDetail.DocumentElement.AppendChild(oDetail.CreateElement("CheckedOutBy"))
            Else
                oDetail.DocumentElement.AppendChild(oDetail.CreateElement("CheckOutStatus")).InnerText = "CheckedOut"
                oDetail.DocumentElement.AppendChild(oDetail.CreateElement("CheckedOutBy")).InnerText = oEntry.GetAttribute("CheckedOutBy")
            End If
            ErrorMessage = ""
            Return oDetail.OuterXml
        End SyncLock
    End Function

    <WebMethod(), SoapDocumentMethod("SourceCode/CheckInDocumentFromUrl")> _
    Public Function CheckInDocumentFromUrl(ByVal SiteUrl As String, ByVal FileUrl As String, ByVal comment As String, ByRef ErrorMessage As String) As Boolean
        SyncLock _lock
            Dim sFile As String = ExistingDocument(SiteUrl, FileUrl, ErrorMessage)
            If sFile Is Nothing Then Return False
            Dim oState As XmlDocument = LoadState(sFile)
            Dim oEntry As XmlElement = Entry(oState, sFile)
            If oEntry Is Nothing OrElse oEntry.GetAttribute("Status") <> "CheckedOut" Then
                ErrorMessage = "The document " & FileUrl & " is not checked out."
                Return False
            End If
            If Not SameUser(oEntry.GetAttribute("CheckedOutBy")) Then
                ErrorMessage = "The document " & FileUrl & " is checked out to " & oEntry.GetAttribute("CheckedOutBy") & "."
                Return False
            End If
            oEntry.SetAttribute("Status", "None")
            oEntry.SetAttribute("CheckedOutBy", "")
            oEntry.SetAttribute("Comment", IIf(comment Is Nothing, "", comment))
            SaveState(oState, sFile)
            ErrorMessage = ""
            Return True
        End SyncLock
    End Function

    <WebMethod(), SoapDocumentMethod("SourceCode/CheckOutDocumentFromUrl")> _
    Public Function CheckOutDocumentFromUrl(ByVal SiteUrl As String, ByVal FileUrl As String, ByRef ErrorMessage As String) As Boolean
        SyncLock _lock
            Dim sFile As String = ExistingDocument(SiteUrl, FileUrl, ErrorMessage)
            If sFile Is Nothing Then Return False
            Dim oState As XmlDocument = LoadState(sFile)
            Dim oEntry As XmlElement = Entry(oState, sFile)
            If oEntry Is Nothing Then
                oEntry = oState.DocumentElement.AppendChild(oState.CreateElement("Document"))
                oEntry.SetAttribute("Name", Path.GetFileName(sFile))
            ElseIf oEntry.GetAttribute("Status") = "CheckedOut" Then
                ErrorMessage = "The document " & FileUrl & " is already checked out to " & oEntry.GetAttribute("CheckedOutBy") & "."
                Return False
            End If
            oEntry.SetAttribute("Status", "CheckedOut")
            oEntry.SetAttribute("CheckedOutBy", UserName())
            SaveState(oState, sFile)
            ErrorMessage = ""
            Return True
        End SyncLock
    End Function

    <WebMethod(), SoapDocumentMethod("SourceCode/IsSite")> _
    Public Function IsSite(ByVal Url As String) As Boolean
        SyncLock _lock
            Dim sPath As String = Find(Url)
            Return Not sPath Is Nothing AndAlso IsSiteFolder(sPath)
        End SyncLock
    End Function

    ' The nearest site at or above the folder, as a path from the root without the leading "/".
    <WebMethod(), SoapDocumentMethod("SourceCode/ResolveSiteFromFolderUrl")> _
    Public Function ResolveSiteFromFolderUrl(ByVal Url As String) As String
        SyncLock _lock
            Dim sPath As String = Root()
            Dim sSite As String = sPath
            For Each sPart As String In Parts(Url)
                sPath = Child(sPath, sPart)
                If sPath Is Nothing Then Exit For
                If IsSiteFolder(sPath) Then sSite = sPath
            Next
            Return LibraryPath(sSite)
        End SyncLock
    End Function

    <WebMethod(), SoapDocumentMethod("SourceCode/GetPortalSites")> _
    Public Function GetPortalSites(ByRef ErrorMessage As String) As String
        SyncLock _lock
            ErrorMessage = ""
            Dim oSites As New XmlDocument
            oSites.AppendChild(oSites.CreateElement("Sites"))
            oSites.DocumentElement.AppendChild(oSites.CreateElement("Site")).InnerText = "/"
            AddSites(oSites.DocumentElement, Root())
            Return oSites.OuterXml
        End SyncLock
    End Function

    <WebMethod(), SoapDocumentMethod("SourceCode/GetSubSites")> _
    Public Function GetSubSites(ByVal SiteUrl As String) As String
        SyncLock _lock
            Dim sSite As String = SiteFolder(SiteUrl)
            If sSite Is Nothing Then Throw New ArgumentException("The site " & SiteUrl & " does not exist.")
            Dim oSites As New XmlDocument
            oSites.AppendChild(oSites.CreateElement("Sites"))
            AddSites(oSites.DocumentElement, sSite)
            Return oSites.OuterXml
        End SyncLock
    End Function

    <WebMethod(), SoapDocumentMethod("SourceCode/GetSiteFolderTree")> _
    Public Function GetSiteFolderTree(ByVal SiteUrl As String, ByRef ErrorMessage As String) As String
        SyncLock _lock
            Dim sSite As String = SiteFolder(SiteUrl)
            If sSite Is Nothing Then
                ErrorMessage = "The site " & SiteUrl & " does not exist."
                Return ""
            End If
            Dim oFolders As New XmlDocument
            oFolders.AppendChild(oFolders.CreateElement("Folders"))
            AddFolders(oFolders.DocumentElement, sSite, "")
            ErrorMessage = ""
            Return oFolders.OuterXml
        End SyncLock
    End Function

    ' Every site below sFolder that no other site below it holds, as "/sites/demo".
    Private Sub AddSites(ByVal oParent As XmlElement, ByVal sFolder As String)
        For Each sChild As String In Folders(sFolder)
            If IsSiteFolder(sChild) Then
                oParent.AppendChild(oParent.OwnerDocument.CreateElement("Site")).InnerText = "/" & LibraryPath(sChild)
            Else
                AddSites(oParent, sChild)
            End If
        Next
    End Sub

    ' The folders below sFolder down to the next sites, nested; Url is the path from the site.
    Private Sub AddFolders(ByVal oParent As XmlElement, ByVal sFolder As String, ByVal sUrl As String)
        For Each sChild As String In Folders(sFolder)
            If Not IsSiteFolder(sChild) Then
                Dim oFolder As XmlElement = oParent.AppendChild(oParent.OwnerDocument.CreateElement("Folder"))
                oFolder.SetAttribute("Name", Path.GetFileName(sChild))
                oFolder.SetAttribute("Url", sUrl & Path.GetFileName(sChild))
                AddFolders(oFolder, sChild, sUrl & Path.GetFileName(sChild) & "/")
            End If
        Next
    End Sub

    ' The library's folder, made with the seed site when missing.
    Private Function Root() As String
        Dim sRoot As String = System.Configuration.ConfigurationManager.AppSettings("DocumentLibraryRoot")
        If sRoot Is Nothing OrElse sRoot = "" Then sRoot = "App_Data/Library"
        sRoot = Path.GetFullPath(Path.Combine(HttpRuntime.AppDomainAppPath, sRoot))
        If Not Directory.Exists(sRoot) Then
            Directory.CreateDirectory(Path.Combine(sRoot, "sites/demo/Shared Documents/Reports"))
            File.WriteAllText(Path.Combine(sRoot, "sites/demo/" & SiteMarker), "")
        End If
        Return sRoot.TrimEnd("/"c)
    End Function

    ' A URL's or library path's parts: "http://srv/sites/demo/a.txt" and "sites/demo/a.txt" both
    ' give sites, demo, a.txt.
    Private Shared Function Parts(ByVal sUrl As String) As String()
        If sUrl Is Nothing Then sUrl = ""
        If sUrl.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse sUrl.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then sUrl = Uri.UnescapeDataString(New Uri(sUrl).AbsolutePath)
        Return sUrl.Split(New Char() {"/"c, "\"c}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ' The entry of a folder named sName in any case, or Nothing (also for names starting with ".").
    Private Shared Function Child(ByVal sFolder As String, ByVal sName As String) As String
        If sName.StartsWith(".") OrElse Not Directory.Exists(sFolder) Then Return Nothing
        For Each sEntry As String In Directory.GetFileSystemEntries(sFolder)
            If String.Equals(Path.GetFileName(sEntry), sName, StringComparison.OrdinalIgnoreCase) Then Return sEntry
        Next
        Return Nothing
    End Function

    ' The file or folder a URL or library path names, or Nothing.
    Private Function Find(ByVal sUrl As String) As String
        Dim sPath As String = Root()
        For Each sPart As String In Parts(sUrl)
            sPath = Child(sPath, sPart)
            If sPath Is Nothing Then Return Nothing
        Next
        Return sPath
    End Function

    Private Shared Function Folders(ByVal sFolder As String) As String()
        Dim oFolders As New List(Of String)
        For Each sChild As String In Directory.GetDirectories(sFolder)
            If Not Path.GetFileName(sChild).StartsWith(".") Then oFolders.Add(sChild)
        Next
        oFolders.Sort(StringComparer.OrdinalIgnoreCase)
        Return oFolders.ToArray
    End Function

    Private Function IsSiteFolder(ByVal sPath As String) As Boolean
        Return Directory.Exists(sPath) AndAlso (sPath = Root() OrElse File.Exists(Path.Combine(sPath, SiteMarker)))
    End Function

    Private Function SiteFolder(ByVal SiteUrl As String) As String
        Dim sSite As String = Find(SiteUrl)
        If sSite Is Nothing OrElse Not IsSiteFolder(sSite) Then Return Nothing
        Return sSite
    End Function

    ' A folder's path from the root, without a leading "/" ("" for the root).
    Private Function LibraryPath(ByVal sPath As String) As String
        Return sPath.Substring(Root().Length).Replace("\"c, "/"c).Trim("/"c)
    End Function

    ' The file a document URL names in a folder of the site (it need not exist yet), or Nothing
    ' with the reason in ErrorMessage.
    Private Function Document(ByVal SiteUrl As String, ByVal FileUrl As String, ByRef ErrorMessage As String) As String
        Dim sSite As String = SiteFolder(SiteUrl)
        If sSite Is Nothing Then
            ErrorMessage = "The site " & SiteUrl & " does not exist."
            Return Nothing
        End If
        Dim sParts() As String = Parts(FileUrl)
        If sParts.Length = 0 OrElse sParts(sParts.Length - 1).StartsWith(".") Then
            ErrorMessage = "The document name in " & FileUrl & " is not valid."
            Return Nothing
        End If
        Dim sFolder As String = Find(String.Join("/", sParts, 0, sParts.Length - 1))
        If sFolder Is Nothing OrElse Not Directory.Exists(sFolder) Then
            ErrorMessage = "The folder of " & FileUrl & " does not exist."
            Return Nothing
        End If
        If Not (sFolder & "/").StartsWith(sSite & "/") Then
            ErrorMessage = "The document " & FileUrl & " is not in the site " & SiteUrl & "."
            Return Nothing
        End If
        Dim sFile As String = Child(sFolder, sParts(sParts.Length - 1))
        If sFile Is Nothing Then sFile = Path.Combine(sFolder, sParts(sParts.Length - 1))
        If Directory.Exists(sFile) Then
            ErrorMessage = FileUrl & " is a folder."
            Return Nothing
        End If
        Return sFile
    End Function

    Private Function ExistingDocument(ByVal SiteUrl As String, ByVal FileUrl As String, ByRef ErrorMessage As String) As String
        Dim sFile As String = Document(SiteUrl, FileUrl, ErrorMessage)
        If Not sFile Is Nothing AndAlso Not File.Exists(sFile) Then
            ErrorMessage = "The document " & FileUrl & " does not exist."
            Return Nothing
        End If
        Return sFile
    End Function

    ' The check-out state of the document's folder.
    Private Shared Function LoadState(ByVal sFile As String) As XmlDocument
        Dim oState As New XmlDocument
        Dim sState As String = Path.Combine(Path.GetDirectoryName(sFile), StateFile)
        If File.Exists(sState) Then oState.Load(sState) Else oState.LoadXml("<CheckOuts />")
        Return oState
    End Function

    Private Shared Sub SaveState(ByVal oState As XmlDocument, ByVal sFile As String)
        oState.Save(Path.Combine(Path.GetDirectoryName(sFile), StateFile))
    End Sub

    Private Shared Function Entry(ByVal oState As XmlDocument, ByVal sFile As String) As XmlElement
        For Each oEntry As XmlElement In oState.DocumentElement.SelectNodes("Document")
            If String.Equals(oEntry.GetAttribute("Name"), Path.GetFileName(sFile), StringComparison.OrdinalIgnoreCase) Then Return oEntry
        Next
        Return Nothing
    End Function

    ' The caller as the site's authentication knows it ("" when anonymous).
    Private Function UserName() As String
        If Context.User Is Nothing Then Return ""
        Return Context.User.Identity.Name
    End Function

    Private Function SameUser(ByVal sUser As String) As Boolean
        Return String.Equals(sUser.Trim, UserName.Trim, StringComparison.OrdinalIgnoreCase)
    End Function

End Class
