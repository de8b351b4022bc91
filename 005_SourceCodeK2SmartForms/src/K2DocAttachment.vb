' Provides a server control that lists the documents recorded in one XML document of the hosting
' K2SmartForm page and lets the user add, remove, check in and check out those documents through
' the K2SPSList web service at the bound server. Bind resolves the AttachedDocuments,
' SharePointServer and DocumentLibrary expressions against process or activity data and records
' which entry of the page's XMLDocuments holds the document list. CreateChildControls and
' OnPreRender build the file list from that XML, and RenderChildren writes the toolbar, the list
' and the add, remove, check-in and error panels. OnBubbleEvent routes button commands to handlers
' that call the service, rewrite the XML through BuildXML and raise the matching events. Panel
' visibility and the selected row survive postbacks as view state flags and indexes, and data rows
' in the list table start at index 1 because the header is added first as row 0.
Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.Web.UI.WebControls
Imports System.Xml
Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Threading
Imports System.Text
Imports SourceCode.K2Utilities
Imports TreeView = Microsoft.Web.UI.WebControls.TreeView
Imports TreeNode = Microsoft.Web.UI.WebControls.TreeNode

''' <summary>
''' The toolbox markup gives the control its tag prefix, and AttachedDocuments is the property a
''' designer's property grid selects first.
''' </summary>
<ToolboxData("<K2:K2DocAttachment runat=""server""></K2:K2DocAttachment>"), _
DefaultProperty("AttachedDocuments")> _
Public Class K2DocAttachment
    Inherits System.Web.UI.WebControls.WebControl
    Implements INamingContainer

    ''' <summary>
    ''' Each event is raised by the handler of the matching command after it has updated the panel
    ''' flags and, for the OK commands, called the service. Most handlers raise their event even
    ''' when the operation ended in CreateError; the check-in and check-out handlers instead return
    ''' early, without raising, when the document detail request reports an error.
    ''' </summary>
    Event AddDocumentCancel As EventHandler
    Event AddDocumentOK As EventHandler
    Event RemoveDocument As EventHandler
    Event RemoveDocumentOK As EventHandler
    Event RemoveDocumentCancel As EventHandler
    Event CheckInDocument As EventHandler
    Event CheckInDocumentOK As EventHandler
    Event CheckInDocumentCancel As EventHandler
    Event CheckOutDocument As EventHandler

    ''' <summary>
    ''' Backing fields for the properties below. Every bound property reads and writes view state
    ''' and only copies the value into its field, so these fields hold nothing that survives a
    ''' postback on their own.
    ''' </summary>
    Dim _spsDocuments As String
    Dim _spsDocumentsTNS As String
    ''' <summary>
    ''' Starts as the default list path, which the AttachedDocumentsXPath getter keeps returning
    ''' while view state holds no value of its own.
    ''' </summary>
    Dim _spsDocumentsXPath As String = "/spsdocuments/documents"
    Dim _spsDocumentsXMLIndex As String
    Dim _spsServer As String
    Dim _spsServerTNS As String
    Dim _spsServerXPath As String
    Dim _spsServerValue As String
    Dim _spsServerXMLIndex As Integer
    Dim _library As String
    Dim _libraryServer As String
    Dim _libraryTNS As String
    Dim _libraryXPath As String
    Dim _libraryValue As String
    Dim _libraryXMLIndex As Integer
    ''' <summary>
    ''' The handlers that open one of the add, remove and check-in panels clear the other two flags
    ''' first, so one panel is shown at a time; the error flag is independent of them.
    ''' </summary>
    Dim _addfileflag As Boolean
    Dim _removefileflag As Boolean
    Dim _checkinfileflag As Boolean
    Dim _errorflag As Boolean
    Dim _errorMsg As String
    ''' <summary>
    ''' Row indexes into _FileListTable of the row whose button was pressed. Index 0 is the header
    ''' row, so the handlers treat only values above 0 as a real selection.
    ''' </summary>
    Dim _removeIndex As Integer
    Dim _checkinIndex As Integer
    Dim _checkoutIndex As Integer
    ''' <summary>
    ''' Held only in memory, unlike the view-state-backed members, so it starts False on each
    ''' request.
    ''' </summary>
    Dim _initialized As Boolean

#Region "Child Controls"
    ''' <summary>
    ''' Both start True, matching the getters' default when view state has no entry for them.
    ''' </summary>
    Dim _allowAdd As Boolean = True
    Dim _allowRemove As Boolean = True
    ''' <summary>
    ''' Destination tree for uploads. Each node's NodeData is "KIND|site|folder" or "ROOT|server",
    ''' and the kind field decides which service call runs when the node is selected or expanded.
    ''' </summary>
    Dim WithEvents _AddFileSiteTree As TreeView
    Dim _AddImageButton As ImageButton
    Dim _RefreshImageButton As ImageButton
    ''' <summary>
    ''' Header in row 0, then one row per listed document. Each row's attributes (server, site,
    ''' workspace, folder, docname, url) are what the remove, check-in, check-out and add handlers
    ''' read back.
    ''' </summary>
    Dim _FileListTable As Table
    Dim _AddFileTable As Table
    Dim _RemoveFileTable As Table
    Dim _CheckInFileTable As Table
    Dim _ErrorLabel As Label
    Dim _ErrorImage As Image
    Dim _AddFileLabel As Label
    ''' <summary>
    ''' File input whose PostedFile supplies the upload bytes and whose Value supplies the document
    ''' name used in the destination URL.
    ''' </summary>
    Dim _AddFileBrowse As HtmlControls.HtmlInputFile
    Dim _AddFileOKButton As Button
    Dim _AddFileCancelButton As Button
    Dim _RemoveFileLabel As Label
    ''' <summary>
    ''' Decides whether removal also deletes the file on the server or only drops it from the XML
    ''' list.
    ''' </summary>
    Dim _RemoveFileCheckbox As CheckBox
    Dim _RemoveOKButton As Button
    Dim _RemoveCancelButton As Button
    Dim _CheckInLabel As Label
    ''' <summary>
    ''' Free-text comments passed to the check-in call after trimming.
    ''' </summary>
    Dim _CheckInComments As TextBox
    Dim _CheckInOKButton As Button
    Dim _CheckInCancelButton As Button
#End Region

    <Bindable(False), Browsable(False), DefaultValue(False), Category("K2")> _
    Private Property AddFileFlag() As Boolean
        Get
            ' A missing view state entry converts from Nothing to False, so every panel and error
            ' flag starts closed on first load.
            _addfileflag = ViewState("AddFileFlag")
            Return _addfileflag
        End Get
        Set(ByVal Value As Boolean)
            _addfileflag = Value
            ViewState("AddFileFlag") = _addfileflag
        End Set
    End Property

    <Bindable(False), Browsable(False), DefaultValue(False), Category("K2")> _
    Private Property ErrorFlag() As Boolean
        Get
            _errorflag = ViewState("ErrorFlag")
            Return _errorflag
        End Get
        Set(ByVal Value As Boolean)
            _errorflag = Value
            ViewState("ErrorFlag") = _errorflag
            ' Setting the flag to True also blanks the stored message, which is why CreateError
            ' sets ErrorFlag before it sets ErrorMessage.
            If _errorflag Then ErrorMessage = ""
        End Set
    End Property

    <Bindable(False), Browsable(False), DefaultValue(""), Category("K2")> _
    Private Property ErrorMessage() As String
        Get
            _errorMsg = ViewState("ErrorMessage")
            Return _errorMsg
        End Get
        Set(ByVal Value As String)
            _errorMsg = Value
            ViewState("ErrorMessage") = _errorMsg
        End Set
    End Property

    <Bindable(False), Browsable(False), DefaultValue(False), Category("K2")> _
    Private Property RemoveFileFlag() As Boolean
        Get
            _removefileflag = ViewState("RemoveFileFlag")
            Return _removefileflag
        End Get
        Set(ByVal Value As Boolean)
            _removefileflag = Value
            ViewState("RemoveFileFlag") = _removefileflag
        End Set
    End Property

    <Bindable(False), Browsable(False), DefaultValue(False), Category("K2")> _
    Private Property CheckInFileFlag() As Boolean
        Get
            _checkinfileflag = ViewState("CheckInFileFlag")
            Return _checkinfileflag
        End Get
        Set(ByVal Value As Boolean)
            _checkinfileflag = Value
            ViewState("CheckInFileFlag") = _checkinfileflag
        End Set
    End Property

    <Bindable(False), Browsable(False), Category("K2")> _
    Private Property RemoveIndex() As Integer
        Get
            ' An unset index converts from Nothing to 0, the header row, which the handlers treat
            ' as no selection.
            _removeIndex = ViewState("RemoveIndex")
            Return _removeIndex
        End Get
        Set(ByVal Value As Integer)
            _removeIndex = Value
            ViewState("RemoveIndex") = _removeIndex
        End Set
    End Property

    <Bindable(False), Browsable(False), Category("K2")> _
    Private Property CheckInIndex() As Integer
        Get
            _checkinIndex = ViewState("CheckInIndex")
            Return _checkinIndex
        End Get
        Set(ByVal Value As Integer)
            _checkinIndex = Value
            ViewState("CheckInIndex") = _checkinIndex
        End Set
    End Property

    <Bindable(False), Browsable(False), Category("K2")> _
    Private Property CheckOutIndex() As Integer
        Get
            _checkoutIndex = ViewState("CheckOutIndex")
            Return _checkoutIndex
        End Get
        Set(ByVal Value As Integer)
            _checkoutIndex = Value
            ViewState("CheckOutIndex") = _checkoutIndex
        End Set
    End Property

    <Bindable(True), Browsable(True), Category("K2")> _
    Public Property AllowAdd() As Boolean
        Get
            ' A missing entry means the property was never set, so adding defaults to enabled; an
            ' explicit False is kept across postbacks because it is stored in view state.
            If ViewState("AllowAdd") Is Nothing Then
                _allowAdd = True
            Else
                _allowAdd = ViewState("AllowAdd")
            End If
            Return _allowAdd
        End Get
        Set(ByVal Value As Boolean)
            _allowAdd = Value
            ViewState("AllowAdd") = _allowAdd
        End Set
    End Property

    <Bindable(True), Browsable(True), Category("K2")> _
    Public Property AllowRemove() As Boolean
        Get
            ' Same defaulting as AllowAdd: removal is enabled unless a page or designer stored
            ' False.
            If ViewState("AllowRemove") Is Nothing Then
                _allowRemove = True
            Else
                _allowRemove = ViewState("AllowRemove")
            End If
            Return _allowRemove
        End Get
        Set(ByVal Value As Boolean)
            _allowRemove = Value
            ViewState("AllowRemove") = _allowRemove
        End Set
    End Property

    <Bindable(True), DefaultValue(""), Category("K2"), EditorAttribute(GetType(SourceCode.K2SmartForms.Design.K2DataFieldTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property AttachedDocuments() As String
        Get
            ' Holds the binding expression, for example "ProcXML: AttachedDocuments", not the list
            ' itself; BindProperty parses it, and the list lives in the page's XMLDocuments at
            ' AttachedDocumentsXmlIndex.
            _spsDocuments = ViewState("AttachedDocuments")
            Return _spsDocuments
        End Get
        Set(ByVal Value As String)
            _spsDocuments = Value
            ViewState("AttachedDocuments") = _spsDocuments
        End Set
    End Property

    <Bindable(False), Browsable(False), DefaultValue(""), Category("K2")> _
    Private Property AttachedDocumentsTNS() As String
        Get
            ' Target namespace of the bound XML. BuildXML overwrites it with the namespace URI of
            ' the container node it finds, and an empty value makes it evaluate the XPath without
            ' a namespace manager.
            _spsDocumentsTNS = ViewState("AttachedDocumentsTNS")
            Return _spsDocumentsTNS
        End Get
        Set(ByVal Value As String)
            _spsDocumentsTNS = Value
            ViewState("AttachedDocumentsTNS") = _spsDocumentsTNS
        End Set
    End Property

    <Bindable(True), DefaultValue(""), Category("K2"), EditorAttribute(GetType(SourceCode.K2SmartForms.Design.K2SchemaBrowserTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property AttachedDocumentsXPath() As String
        Get
            ' When view state has no value and the documents are bound to the process XML field
            ' AttachedDocuments, the default list path is used; in other empty cases the getter
            ' returns whatever the field last held, which starts as that same path.
            If ViewState("AttachedDocumentsXPath") Is Nothing Then
                If AttachedDocuments = "ProcXML: AttachedDocuments" Then _spsDocumentsXPath = "/spsdocuments/documents"
            Else
                _spsDocumentsXPath = ViewState("AttachedDocumentsXPath")
            End If
            ' Repeats the test with an equality check, which in Visual Basic is also true for
            ' Nothing, so a stored empty string falls back exactly like a missing entry.
            If ViewState("AttachedDocumentsXPath") = "" Then
                If AttachedDocuments = "ProcXML: AttachedDocuments" Then _spsDocumentsXPath = "/spsdocuments/documents"
            Else
                _spsDocumentsXPath = ViewState("AttachedDocumentsXPath")
            End If
            Return _spsDocumentsXPath
        End Get
        Set(ByVal Value As String)
            _spsDocumentsXPath = Value
            ViewState("AttachedDocumentsXPath") = _spsDocumentsXPath
        End Set
    End Property

    <Bindable(False), Browsable(False), DefaultValue(""), Category("K2")> _
    Public Property AttachedDocumentsXmlIndex() As Integer
        Get
            ' Index into the page's XMLDocuments list, set by BindProperty for PROCXML and ACTXML
            ' bindings; it reads as 0 when never bound.
            _spsDocumentsXMLIndex = ViewState("AttachedDocumentsXmlIndex")
            Return _spsDocumentsXMLIndex
        End Get
        Set(ByVal Value As Integer)
            _spsDocumentsXMLIndex = Value
            ViewState("AttachedDocumentsXmlIndex") = _spsDocumentsXMLIndex
        End Set
    End Property

    <Bindable(True), DefaultValue(""), Category("K2"), EditorAttribute(GetType(SourceCode.K2SmartForms.Design.K2PropertyBindingsTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property SharePointServer() As String
        Get
            ' Either a literal server URL or an expression such as "ProcData: ServerField";
            ' BindProperty resolves it into SharePointServerValue.
            _spsServer = ViewState("SharePointServer")
            Return _spsServer
        End Get
        Set(ByVal Value As String)
            _spsServer = Value
            ViewState("SharePointServer") = _spsServer
        End Set
    End Property

    <Bindable(False), Browsable(False), DefaultValue(""), Category("K2")> _
    Private Property SharePointServerTNS() As String
        Get
            _spsServerTNS = ViewState("SharePointServerTNS")
            Return _spsServerTNS
        End Get
        Set(ByVal Value As String)
            _spsServerTNS = Value
            ViewState("SharePointServerTNS") = _spsServerTNS
        End Set
    End Property

    <Bindable(True), DefaultValue(""), Category("K2"), EditorAttribute(GetType(SourceCode.K2SmartForms.Design.K2SchemaBrowserTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property SharePointServerXPath() As String
        Get
            ' XPath into the bound XML field that BindProperty uses to read the server URL when
            ' the expression is a PROCXML or ACTXML binding.
            _spsServerXPath = ViewState("SharePointServerXPATH")
            Return _spsServerXPath
        End Get
        Set(ByVal Value As String)
            _spsServerXPath = Value
            ViewState("SharePointServerXPATH") = _spsServerXPath
        End Set
    End Property

    <Bindable(False), Browsable(False), Category("K2")> _
    Private Property SharePointServerXmlIndex() As Integer
        Get
            ' Index of the XML document the server value was read from, stored by BindProperty
            ' alongside the namespace.
            _spsServerXMLIndex = ViewState("SharePointServerXmlIndex")
            Return _spsServerXMLIndex
        End Get
        Set(ByVal Value As Integer)
            _spsServerXMLIndex = Value
            ViewState("SharePointServerXmlIndex") = _spsServerXMLIndex
        End Set
    End Property

    <Bindable(False), Browsable(False), DefaultValue(""), Category("K2")> _
    Public Property SharePointServerValue() As String
        Get
            _spsServerValue = ViewState("SharePointServerValue")
            If _spsServerValue <> "" AndAlso Not _spsServerValue.EndsWith("/") Then _spsServerValue &= "/"
            Return _spsServerValue
        End Get
        Set(ByVal Value As String)
            _spsServerValue = Value
            ViewState("SharePointServerValue") = _spsServerValue
        End Set
    End Property

    <Bindable(False), Browsable(False), DefaultValue(""), Category("K2")> _
    Private Property ClientFilesURLPrefix() As String
        Get
            ' Cached prefix for image and script URLs, filled on first use by GetClientFileURL and
            ' kept in view state so later requests reuse it instead of repeating the configuration
            ' lookup.
            Return ViewState("ClientFilesURLPrefix")
        End Get
        Set(ByVal Value As String)
            ViewState("ClientFilesURLPrefix") = Value
        End Set
    End Property

#Region "Document Library Properties"

    <Bindable(True), Category("K2"), EditorAttribute(GetType(SourceCode.K2SmartForms.Design.K2SPSLibraryPropertyBindingsTypeEditor), GetType(System.Drawing.Design.UITypeEditor)), DefaultValue("")> _
    Public Property DocumentLibrary() As String
        Get
            ' Binding expression for a preset upload destination; when it resolves to a non-empty
            ' DocumentLibraryValue, the add panel's tree is rooted at that site or folder instead
            ' of the portal site list.
            _library = ViewState("Library")
            Return _library
        End Get
        Set(ByVal Value As String)
            _library = Value
            ViewState("Library") = _library
        End Set
    End Property

    <Bindable(False), Browsable(False), DefaultValue(""), Category("K2")> _
    Private Property DocumentLibraryTNS() As String
        Get
            ' Namespace of the XML field the library path was read from, recorded by BindProperty.
            _libraryTNS = ViewState("LibraryTNS")
            Return _libraryTNS
        End Get
        Set(ByVal Value As String)
            _libraryTNS = Value
            ViewState("LibraryTNS") = _libraryTNS
        End Set
    End Property

    <DesignOnly(True), Bindable(False), DefaultValue(""), Category("K2 (Design Time Only)")> _
  Public Property DocumentLibraryServer() As String
        Get
            ' Marked as design-time only, so its value serves the designer's type editors rather
            ' than the run-time binding.
            _libraryServer = ViewState("LibraryServer")
            Return _libraryServer
        End Get
        Set(ByVal Value As String)
            _libraryServer = Value
            ViewState("LibraryServer") = _libraryServer
        End Set
    End Property

    <Bindable(True), Category("K2"), EditorAttribute(GetType(SourceCode.K2SmartForms.Design.K2SchemaBrowserTypeEditor), GetType(System.Drawing.Design.UITypeEditor)), DefaultValue("")> _
    Public Property DocumentLibraryXPath() As String
        Get
            ' XPath used by BindProperty to read the library path out of a bound XML field.
            _libraryXPath = ViewState("LibraryXPath")
            Return _libraryXPath
        End Get
        Set(ByVal Value As String)
            _libraryXPath = Value
            ViewState("LibraryXPath") = _libraryXPath
        End Set
    End Property

    <Bindable(False), Browsable(False), Category("K2")> _
    Private Property DocumentLibraryXmlIndex() As String
        Get
            ' Index of the XML document the library path was read from, stored by BindProperty.
            _libraryXMLIndex = ViewState("LibraryXmlIndex")
            Return _libraryXMLIndex
        End Get
        Set(ByVal Value As String)
            _libraryXMLIndex = Value
            ViewState("LibraryXmlIndex") = _libraryXMLIndex
        End Set
    End Property

    <Bindable(False), Browsable(False), DefaultValue(""), Category("K2")> _
    Public Property DocumentLibraryValue() As String
        Get
            ' Resolved library path with a trailing slash added on read, so "sites/hr/Docs" reads
            ' back as "sites/hr/Docs/"; BuildSiteTreeRoot passes it to the service as a folder or
            ' site URL.
            _libraryValue = ViewState("LibraryValue")
            If _libraryValue <> "" AndAlso Not _libraryValue.EndsWith("/") Then _libraryValue &= "/"
            Return _libraryValue
        End Get
        Set(ByVal Value As String)
            _libraryValue = Value
            ViewState("LibraryValue") = _libraryValue
        End Set
    End Property

#End Region

    Private Property Initialized() As Boolean
        Get
            Return _initialized
        End Get
        Set(ByVal Value As Boolean)
            _initialized = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes the control as one bordered table: a toolbar row with the add and refresh buttons,
    ''' the document list row, then one row each for the add, remove, check-in and error panels,
    ''' each wrapped in a div whose display style follows its view state flag. The div ids are
    ''' ClientID plus _addDiv, _removeDiv, _checkinDiv or _errorDiv. Any failure is shown in a
    ''' message box on the design surface and reported through CreateError at run time.
    ''' </summary>
    Protected Overrides Sub RenderChildren(ByVal writer As System.Web.UI.HtmlTextWriter)
        Try
            ' Builds the child controls if CreateChildControls has not run yet, because every
            ' child field below is dereferenced while rendering.
            EnsureChildControls()
            EnableViewState = True

            Dim borderColorText As String
            Try

                ' Color.Name gives the known name for named colors and an eight-digit ARGB hex
                ' string otherwise; a leading "FF" (fully opaque) is replaced by "#", so
                ' "ff336699" becomes "#336699", while other alpha values pass through unchanged.
                If BorderColor.IsNamedColor Then
                    borderColorText = BorderColor.Name
                ElseIf Strings.Left(BorderColor.Name, 2).ToUpper() = "FF" Then
                    borderColorText = "#" & Mid(BorderColor.Name, 3)
                Else
                    borderColorText = BorderColor.Name
                End If
            Catch
                borderColorText = 0
            End Try

            ' Repeats the same colour, width and style on all four sides of the outer table, since
            ' the table is written by hand and does not pick up the control's own border
            ' rendering.
            Dim borderStyleText As String = "border-right: " & borderColorText & " " & BorderWidth.ToString & " " & BorderStyle & _
            "; border-top: " & borderColorText & " " & BorderWidth.ToString & " " & BorderStyle & _
            "; border-left: " & borderColorText & " " & BorderWidth.ToString & " " & BorderStyle & _
            "; border-bottom: " & borderColorText & " " & BorderWidth.ToString & " " & BorderStyle & ";"

            writer.AddAttribute(HtmlTextWriterAttribute.Style, borderStyleText)

            writer.AddAttribute(HtmlTextWriterAttribute.Cellpadding, "2")
            writer.AddAttribute(HtmlTextWriterAttribute.Cellspacing, "0")
            writer.RenderBeginTag(HtmlTextWriterTag.Table)

            ' Toolbar row: the add button in a fixed 64-pixel cell, the refresh button in a cell
            ' that takes the remaining width.
            writer.AddAttribute(HtmlTextWriterAttribute.Height, "20px")
            writer.RenderBeginTag(HtmlTextWriterTag.Tr)
            writer.AddAttribute(HtmlTextWriterAttribute.Width, "64px")
            writer.RenderBeginTag(HtmlTextWriterTag.Td)
            SetFont(_AddImageButton)
            _AddImageButton.RenderControl(writer)
            writer.RenderEndTag()
            writer.AddAttribute(HtmlTextWriterAttribute.Width, "100%")
            writer.RenderBeginTag(HtmlTextWriterTag.Td)
            SetFont(_RefreshImageButton)
            _RefreshImageButton.RenderControl(writer)
            writer.RenderEndTag()
            writer.RenderEndTag()

            ' List row spans both toolbar columns so the file list gets the full width.
            writer.AddAttribute(HtmlTextWriterAttribute.Valign, "Top")
            writer.RenderBeginTag(HtmlTextWriterTag.Tr)
            writer.AddAttribute(HtmlTextWriterAttribute.Width, "100%")
            writer.AddAttribute(HtmlTextWriterAttribute.Colspan, "2")
            writer.RenderBeginTag(HtmlTextWriterTag.Td)
            SetFont(_FileListTable)
            Try
                With _FileListTable
                    ' The list is cleared and rebuilt from the XML at render time. Without an
                    ' HttpContext, as on the design surface, only the header is drawn because the
                    ' page's XML and the service are not available there.
                    .Controls.Clear()
                    .Rows.Clear()
                    If Me.Context Is Nothing Then ' App is in design mode. Create dummy list.
                        CreateFileListHeader(_FileListTable)
                    Else
                        RenderAttachedDocuments(_FileListTable)
                    End If
                    .RenderControl(writer)
                End With
            Catch ex As Exception
                With _FileListTable
                    .Controls.Clear()
                    .Rows.Clear()
                    ' Just create header on error.
                    CreateFileListHeader(_FileListTable)
                    .RenderControl(writer)
                End With
            End Try
            writer.RenderEndTag()
            writer.RenderEndTag()

            ' Add panel row; its height is 0 so that it takes no space while the div inside it is
            ' hidden.
            writer.AddAttribute(HtmlTextWriterAttribute.Height, "0px")
            writer.AddAttribute(HtmlTextWriterAttribute.Valign, "Top")
            writer.RenderBeginTag(HtmlTextWriterTag.Tr)
            writer.AddAttribute(HtmlTextWriterAttribute.Width, "100%")
            writer.AddAttribute(HtmlTextWriterAttribute.Colspan, "2")
            writer.RenderBeginTag(HtmlTextWriterTag.Td)
            ' An empty display value lets the browser use the div's default and shows the panel;
            ' "none" hides it. The flag comes from view state, so a panel opened by a postback
            ' handler appears in that response.
            If AddFileFlag Then writer.AddAttribute(HtmlTextWriterAttribute.Style, "display: ") Else writer.AddAttribute(HtmlTextWriterAttribute.Style, "display: none")
            writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID & "_addDiv")
            writer.AddAttribute(HtmlTextWriterAttribute.Width, "100%")
            writer.RenderBeginTag(HtmlTextWriterTag.Div)

            ' The tree and the file input take CSS text built from the control's Font instead of
            ' going through SetFont. Decorations are space-joined and fall back to "none";
            ' underline plus strikeout gives "underline line-through ".
            Dim fontweight As String = IIf(Font.Bold, "bold", "normal")
            Dim fontstyle As String = IIf(Font.Italic, "italic", "normal")
            Dim fontfamily As String = Font.Name
            Dim fontdecoration As String = IIf(Font.Underline, "underline ", "") & IIf(Font.Overline, "overline ", "") & IIf(Font.Strikeout, "line-through ", "")
            fontdecoration = IIf(fontdecoration.Trim = "", "none", fontdecoration)

            Dim textColor As String
            Try

                ' Same ARGB-to-"#RRGGBB" conversion as for the border colour, falling back to
                ' black if reading the colour throws.
                If ForeColor.IsNamedColor Then
                    textColor = ForeColor.Name
                ElseIf Strings.Left(ForeColor.Name, 2).ToUpper() = "FF" Then
                    textColor = "#" & Mid(ForeColor.Name, 3)
                Else
                    textColor = ForeColor.Name
                End If
            Catch
                textColor = "black"
            End Try

            With _AddFileSiteTree
                .Width = New System.Web.UI.WebControls.Unit(100.0#, UnitType.Percentage)
                .DefaultStyle.Add("font-weight", fontweight)
                .DefaultStyle.Add("font-style", fontstyle)
                .DefaultStyle.Add("font-family", fontfamily)
                .DefaultStyle.Add("font-size", Font.Size.ToString)
                .DefaultStyle.Add("color", textColor)
                .DefaultStyle.Add("text-decoration", fontdecoration)
            End With
            With _AddFileBrowse
                .Style("font-weight") = fontweight
                .Style("font-style") = fontstyle
                .Style("font-family") = fontfamily
                .Style("font-size") = Font.Size.ToString
                .Style("color") = textColor
                .Style("text-decoration") = fontdecoration
            End With
            SetFont(_AddFileTable)
            _AddFileTable.Width = New System.Web.UI.WebControls.Unit(100.0#, UnitType.Percentage)
            _AddFileTable.RenderControl(writer)
            ' Sizes the file input in characters from the control width: 202 pixels are subtracted
            ' and the rest divided by 6, so a width of 500 gives CInt(298 / 6) = 50. An unset or
            ' narrow width gives a value below 1, which is clamped to 1.
            Dim i As Integer = CInt((Width.Value - 202) / 6)
            If i < 1 Then i = 1
            _AddFileBrowse.Size = i
            writer.RenderEndTag()
            writer.RenderEndTag()
            writer.RenderEndTag()

            writer.AddAttribute(HtmlTextWriterAttribute.Valign, "Top")
            writer.AddAttribute(HtmlTextWriterAttribute.Height, "0px")
            writer.RenderBeginTag(HtmlTextWriterTag.Tr)
            writer.AddAttribute(HtmlTextWriterAttribute.Width, "100%")
            writer.AddAttribute(HtmlTextWriterAttribute.Colspan, "2")
            writer.RenderBeginTag(HtmlTextWriterTag.Td)
            writer.AddAttribute(HtmlTextWriterAttribute.Width, "100%")
            writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID & "_removeDiv")
            ' Remove panel div, shown only while RemoveFileFlag is set by OnRemoveDocument.
            If RemoveFileFlag Then writer.AddAttribute(HtmlTextWriterAttribute.Style, "display: ") Else writer.AddAttribute(HtmlTextWriterAttribute.Style, "display: none")
            writer.RenderBeginTag(HtmlTextWriterTag.Div)
            SetFont(_RemoveFileTable)
            _RemoveFileTable.Width = New System.Web.UI.WebControls.Unit(100.0#, UnitType.Percentage)
            With _RemoveFileLabel
                Try
                    ' Names the document when a data row is selected; an index past the rows just
                    ' built throws and falls to the generic wording. The name is HTML-encoded
                    ' because the label writes its text as markup.
                    If RemoveIndex > 0 Then
                        Dim docname As String = _FileListTable.Rows(RemoveIndex).Attributes("docname")
                        .Text = "Are you sure you want to remove the document, " & HttpUtility.HtmlEncode(docname) & ", from the current process?"
                    Else
                        .Text = "Are you sure you want to remove the selected document from the current process?"
                    End If
                Catch
                    .Text = "Are you sure you want to remove the selected document from the current process?"
                End Try
            End With
            _RemoveFileTable.RenderControl(writer)
            writer.RenderEndTag()
            writer.RenderEndTag()
            writer.RenderEndTag()

            writer.AddAttribute(HtmlTextWriterAttribute.Valign, "Top")
            writer.AddAttribute(HtmlTextWriterAttribute.Height, "0px")
            writer.RenderBeginTag(HtmlTextWriterTag.Tr)
            writer.AddAttribute(HtmlTextWriterAttribute.Width, "100%")
            writer.AddAttribute(HtmlTextWriterAttribute.Colspan, "2")
            writer.AddAttribute(HtmlTextWriterAttribute.Wrap, "True")
            writer.RenderBeginTag(HtmlTextWriterTag.Td)
            writer.AddAttribute(HtmlTextWriterAttribute.Width, "100%")
            writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID & "_checkinDiv")
            ' Check-in panel div, shown only after OnCheckInDocument confirmed the current user
            ' holds the checkout, or while a failed check-in is retried.
            If CheckInFileFlag Then writer.AddAttribute(HtmlTextWriterAttribute.Style, "display: ") Else writer.AddAttribute(HtmlTextWriterAttribute.Style, "display: none")
            writer.RenderBeginTag(HtmlTextWriterTag.Div)
            writer.AddAttribute(HtmlTextWriterAttribute.Width, "100%")
            SetFont(_CheckInFileTable)
            With _CheckInLabel
                Try
                    ' Same naming rule as the remove label: the selected row's docname,
                    ' HTML-encoded, or a generic title when the index is 0 or out of range.
                    If CheckInIndex > 0 Then
                        Dim docname As String = _FileListTable.Rows(CheckInIndex).Attributes("docname")
                        .Text = "Check In Document: " & HttpUtility.HtmlEncode(docname)
                    Else
                        .Text = "Check In Document"
                    End If
                Catch
                    .Text = "Check In Document"
                End Try
            End With
            _CheckInFileTable.RenderControl(writer)
            writer.RenderEndTag()
            writer.RenderEndTag()
            writer.RenderEndTag()

            writer.AddAttribute(HtmlTextWriterAttribute.Valign, "Top")
            writer.AddAttribute(HtmlTextWriterAttribute.Height, "0px")
            writer.RenderBeginTag(HtmlTextWriterTag.Tr)
            writer.AddAttribute(HtmlTextWriterAttribute.Width, "100%")
            writer.AddAttribute(HtmlTextWriterAttribute.Colspan, "2")
            writer.RenderBeginTag(HtmlTextWriterTag.Td)
            writer.AddAttribute(HtmlTextWriterAttribute.Width, "100%")
            writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID & "_errorDiv")
            ' Error row: the error image and the red label, visible only when ErrorFlag is set by
            ' CreateError.
            If ErrorFlag Then writer.AddAttribute(HtmlTextWriterAttribute.Style, "display: ") Else writer.AddAttribute(HtmlTextWriterAttribute.Style, "display: none")
            writer.RenderBeginTag(HtmlTextWriterTag.Div)
            writer.AddAttribute(HtmlTextWriterAttribute.Cellpadding, "2")
            writer.AddAttribute(HtmlTextWriterAttribute.Cellspacing, "0")
            writer.AddAttribute(HtmlTextWriterAttribute.Width, "100%")
            writer.RenderBeginTag(HtmlTextWriterTag.Table)
            writer.RenderBeginTag(HtmlTextWriterTag.Tr)
            writer.RenderBeginTag(HtmlTextWriterTag.Td)
            _ErrorImage.RenderControl(writer)
            writer.RenderEndTag()
            writer.AddAttribute(HtmlTextWriterAttribute.Width, "100%")
            writer.AddAttribute(HtmlTextWriterAttribute.Wrap, "True")
            writer.RenderBeginTag(HtmlTextWriterTag.Td)
            SetFont(_ErrorLabel)
            _ErrorLabel.Width = New System.Web.UI.WebControls.Unit(100.0#, UnitType.Percentage)
            _ErrorLabel.RenderControl(writer)
            writer.RenderEndTag()
            writer.RenderEndTag()
            writer.RenderEndTag()
            writer.RenderEndTag()
            writer.RenderEndTag()
            writer.RenderEndTag()
            writer.RenderEndTag()

            ' Clears the add, remove and error flags once their display state has been written;
            ' CheckInFileFlag is left as the check-in handlers set it.
            ErrorFlag = False
            AddFileFlag = False
            RemoveFileFlag = False
        Catch ex As Exception
            ' No HttpContext means the control is on the design surface, where CreateError's
            ' view-state-backed error panel would not be seen.
            If Me.Context Is Nothing Then
                MsgBox(ex.Message)
            Else
                CreateError(ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Builds the toolbar, the add, remove and check-in panel tables and the error widgets, adding
    ''' each top-level piece to Controls so postback data and bubbled commands reach them, then
    ''' fills the file list. Child IDs are ClientID plus a fixed suffix, which keeps them distinct
    ''' when a page holds several of these controls. The tree's select and expand handlers are
    ''' attached last, after the tree sits inside the add panel.
    ''' </summary>
    Protected Overrides Sub CreateChildControls()
        ' Starts from an empty collection so that a rebuild does not duplicate children.
        Controls.Clear()
        EnableViewState = True
        _ErrorImage = New Image
        With _ErrorImage
            .Attributes.Add("runat", "server")
            .ImageUrl = GetClientFileURL("error.gif")
        End With
        _ErrorLabel = New Label
        With _ErrorLabel
            .Attributes.Add("runat", "server")
            SetFont(_ErrorLabel)
            .ForeColor = Drawing.Color.Red
            .Width = New System.Web.UI.WebControls.Unit(100.0#, UnitType.Percentage)
        End With
        _AddImageButton = New ImageButton
        With _AddImageButton
            .Attributes.Add("runat", "server")
            ' When adding is disallowed the button still exists but is hidden, disabled and
            ' carries no command; OnBubbleEvent also checks AllowAdd, so an ADDFILE command
            ' arriving anyway is ignored.
            If AllowAdd Then
                .ID = ClientID & "_AddImageButton"
                .ToolTip = "Add Document"
                .CommandName = "ADDFILE"
                .Enabled = True
                .ImageUrl = GetClientFileURL("Add.gif")
                .Visible = True
            Else
                .ID = ClientID & "_AddImageButton"
                .ToolTip = "Add Document (Disabled)"
                .CommandName = ""
                .Enabled = False
                .ImageUrl = GetClientFileURL("AddDisabled.gif")
                .Visible = False
            End If
        End With
        Controls.Add(_AddImageButton)
        _RefreshImageButton = New ImageButton
        With _RefreshImageButton
            .Attributes.Add("runat", "server")
            .ID = ClientID & "_RefreshImageButton"
            .ToolTip = "Refresh"
            .ImageUrl = GetClientFileURL("refresh.gif")
            ' REFRESH only clears the error in OnRefreshClick; the list is rebuilt on every
            ' request anyway.
            .CommandName = "REFRESH"
        End With
        Controls.Add(_RefreshImageButton)
        ' The list table is created here but filled at the end of this method, after the panels
        ' that read it exist.
        _FileListTable = New Table
        With _FileListTable
            .Attributes.Add("runat", "server")
            SetFont(_FileListTable)
            .ID = ClientID & "_FileListTable"
            .CellSpacing = 0
            .CellPadding = 1
            .Width = New System.Web.UI.WebControls.Unit(100.0#, UnitType.Percentage)
        End With
        Controls.Add(_FileListTable)
        Dim addFileTR0 As TableRow = New TableRow
        Dim addFileTR1 As TableRow = New TableRow
        Dim addFileTR2 As TableRow = New TableRow
        Dim addFileTR3 As TableRow = New TableRow
        Dim addFileTC0 As TableCell = New TableCell
        Dim addFileTC1 As TableCell = New TableCell
        Dim addFileTC2 As TableCell = New TableCell
        Dim addFileTC3 As TableCell = New TableCell
        Dim addFileTC4 As TableCell = New TableCell
        Dim addFileTC5 As TableCell = New TableCell

        ' Created before the panel cells so it can be placed in the Destination cell.
        _AddFileSiteTree = New TreeView

        ' Title row of the add panel, spanning both columns.
        With addFileTC0
            .Attributes.Add("runat", "server")
            .ColumnSpan = 2
            .Text = "Add Document"
            .BackColor = Drawing.Color.LightGray
            .BorderStyle = BorderStyle.Solid
            .BorderColor = Drawing.Color.Gray
            .BorderWidth = New System.Web.UI.WebControls.Unit(1.0#, UnitType.Pixel)
            .HorizontalAlign = HorizontalAlign.Left
            .VerticalAlign = VerticalAlign.Middle
        End With
        addFileTR0.Cells.Add(addFileTC0)
        With addFileTC1
            .Attributes.Add("runat", "server")
            .Text = "Destination:"
            .HorizontalAlign = HorizontalAlign.Left
            .VerticalAlign = VerticalAlign.Top
        End With
        addFileTR1.Cells.Add(addFileTC1)
        With addFileTC2
            .Attributes.Add("runat", "server")
            .HorizontalAlign = HorizontalAlign.Left
            .VerticalAlign = VerticalAlign.Middle
            .Controls.Add(_AddFileSiteTree)
        End With
        addFileTR1.Cells.Add(addFileTC2)

        _AddFileLabel = New Label
        _AddFileLabel.Text = "Source:"
        _AddFileLabel.Attributes.Add("runat", "server")
        _AddFileBrowse = New HtmlControls.HtmlInputFile
        With _AddFileBrowse
            Attributes.Add("runat", "server")
            .ID = ClientID & "_AddFileBrowse"
            .Attributes.Add("runat", "server")
            .Visible = True
        End With
        With addFileTC3
            Attributes.Add("runat", "server")
            .HorizontalAlign = HorizontalAlign.Left
            .VerticalAlign = VerticalAlign.Middle
            .Controls.Add(_AddFileLabel)
        End With
        addFileTR2.Cells.Add(addFileTC3)
        With addFileTC4
            Attributes.Add("runat", "server")
            .Width = New System.Web.UI.WebControls.Unit(100.0#, UnitType.Percentage)
            .HorizontalAlign = HorizontalAlign.Right
            .VerticalAlign = VerticalAlign.Middle
            .Controls.Add(_AddFileBrowse)
        End With
        addFileTR2.Cells.Add(addFileTC4)

        _AddFileOKButton = New Button
        With _AddFileOKButton
            SetFont(_AddFileOKButton)
            Attributes.Add("runat", "server")
            .ID = ClientID & "_AddFileOKButton"
            .Text = "Add"
            .Style.Add("margin-right", "3px")
            .CommandName = "ADDFILE_OK"
            ' Starts disabled and is enabled when a FOLDER node is selected, or by
            ' BuildSiteTreeRoot when a document library is preset, so the Add button is offered
            ' once a destination folder is known.
            .Enabled = False
            .Width = New System.Web.UI.WebControls.Unit(81.0#, UnitType.Pixel)
        End With
        _AddFileCancelButton = New Button
        With _AddFileCancelButton
            SetFont(_AddFileCancelButton)
            Attributes.Add("runat", "server")
            .ID = ClientID & "_AddFileCancelButton"
            .Text = "Cancel"
            ' Cancel closes the add panel through OnAddDocumentCancel without touching the list.
            .CommandName = "ADDFILE_CANCEL"
            .Width = New System.Web.UI.WebControls.Unit(81.0#, UnitType.Pixel)
        End With
        With addFileTC5
            Attributes.Add("runat", "server")
            .EnableViewState = True
            .ColumnSpan = 2
            .HorizontalAlign = HorizontalAlign.Right
            .VerticalAlign = VerticalAlign.Top
            .Controls.Add(_AddFileOKButton)
            .Controls.Add(_AddFileCancelButton)
            .Width = New System.Web.UI.WebControls.Unit(100.0#, UnitType.Percentage)
        End With
        addFileTR3.Cells.Add(addFileTC5)

        ' Same sizing rule as in RenderChildren, applied here so the input has a size before the
        ' first render.
        Dim mywidth As Integer = CInt((Width.Value - 202) / 6)
        If mywidth < 1 Then mywidth = 1
        _AddFileBrowse.Size = mywidth
        _AddFileTable = New Table
        With _AddFileTable
            Attributes.Add("runat", "server")
            .CellPadding = 1
            .CellSpacing = 3
            .EnableViewState = True
            .Rows.Add(addFileTR0)
            .Rows.Add(addFileTR1)
            .Rows.Add(addFileTR2)
            .Rows.Add(addFileTR3)
        End With
        SetFont(_AddFileTable)
        SetFont(_AddFileSiteTree)

        With _AddFileSiteTree
            Attributes.Add("runat", "server")
            SetFont(_AddFileSiteTree)
            ' Posts back on each selection so OnSelectedIndexChange can load sites and folders
            ' from the server on demand; SelectExpands makes a selection expand the node as well.
            .AutoPostBack = True
            .SelectExpands = True
            .BorderStyle = BorderStyle.Solid
            .BorderWidth = New System.Web.UI.WebControls.Unit(1.0#, UnitType.Pixel)
            .Height = New System.Web.UI.WebControls.Unit(150.0#, UnitType.Pixel)
            .Width = New System.Web.UI.WebControls.Unit(100.0#, UnitType.Percentage)
            .ShowLines = True
        End With
        Controls.Add(_AddFileTable)

        Dim removeFileTR0 As TableRow = New TableRow
        Dim removeFileTR1 As TableRow = New TableRow
        Dim removeFileTR2 As TableRow = New TableRow
        Dim removeFileTR3 As TableRow = New TableRow
        Dim removeFileTC0 As TableCell = New TableCell
        Dim removeFileTC1 As TableCell = New TableCell
        Dim removeFileTC2 As TableCell = New TableCell
        Dim removeFileTC3 As TableCell = New TableCell
        _RemoveFileTable = New Table
        With _RemoveFileTable
            Attributes.Add("runat", "server")
            SetFont(_RemoveFileTable)
            .CellPadding = 1
            .CellSpacing = 3
            .BorderWidth = New System.Web.UI.WebControls.Unit(0.0#, UnitType.Pixel)
            .Rows.Add(removeFileTR0)
            .Rows.Add(removeFileTR1)
            .Rows.Add(removeFileTR2)
            .Rows.Add(removeFileTR3)
        End With

        ' The label is built while _FileListTable has no rows yet, so a stored RemoveIndex throws
        ' and the generic text is used; RenderChildren sets the final wording after the list is
        ' filled.
        _RemoveFileLabel = New Label
        With _RemoveFileLabel
            Attributes.Add("runat", "server")
            SetFont(_RemoveFileLabel)
            Try
                If RemoveIndex > 0 Then
                    Dim docname As String = _FileListTable.Rows(RemoveIndex).Attributes("docname")
                    .Text = "Are you sure you want to remove the document, " & HttpUtility.HtmlEncode(docname) & ", from the current process?"
                Else
                    .Text = "Are you sure you want to remove the selected document from the current process?"
                End If
            Catch
                .Text = "Are you sure you want to remove the selected document from the current process?"
            End Try
        End With

        ' Unchecked by default, so removal only drops the entry from the XML unless the user asks
        ' for the file to be deleted too.
        _RemoveFileCheckbox = New CheckBox
        With _RemoveFileCheckbox
            .Text = "Remove Physical Files"
            .Attributes.Add("runat", "server")
            SetFont(_RemoveFileCheckbox)
        End With
        _RemoveOKButton = New Button
        With _RemoveOKButton
            SetFont(_RemoveOKButton)
            .Attributes.Add("runat", "server")
            .ID = ClientID & "_RemoveOKButton"
            .Text = "Remove"
            .Style.Add("margin-right", "3px")
            ' REMOVEFILE_OK goes to OnRemoveDocumentOK, which acts on the row stored in
            ' RemoveIndex.
            .CommandName = "REMOVEFILE_OK"
            .Width = New System.Web.UI.WebControls.Unit(81.0#, UnitType.Pixel)
        End With
        _RemoveCancelButton = New Button
        With _RemoveCancelButton
            SetFont(_RemoveCancelButton)
            .Attributes.Add("runat", "server")
            .ID = ClientID & "_RemoveCancelButton"
            .Text = "Cancel"
            .CommandName = "REMOVEFILE_CANCEL"
            .Width = New System.Web.UI.WebControls.Unit(81.0#, UnitType.Pixel)
        End With
        With removeFileTC0
            .Attributes.Add("runat", "server")
            .Text = "Remove Document"
            .BackColor = Drawing.Color.LightGray
            .BorderStyle = BorderStyle.Solid
            .BorderColor = Drawing.Color.Gray
            .BorderWidth = New System.Web.UI.WebControls.Unit(1.0#, UnitType.Pixel)
            .HorizontalAlign = HorizontalAlign.Left
            .VerticalAlign = VerticalAlign.Middle
        End With
        removeFileTR0.Cells.Add(removeFileTC0)
        With removeFileTC1
            .Attributes.Add("runat", "server")
            .Wrap = True
            .Controls.Add(_RemoveFileLabel)
        End With
        removeFileTR1.Cells.Add(removeFileTC1)
        With removeFileTC2
            .Attributes.Add("runat", "server")
            .EnableViewState = True
            .HorizontalAlign = HorizontalAlign.Left
            .VerticalAlign = VerticalAlign.Middle
            .Controls.Add(_RemoveFileCheckbox)
        End With
        removeFileTR2.Cells.Add(removeFileTC2)
        With removeFileTC3
            .Attributes.Add("runat", "server")
            .EnableViewState = True
            .HorizontalAlign = HorizontalAlign.Right
            .VerticalAlign = VerticalAlign.Middle
            .Controls.Add(_RemoveOKButton)
            .Controls.Add(_RemoveCancelButton)
        End With
        removeFileTR3.Cells.Add(removeFileTC3)
        Controls.Add(_RemoveFileTable)

        Dim checkinFileTR1 As TableRow = New TableRow
        Dim checkinFileTR2 As TableRow = New TableRow
        Dim checkinFileTR3 As TableRow = New TableRow
        Dim checkinFileTC0 As TableCell = New TableCell
        Dim checkinFileTC1 As TableCell = New TableCell
        Dim checkinFileTC2 As TableCell = New TableCell
        Dim checkinFileTC3 As TableCell = New TableCell

        _CheckInFileTable = New Table

        ' Same deferred naming as the remove label: without rows the lookup fails and the generic
        ' title is used until RenderChildren runs.
        _CheckInLabel = New Label
        With _CheckInLabel
            .Attributes.Add("runat", "server")
            SetFont(_CheckInLabel)
            .Width = New System.Web.UI.WebControls.Unit(100.0#, UnitType.Percentage)
            Try
                If CheckInIndex > 0 Then
                    Dim docname As String = _FileListTable.Rows(CheckInIndex).Attributes("docname")
                    .Text = "Check In Document: " & HttpUtility.HtmlEncode(docname)
                Else
                    .Text = "Check In Document"
                End If
            Catch
                .Text = "Check In Document"
            End Try
        End With
        ' Three-line multi-line box; its trimmed text becomes the check-in comment.
        _CheckInComments = New TextBox
        With _CheckInComments
            .Attributes.Add("runat", "server")
            .ID = ClientID & "_CheckInFileComments"
            .Width = New System.Web.UI.WebControls.Unit(100.0#, UnitType.Percentage)
            .Rows = 3
            .TextMode = TextBoxMode.MultiLine
            SetFont(_CheckInComments)
        End With
        _CheckInOKButton = New Button
        With _CheckInOKButton
            SetFont(_CheckInOKButton)
            .Attributes.Add("runat", "server")
            .ID = ClientID & "_CheckInFileOKButton"
            .Text = "Check In"
            .Style.Add("margin-right", "3px")
            ' CHECKINFILE_OK goes to OnCheckInDocumentOK, which re-checks the checkout before
            ' calling the service.
            .CommandName = "CHECKINFILE_OK"
            .Width = New System.Web.UI.WebControls.Unit(81.0#, UnitType.Pixel)
        End With
        _CheckInCancelButton = New Button
        With _CheckInCancelButton
            SetFont(_CheckInCancelButton)
            .Attributes.Add("runat", "server")
            .ID = ClientID & "_CheckInFileCancelButton"
            .Text = "Cancel"
            .CommandName = "CHECKINFILE_CANCEL"
            .Width = New System.Web.UI.WebControls.Unit(81.0#, UnitType.Pixel)
        End With
        With checkinFileTC0
            .Attributes.Add("runat", "server")
            .ColumnSpan = 2
            .BackColor = Drawing.Color.LightGray
            .BorderStyle = BorderStyle.Solid
            .BorderColor = Drawing.Color.Gray
            .BorderWidth = New System.Web.UI.WebControls.Unit(1.0#, UnitType.Pixel)
            .HorizontalAlign = HorizontalAlign.Left
            .VerticalAlign = VerticalAlign.Middle
            .Controls.Add(_CheckInLabel)
        End With
        checkinFileTR1.Cells.Add(checkinFileTC0)
        With checkinFileTC1
            .Attributes.Add("runat", "server")
            .Text = "Comments:"
            .HorizontalAlign = HorizontalAlign.Left
            .VerticalAlign = VerticalAlign.Top
        End With
        checkinFileTR2.Cells.Add(checkinFileTC1)
        With checkinFileTC2
            .Attributes.Add("runat", "server")
            .Width = New System.Web.UI.WebControls.Unit(100.0#, UnitType.Percentage)
            .HorizontalAlign = HorizontalAlign.Left
            .VerticalAlign = VerticalAlign.Top
            .Controls.Add(_CheckInComments)
        End With
        checkinFileTR2.Cells.Add(checkinFileTC2)
        With checkinFileTC3
            .Attributes.Add("runat", "server")
            .ColumnSpan = 2
            .HorizontalAlign = HorizontalAlign.Right
            .VerticalAlign = VerticalAlign.Middle
            .Controls.Add(_CheckInOKButton)
            .Controls.Add(_CheckInCancelButton)
        End With
        checkinFileTR3.Cells.Add(checkinFileTC3)

        With _CheckInFileTable
            .Attributes.Add("runat", "server")
            SetFont(_CheckInFileTable)
            .CellPadding = 1
            .CellSpacing = 3
            .BorderWidth = New System.Web.UI.WebControls.Unit(0.0#, UnitType.Pixel)
            .EnableViewState = True
            .Rows.Add(checkinFileTR1)
            .Rows.Add(checkinFileTR2)
            .Rows.Add(checkinFileTR3)
        End With
        Controls.Add(_CheckInFileTable)

        ' Fills the list now so that the row image buttons exist while the postback is processed
        ' and their REMOVEFILE, CHECKINFILE and CHECKOUTFILE commands can bubble up; OnPreRender
        ' rebuilds it later in the request.
        With _FileListTable
            .Attributes.Add("runat", "server")
            .Controls.Clear()
            .Rows.Clear()
        End With
        If Me.Context Is Nothing Then ' App is in design mode. Create dummy list.
            CreateFileListHeader(_FileListTable)
        Else
            RenderAttachedDocuments(_FileListTable)
        End If

        ' The tree raises these events on its own postbacks; without them, selecting or expanding
        ' a node would load no children.
        AddHandler _AddFileSiteTree.SelectedIndexChange, AddressOf OnSelectedIndexChange
        AddHandler _AddFileSiteTree.Expand, AddressOf OnExpand
    End Sub

    ''' <summary>
    ''' Building children on first access means any code touching Controls, including ASP.NET's
    ''' postback and view state processing, sees the complete child tree.
    ''' </summary>
    Public Overrides ReadOnly Property Controls() As System.Web.UI.ControlCollection
        Get
            EnsureChildControls()
            Return MyBase.Controls
        End Get
    End Property

#Region "Event Handlers"

    ''' <summary>
    ''' Receives command events bubbled up from the toolbar, panel and row buttons and dispatches on
    ''' the upper-cased CommandName. Returning True stops the event from bubbling further; unknown
    ''' commands, and ADDFILE or REMOVEFILE when they are disallowed, return False and continue to
    ''' the parent.
    ''' </summary>
    Protected Overrides Function OnBubbleEvent(ByVal source As Object, ByVal e As System.EventArgs) As Boolean
        Dim Handled As Boolean = False
        If TypeOf e Is CommandEventArgs Then
            Dim ce As CommandEventArgs = CType(e, CommandEventArgs)

            Select Case ce.CommandName.ToUpper
                Case "ADDFILE"
                    If AllowAdd Then
                        OnAddDocument(ce)
                        Handled = True
                    End If
                Case "ADDFILE_OK"
                    OnAddDocumentOK(ce)
                    Handled = True
                Case "ADDFILE_CANCEL"
                    OnAddDocumentCancel(ce)
                    Handled = True
                Case "REMOVEFILE"
                    If AllowRemove Then
                        ' The source is passed on because the handler finds the selected row from
                        ' the button's position in the table.
                        OnRemoveDocument(source, ce)
                        Handled = True
                    End If
                Case "REMOVEFILE_OK"
                    OnRemoveDocumentOK(ce)
                    Handled = True
                Case "REMOVEFILE_CANCEL"
                    OnRemoveDocumentCancel(ce)
                    Handled = True
                Case "CHECKINFILE"
                    OnCheckInDocument(source, ce)
                    Handled = True
                Case "CHECKINFILE_OK"
                    OnCheckInDocumentOK(ce)
                    Handled = True
                Case "CHECKINFILE_CANCEL"
                    OnCheckInDocumentCancel(ce)
                    Handled = True
                Case "CHECKOUTFILE"
                    OnCheckOutDocument(source, ce)
                    Handled = True
                Case "REFRESH"
                    OnRefreshClick(ce)
                    Handled = True
            End Select
        End If
        Return Handled
    End Function

    ''' <summary>
    ''' NodeData's first field picks the action: ROOT loads the portal sites, SITE reloads its
    ''' sub-sites and then its folders, FOLDER enables the Add button, and any other kind disables
    ''' it. Selecting "SITE|sites/hr", for example, queries the service for that site's children
    ''' again.
    ''' </summary>
    Protected Sub OnSelectedIndexChange(ByVal sender As Object, ByVal e As Microsoft.Web.UI.WebControls.TreeViewSelectEventArgs)
        ' A new selection dismisses any earlier error.
        ErrorFlag = False
        Dim mynode As TreeNode = _AddFileSiteTree.GetNodeFromIndex(_AddFileSiteTree.SelectedNodeIndex)
        If Not mynode Is Nothing Then
            Select Case mynode.NodeData.Split("|")(0)
                Case "ROOT"
                    BuildSiteTreePortalSites(mynode)
                    _AddFileOKButton.Enabled = False
                Case "SITE"
                    BuildSiteTreeSites(mynode)
                    BuildSiteTreeFolders(mynode)
                    _AddFileOKButton.Enabled = False
                Case "FOLDER"
                    _AddFileOKButton.Enabled = True
                Case Else
                    _AddFileOKButton.Enabled = False
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Loads children only for nodes that have none, so expanding a node a second time does not
    ''' call the service again. e.Node is the index string the tree uses to locate the node.
    ''' </summary>
    Protected Sub OnExpand(ByVal sender As Object, ByVal e As Microsoft.Web.UI.WebControls.TreeViewClickEventArgs)
        ErrorFlag = False
        Dim mynode As TreeNode = _AddFileSiteTree.GetNodeFromIndex(e.Node)
        If Not mynode Is Nothing Then
            If mynode.Nodes.Count = 0 Then
                Select Case mynode.NodeData.Split("|")(0)
                    Case "ROOT"
                        BuildSiteTreePortalSites(mynode)
                    Case "SITE"
                        BuildSiteTreeSites(mynode)
                        BuildSiteTreeFolders(mynode)
                End Select
            End If
        End If
    End Sub

#Region "Upload File"

    ''' <summary>
    ''' Reads the posted file and sends its bytes to UploadDocumentFromUrl for the given site and
    ''' full document URL, overwriting when asked. Returns True on success; on any failure the
    ''' service's or local message is passed to CreateError. The service URL relies on
    ''' SharePointServerValue ending in a slash.
    ''' </summary>
    Protected Function UploadFile(ByVal Site As String, ByVal DocURL As String, ByVal Overwrite As Boolean) As Boolean
        Dim err As String = Nothing
        Dim ws As New SourceCode.K2SmartForms.K2SPS.K2SPSList
        Dim uploaded As Boolean = False

        ws.Url = SharePointServerValue & "_vti_bin/K2SPSList.asmx"
        ws.Credentials = GetCredentials(SharePointServerValue)
        ' PostedFile is Nothing when the request carried no file part for this input.
        If _AddFileBrowse.PostedFile Is Nothing Then
            err = "- No valid document selected to upload."
        ElseIf _AddFileBrowse.PostedFile.FileName.Trim().Length > 0 Then
            Dim r As Integer = 0
            Dim b() As Byte, s2 As String, ext As String
            Dim sb As New Text.StringBuilder("")
            s2 = _AddFileBrowse.PostedFile.FileName.Trim
            With s2
                ' The extension is the text after the last dot; with no dot LastIndexOf returns -1
                ' and the whole name is used, so "report.v2.xml" gives "xml" and "readme" gives
                ' "readme".
                ext = .Substring(.LastIndexOf(".") + 1)
            End With
            Dim strm As Stream = _AddFileBrowse.PostedFile.InputStream
            Select Case ext.ToUpper
                Case "XML"
                    ' XML files are read as text in 255-byte chunks, decoded as UTF-8 and encoded
                    ' back to UTF-8 before upload. Every other type is sent as read.
                    ' The decoder keeps the bytes of a character split between two chunks.
                    b = New Byte(255) {}
                    Dim oDecoder As Text.Decoder = Text.Encoding.UTF8.GetDecoder
                    Dim c(255) As Char
                    r = strm.Read(b, 0, 255)
                    While Not (0 = r)
                        sb.Append(c, 0, oDecoder.GetChars(b, 0, r, c, 0))
                        r = strm.Read(b, 0, 255)
                    End While
                    strm.Close()
                    b = Text.Encoding.UTF8.GetBytes(sb.ToString)
                Case Else
                    ' Any other type is read in one call into a buffer sized from the stream
                    ' length.
                    b = New Byte(CInt(strm.Length) - 1) {}
                    strm.Read(b, 0, CInt(strm.Length))
                    strm.Close()
            End Select
            ' On failure, err holds whatever the call left in it, and that is what CreateError
            ' shows.
            uploaded = ws.UploadDocumentFromUrl(Site, DocURL, b, Overwrite, err)
            If uploaded Then
                err = "Document uploaded successfully."
                uploaded = True
            Else
                uploaded = False
            End If
        Else
            err = "No valid document selected to upload."
            uploaded = False
        End If
        If Not uploaded Then CreateError(err)
        Return uploaded
    End Function

#End Region

    ''' <summary>
    ''' Copies the control's font and text colour onto a child through late binding, so it accepts
    ''' any control type. A member the child lacks, such as a style collection, throws, and the
    ''' fallback then copies only the font through CopyFrom. The colour follows the same
    ''' ARGB-to-"#RRGGBB" rule as RenderChildren.
    ''' </summary>
    Private Sub SetFont(ByRef control As Object)
        Dim fc As String
        Try
            If ForeColor.IsNamedColor Then
                fc = ForeColor.Name
            ElseIf Strings.Left(ForeColor.Name, 2).ToUpper() = "FF" Then
                fc = "#" & Mid(ForeColor.Name, 3)
            Else
                fc = ForeColor.Name
            End If
        Catch
            fc = "black"
        End Try

        Dim ft As System.Web.UI.WebControls.FontInfo
        Try
            ft = Font
            control.Font.Bold = ft.Bold
            control.Font.Italic = ft.Italic
            control.Font.Name = ft.Name
            control.Font.Names = ft.Names
            control.Font.Overline = ft.Overline
            control.Font.Size = ft.Size
            control.Font.Underline = ft.Underline
            control.style.add("color", fc)
            ft = Nothing
        Catch ex As Exception
            control.Font.CopyFrom(Font)
        End Try
    End Sub

    ''' <summary>
    ''' Returns a CredentialCache holding the process's default credentials under both Negotiate and
    ''' NTLM for the server URI, so the web service proxy can answer either challenge. Each Add has
    ''' its own Try, so a failure for one scheme still leaves the other registered. The Uri
    ''' constructor sits outside those blocks, so an empty or relative ServerURL throws to the
    ''' caller.
    ''' </summary>
    Private Function GetCredentials(ByVal ServerURL As String) As CredentialCache
        Dim cc As New CredentialCache
        Dim nc As NetworkCredential
        Dim uri1 As Uri = New Uri(ServerURL)
        Try
            nc = CredentialCache.DefaultCredentials.GetCredential(uri1, "Negotiate")
            cc.Add(uri1, "Negotiate", nc)
        Catch
        End Try
        Try
            nc = CredentialCache.DefaultCredentials.GetCredential(uri1, "NTLM")
            cc.Add(uri1, "NTLM", nc)
        Catch
        End Try
        Return cc
    End Function

    ''' <summary>
    ''' Appends a trailing slash unless one is present, so "sites/hr" becomes "sites/hr/".
    ''' </summary>
    Private Function ToInternetPath(ByVal Path As String) As String
        If Path.EndsWith("/") Then Return Path Else Return Path & "/"
    End Function

    ''' <summary>
    ''' Opens the add panel alone and rebuilds the destination tree from scratch each time, so nodes
    ''' loaded during an earlier browse are discarded.
    ''' </summary>
    Protected Sub OnAddDocument(ByVal e As System.EventArgs)
        AddFileFlag = True
        CheckInFileFlag = False
        RemoveFileFlag = False
        ErrorFlag = False
        BuildSiteTreeRoot(_AddFileSiteTree)
        RaiseEvent AddDocument(Me, e)
    End Sub

    Protected Sub OnAddDocumentOK(ByVal e As System.EventArgs)
        Try
            Dim i As Integer
            Dim destn, site, folder, doc, doclink As String
            Dim mynode As TreeNode = _AddFileSiteTree.GetNodeFromIndex(_AddFileSiteTree.SelectedNodeIndex)
            Dim server As String = SharePointServerValue
            server = IIf(server.EndsWith("/"), Strings.Left(server, server.Length - 1), server)
            site = mynode.NodeData.Split("|")(1)
            site = IIf(site.EndsWith("/"), Strings.Left(site, site.Length - 1), site)
            folder = mynode.NodeData.Split("|")(2)
            folder = IIf(folder.EndsWith("/"), Strings.Left(folder, folder.Length - 1), folder)
            ' The browse value may carry a client path; the text after the last backslash is the
            ' file name, and a value without a backslash is used whole.
            doc = _AddFileBrowse.Value.Substring(_AddFileBrowse.Value.LastIndexOf("\") + 1)
            doclink = server & "/" & site & "/" & folder & "/" & doc
            If UploadFile(site, doclink, True) Then
                Dim tr As TableRow = New TableRow()
                Dim rows As New Microsoft.VisualBasic.Collection()
                ' The row is added to the table before its attributes are set; TableRow is a
                ' reference type, so the attributes still end up on the row in the table.
                _FileListTable.Rows.Add(tr)
                tr.Attributes.Add("server", server)
                tr.Attributes.Add("site", site)
                tr.Attributes.Add("workspace", "")
                tr.Attributes.Add("folder", folder)
                tr.Attributes.Add("docname", doc)
                tr.Attributes.Add("url", doclink)
                ' Row 0 is the header, so collection starts at 1 and ends with the new row, which
                ' becomes the last document in the XML.
                For i = 1 To _FileListTable.Rows.Count - 1
                    rows.Add(_FileListTable.Rows(i))
                Next
                BuildXML(rows)
                SaveViewState()
                AddFileFlag = False
                ErrorFlag = False
            End If
            ' Raised whether or not the upload succeeded; a failure has already been reported
            ' through UploadFile's CreateError call.
            RaiseEvent AddDocumentOK(Me, e)
        Catch ex As Exception
            CreateError(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the add panel; the tree and the file input keep their state until the next ADDFILE
    ''' rebuilds the tree.
    ''' </summary>
    Protected Sub OnAddDocumentCancel(ByVal e As System.EventArgs)
        AddFileFlag = False
        ErrorFlag = False
        RaiseEvent AddDocumentCancel(Me, e)
    End Sub

    ''' <summary>
    ''' The image button sits in a cell of its document row, so Parent.Parent is that row, and its
    ''' index is stored in RemoveIndex for the confirmation text and OnRemoveDocumentOK. A source
    ''' that is not an ImageButton fails the cast and is reported as an error.
    ''' </summary>
    Protected Sub OnRemoveDocument(ByVal source As Object, ByVal e As System.EventArgs)
        Try
            Dim ib As System.Web.UI.WebControls.ImageButton = CType(source, System.Web.UI.WebControls.ImageButton)
            Dim tr As System.Web.UI.WebControls.TableRow = ib.Parent.Parent
            AddFileFlag = False
            CheckInFileFlag = False
            RemoveFileFlag = True
            ErrorFlag = False
            RemoveIndex = _FileListTable.Rows.GetRowIndex(tr)
            RaiseEvent RemoveDocument(Me, e)
        Catch ex As Exception
            CreateError(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Collects every data row except the selected one, deletes the file on the server when the
    ''' checkbox is ticked, then drops the row and rewrites the XML list from the kept rows. Nothing
    ''' changes when RemoveIndex is 0 or no server value is bound, though the RemoveDocumentOK event
    ''' is still raised.
    ''' </summary>
    Protected Sub OnRemoveDocumentOK(ByVal e As System.EventArgs)
        Dim i As Integer, ws As SourceCode.K2SmartForms.K2SPS.K2SPSList, site, url, err As String
        Dim rows As New Microsoft.VisualBasic.Collection()
        Dim tr As TableRow
        If RemoveIndex > 0 Then
            For i = 1 To _FileListTable.Rows.Count - 1
                ' With data rows 1 to 3 and RemoveIndex 2, rows 1 and 3 are kept and BuildXML
                ' renumbers them with ids 1 and 2.
                If i <> RemoveIndex Then rows.Add(_FileListTable.Rows(i))
            Next
            If SharePointServerValue <> "" Then
                If _RemoveFileCheckbox.Checked Then
                    ws = New SourceCode.K2SmartForms.K2SPS.K2SPSList
                    ws.Url = SharePointServerValue & "_vti_bin/K2SpsList.asmx"
                    ws.Credentials = GetCredentials(SharePointServerValue)
                    ' The row's site and url attributes, written when the list was built, identify
                    ' the file to delete.
                    tr = _FileListTable.Rows(RemoveIndex)
                    site = tr.Attributes("site")
                    url = tr.Attributes("url")
                    ws.DeleteDocumentFromUrl(site, url, err)
                End If
                ' The row is removed only after its attributes were read for the delete call,
                ' since RemoveAt shifts the later rows down.
                _FileListTable.Rows.RemoveAt(RemoveIndex)
                BuildXML(rows)
                RemoveFileFlag = False
                ErrorFlag = False
            End If
        End If
        RaiseEvent RemoveDocumentOK(Me, e)
    End Sub

    ''' <summary>
    ''' Closes the confirmation panel; RemoveIndex keeps its value until the next REMOVEFILE
    ''' overwrites it.
    ''' </summary>
    Protected Sub OnRemoveDocumentCancel(ByVal e As System.EventArgs)
        RemoveFileFlag = False
        ErrorFlag = False
        RaiseEvent RemoveDocumentCancel(Me, e)
    End Sub

    ''' <summary>
    ''' Opens the check-in panel only when the service reports the selected document as checked out
    ''' to the current user; in every other case it reports why through CreateError. The row index
    ''' is stored in CheckInIndex so OnCheckInDocumentOK and the panel title act on the same row.
    ''' </summary>
    Protected Sub OnCheckInDocument(ByVal source As Object, ByVal e As System.EventArgs)
        Dim user As String = System.Threading.Thread.CurrentPrincipal.Identity.Name
        Dim err As String
        Try
            Dim ib As System.Web.UI.WebControls.ImageButton = CType(source, System.Web.UI.WebControls.ImageButton)
            Dim tr As System.Web.UI.WebControls.TableRow = ib.Parent.Parent
            AddFileFlag = False
            RemoveFileFlag = False
            CheckInFileFlag = False
            ErrorFlag = False
            CheckInIndex = _FileListTable.Rows.GetRowIndex(tr)
            If CheckInIndex > 0 Then
                If SharePointServerValue <> "" Then
                    Dim ws As New SourceCode.K2SmartForms.K2SPS.K2SPSList

                    ws.Url = SharePointServerValue & "_vti_bin/K2SpsList.asmx"
                    ws.Credentials = GetCredentials(SharePointServerValue)

                    Dim docdetail As String
                    Dim documentxml As New System.Xml.XmlDocument
                    Dim doc As XmlNode
                    Dim checkedout As Boolean
                    Dim checkedoutuser As String
                    ' With no resolver, external references inside the returned XML are not
                    ' fetched while loading it.
                    documentxml.XmlResolver = Nothing

                    tr = _FileListTable.Rows(CheckInIndex)
                    Dim site As String = tr.Attributes("site")
                    Dim url As String = tr.Attributes("url")
                    docdetail = ws.DocumentDetailFromUrl(site, url, err)
                    ' A service error ends the handler here, before the CheckInDocument event is
                    ' raised.
                    If err <> "" Then
                        CreateError(err)
                        Exit Sub
                    End If
                    Try
                        documentxml.LoadXml(docdetail)
                    Catch
                        documentxml = Nothing
                    End Try
                    If Not documentxml Is Nothing Then
                        Try
                            doc = documentxml.SelectSingleNode("DocumentDetail/CheckOutStatus")
                            ' Any CheckOutStatus other than "NONE" counts as checked out; a
                            ' missing element throws on InnerText and is read as not checked out.
                            checkedout = IIf(doc.InnerText.ToUpper = "NONE", False, True)
                        Catch
                            checkedout = False
                        End Try
                        Try
                            doc = documentxml.SelectSingleNode("DocumentDetail/CheckedOutBy")
                            checkedoutuser = doc.InnerText.Trim
                        Catch
                            checkedoutuser = ""
                        End Try
                        ' The panel opens only for the user who holds the checkout; anyone else
                        ' gets a message naming the holder.
                        If checkedout Then
                            If user.Trim.ToUpper = checkedoutuser.Trim.ToUpper Then
                                CheckInFileFlag = True
                            Else
                                CreateError("You may not checkin the selected document because It is checked out to " & checkedoutuser & ".")
                            End If
                        Else
                            CreateError("You may not checkin the selected document because it is not checked out.")
                        End If
                    Else
                        CreateError("Could not get document information from SharePoint Portal Server.")
                    End If
                End If
            End If
        Catch ex As Exception
            CreateError(ex.Message)
        End Try
        RaiseEvent CheckInDocument(Me, e)
    End Sub

    ''' <summary>
    ''' Re-reads the document detail before checking in, because the checkout may have changed since
    ''' the panel opened, then calls CheckInDocumentFromUrl with the trimmed comments. When the
    ''' service refuses, CheckInFileFlag is set back to True so the panel stays open and the user
    ''' can retry.
    ''' </summary>
    Protected Sub OnCheckInDocumentOK(ByVal e As System.EventArgs)
        Dim user As String = System.Threading.Thread.CurrentPrincipal.Identity.Name
        Dim err As String
        ' Closed first so that every error path below leaves the panel hidden except the failed
        ' service call.
        CheckInFileFlag = False
        ErrorFlag = False
        If CheckInIndex > 0 Then
            If SharePointServerValue <> "" Then
                Dim ws As New SourceCode.K2SmartForms.K2SPS.K2SPSList
                ws.Url = SharePointServerValue & "_vti_bin/K2SpsList.asmx"
                ws.Credentials = GetCredentials(SharePointServerValue)

                Dim docdetail As String
                Dim documentxml As New System.Xml.XmlDocument
                Dim doc As XmlNode
                Dim checkedout As Boolean
                Dim checkedoutuser As String
                documentxml.XmlResolver = Nothing

                Dim tr As TableRow = _FileListTable.Rows(CheckInIndex)
                Dim site As String = tr.Attributes("site")
                Dim url As String = tr.Attributes("url")
                docdetail = ws.DocumentDetailFromUrl(site, url, err)
                If err <> "" Then
                    CreateError(err)
                    Exit Sub
                End If
                Try
                    documentxml.LoadXml(docdetail)
                Catch
                    documentxml = Nothing
                End Try
                If Not documentxml Is Nothing Then
                    Try
                        doc = documentxml.SelectSingleNode("DocumentDetail/CheckOutStatus")
                        checkedout = IIf(doc.InnerText.ToUpper = "NONE", False, True)
                    Catch
                        checkedout = False
                    End Try
                    Try
                        doc = documentxml.SelectSingleNode("DocumentDetail/CheckedOutBy")
                        checkedoutuser = doc.InnerText.Trim
                    Catch
                        checkedoutuser = ""
                    End Try
                    If checkedout Then
                        If user.Trim.ToUpper = checkedoutuser.Trim.ToUpper Then
                            If ws.CheckInDocumentFromUrl(site, url, _CheckInComments.Text.Trim, err) Then
                                CheckInFileFlag = False
                                ErrorFlag = False
                            Else
                                CheckInFileFlag = True
                                CreateError(err)
                            End If
                        Else
                            CreateError("The selected is checked out to " & checkedoutuser & ".")
                        End If
                    Else
                        CreateError("The selected document is not checked out.")
                    End If
                Else
                    CreateError("Could not get document information from SharePoint Portal Server.")
                End If
            Else
                ' Reached when a row is selected but no server value is bound.
                CreateError("Invalid SharePoint Portal Server selected.")
            End If
        End If
        RaiseEvent CheckInDocumentOK(Me, e)
    End Sub

    ''' <summary>
    ''' Closes the check-in panel without contacting the server.
    ''' </summary>
    Protected Sub OnCheckInDocumentCancel(ByVal e As System.EventArgs)
        CheckInFileFlag = False
        ErrorFlag = False
        RaiseEvent CheckInDocumentCancel(Me, e)
    End Sub

    ''' <summary>
    ''' Checks out the selected document only when its detail says it is not checked out; an
    ''' existing checkout, by this user or by another, produces an error message instead.
    ''' CheckOutIndex records the row the same way the remove and check-in handlers do.
    ''' </summary>
    Protected Sub OnCheckOutDocument(ByVal source As Object, ByVal e As System.EventArgs)
        Dim user As String = System.Threading.Thread.CurrentPrincipal.Identity.Name
        Dim err As String
        Try
            Dim ib As System.Web.UI.WebControls.ImageButton = CType(source, System.Web.UI.WebControls.ImageButton)
            Dim tr As TableRow = ib.Parent.Parent
            AddFileFlag = False
            RemoveFileFlag = False
            CheckInFileFlag = False
            ErrorFlag = False
            CheckOutIndex = _FileListTable.Rows.GetRowIndex(tr)
            If CheckOutIndex > 0 Then
                If SharePointServerValue <> "" Then
                    Dim ws As New SourceCode.K2SmartForms.K2SPS.K2SPSList
                    Dim docdetail As String
                    Dim documentxml As New System.Xml.XmlDocument
                    Dim doc As XmlNode
                    Dim checkedout As Boolean
                    Dim checkedoutuser As String
                    documentxml.XmlResolver = Nothing

                    ws.Url = SharePointServerValue & "_vti_bin/K2SpsList.asmx"
                    ws.Credentials = GetCredentials(SharePointServerValue)

                    tr = _FileListTable.Rows(CheckOutIndex)
                    Dim site As String = tr.Attributes("site")
                    Dim url As String = tr.Attributes("url")
                    docdetail = ws.DocumentDetailFromUrl(site, url, err)
                    If err <> "" Then
                        CreateError(err)
                        Exit Sub
                    End If
                    documentxml.LoadXml(docdetail)
                    If Not documentxml Is Nothing Then
                        Try
                            doc = documentxml.SelectSingleNode("DocumentDetail/CheckOutStatus")
                            checkedout = IIf(doc.InnerText.ToUpper = "NONE", False, True)
                        Catch
                            checkedout = False
                        End Try
                        Try
                            doc = documentxml.SelectSingleNode("DocumentDetail/CheckedOutBy")
                            checkedoutuser = doc.InnerText.Trim
                        Catch
                            checkedoutuser = ""
                        End Try
                        If checkedout Then
                            If user.Trim.ToUpper = checkedoutuser.Trim.ToUpper Then
                                CreateError("The selected document is already checked out to you.")
                            Else
                                CreateError("The selected document is checked out to " & checkedoutuser & ".")
                            End If
                        Else
                            ' Only a refused checkout is reported; success changes nothing here
                            ' because the rebuilt list in OnPreRender shows the new status and
                            ' buttons.
                            If Not ws.CheckOutDocumentFromUrl(site, url, err) Then
                                CreateError(err)
                            End If
                        End If
                    Else
                        CreateError("Could not get document information from SharePoint Portal Server.")
                    End If
                End If
            End If
        Catch ex As Exception
            CreateError(ex.Message)
        End Try
        RaiseEvent CheckOutDocument(Me, e)
    End Sub

    ''' <summary>
    ''' Clears the error only; the list is rebuilt from the XML and the service in OnPreRender on
    ''' every request, so refreshing needs no further work here.
    ''' </summary>
    Protected Sub OnRefreshClick(ByVal e As System.EventArgs)
        ErrorFlag = False
        ErrorMessage = ""
        RaiseEvent RefreshClick(Me, e)
    End Sub

#End Region

    ''' <summary>
    ''' Raised at the end of OnAddDocument and OnRefreshClick respectively.
    ''' </summary>
    Event AddDocument As EventHandler
    Event RefreshClick As EventHandler

#Region "XML"

    ''' <summary>
    ''' Rewrites the list container in the bound XML document from the given rows and stores the
    ''' result back in the page's XMLDocuments. The container is found by AttachedDocumentsXPath,
    ''' with a namespace manager when the container has a namespace, and its previous children are
    ''' discarded, so the rows passed in become the complete list. When the XPath finds no node, the
    ''' document is written back unchanged.
    ''' </summary>
    Private Function BuildXML(ByVal keepRows As Microsoft.VisualBasic.Collection)
        ' Create a new XmlDocument.
        Dim doc As System.Xml.XmlDocument = New System.Xml.XmlDocument()
        doc.XmlResolver = Nothing
        Dim i As Integer = 1
        Dim k2Form As K2SmartForm = CType(Page, K2SmartForm)
        ' XMLFieldMod.GetXMLNode locates the container in the stored string only to learn its
        ' prefix and namespace; the edit itself happens on doc, a separate parse of the same
        ' string.
        Dim xmlDocString As String = k2Form.XMLDocuments(AttachedDocumentsXmlIndex)
        Dim newXML As XmlNode = XMLFieldMod.GetXMLNode(xmlDocString, AttachedDocumentsXPath)
        Dim prefix As String = newXML.Prefix
        AttachedDocumentsTNS = newXML.NamespaceURI
        doc.LoadXml(xmlDocString)
        If AttachedDocumentsTNS = "" Then
            newXML = doc.SelectSingleNode(AttachedDocumentsXPath)
        Else
            Dim NameTable As XmlNameTable = doc.NameTable
            Dim manager As XmlNamespaceManager = New XmlNamespaceManager(NameTable)
            ' Registers the container's own prefix so the XPath, which uses that prefix, resolves
            ' in the namespaced document.
            manager.AddNamespace(prefix, AttachedDocumentsTNS)
            newXML = doc.SelectSingleNode(AttachedDocumentsXPath, manager)
        End If
        If Not newXML Is Nothing Then
            ' RemoveAll drops the container's existing children, and for an element its attributes
            ' as well, before the kept rows are appended.
            newXML.RemoveAll()
            Dim tr As System.Web.UI.WebControls.TableRow
            ' Each kept row becomes a document element with an id attribute and server, site,
            ' workspace, folder, docname and filefullurl children in that order; ids count from 1,
            ' so two rows get ids 1 and 2. In the namespaced case the children take the
            ' container's prefix and namespace, while the id attribute has none.
            For Each tr In keepRows
                Dim v As System.Xml.XmlNode, ser As System.Xml.XmlNode, site As System.Xml.XmlNode, workspace As System.Xml.XmlNode, fol As System.Xml.XmlNode, dn As System.Xml.XmlNode, dl As System.Xml.XmlNode, idatt As System.Xml.XmlAttribute
                If AttachedDocumentsTNS = "" Then
                    v = doc.CreateElement("document")
                    idatt = doc.CreateAttribute("id")
                    ser = doc.CreateElement("server")
                    site = doc.CreateElement("site")
                    workspace = doc.CreateElement("workspace")
                    fol = doc.CreateElement("folder")
                    dn = doc.CreateElement("docname")
                    dl = doc.CreateElement("filefullurl")
                Else
                    v = doc.CreateElement(prefix, "document", AttachedDocumentsTNS)
                    idatt = doc.CreateAttribute("id")
                    ser = doc.CreateElement(prefix, "server", AttachedDocumentsTNS)
                    site = doc.CreateElement(prefix, "site", AttachedDocumentsTNS)
                    workspace = doc.CreateElement(prefix, "workspace", AttachedDocumentsTNS)
                    fol = doc.CreateElement(prefix, "folder", AttachedDocumentsTNS)
                    dn = doc.CreateElement(prefix, "docname", AttachedDocumentsTNS)
                    dl = doc.CreateElement(prefix, "filefullurl", AttachedDocumentsTNS)
                End If
                idatt.Value = CStr(i)
                v.Attributes.Append(idatt)
                ser.InnerText = tr.Attributes("server")
                site.InnerText = tr.Attributes("site")
                workspace.InnerText = tr.Attributes("workspace")
                fol.InnerText = tr.Attributes("folder")
                dn.InnerText = tr.Attributes("docname")
                dl.InnerText = tr.Attributes("url")
                v.AppendChild(ser)
                v.AppendChild(site)
                v.AppendChild(workspace)
                v.AppendChild(fol)
                v.AppendChild(dn)
                v.AppendChild(dl)
                newXML.AppendChild(v)
                i += 1
            Next
        End If
        k2Form.EnableViewState = True
        ' Writes the whole document back at the bound index; GetData later returns this string and
        ' RenderAttachedDocuments reads it to build the list.
        k2Form.XMLDocuments(AttachedDocumentsXmlIndex) = doc.InnerXml
        If Not doc Is Nothing Then doc = Nothing
    End Function

#End Region

    ''' <summary>
    ''' Reports whether the requesting browser has ECMAScript 1.2 or later, a Microsoft DOM of major
    ''' version 4 or more, and a major version of at least 5 with a minor version of at least 0.5;
    ''' all three must hold. With no request it returns False.
    ''' </summary>
    Private Function DetermineRenderClientScript() As Boolean
        Dim ec As Boolean = False
        If Me.Page.Request Is Nothing = False Then
            Dim brow As HttpBrowserCapabilities
            brow = Me.Page.Request.Browser
            Dim w3 As Boolean
            Dim ie4 As Boolean
            Dim nsDom As Boolean
            w3 = brow.EcmaScriptVersion.CompareTo(New Version(1, 2)) >= 0
            ie4 = brow.MSDomVersion.Major >= 4
            nsDom = ((brow.MajorVersion >= 5) And (brow.MinorVersion >= 0.5))
            ec = w3 And ie4 And nsDom
        End If
        Return ec
    End Function

    Private Function GetClientFileURL(ByVal Filename As String) As String
        ' Returns the folder name where the client files should reside.
        ' If the developer assigned a specific folder we use it, otherwise
        ' we get the folder from the web.config, or default one. The value
        ' will have a potential "" placeholder in it that will be
        ' replaced with the assembly name, and folder name will be cached.

        If ClientFilesURLPrefix Is Nothing Then ClientFilesURLPrefix = ""
        ' Computed only while the cached prefix is empty, so later calls return the prefix from
        ' view state directly.
        If ClientFilesURLPrefix = "" Then
            ' This is lazy assignment during runtime, not necessarily
            ' file system folder names, but using these often.
            Dim clientScriptsLocation As IDictionary
            Dim location As String = ""
            ' With an HttpContext the prefix comes from the clientScriptsLocation setting of the
            ' system.web/webControls configuration section; a missing section throws.
            If Me.Context Is Nothing = False Then
                clientScriptsLocation = _
                      Me.Context.GetConfig("system.web/webControls")

                If Not clientScriptsLocation Is Nothing Then
                    location = CType( _
                          clientScriptsLocation.Item("clientScriptsLocation"), String)
                Else
                    Throw New Exception("Could not get Client Script Location from the context configuration.")
                End If

                ' If a program removed the default value then use it.
                If CType(location, String) = "" Then
                    ' An empty setting leaves the prefix empty, so file names resolve relative to
                    ' the page and the lookup repeats on the next call.
                    location = System.String.Empty
                Else

                    ' Check if the string looks like ASP.NET validator format string.
                    If location.IndexOf("{0}") >= 0 Then
                        Dim asmName As AssemblyName = Me.GetType().Assembly.GetName()
                        Dim asmShortName As String = asmName.Name.Replace(".", "_").ToLower()
                        Dim majorVersion As Object = asmName.Version.ToString().Split(New Char() {"."c})(0)
                        'Apply version and name.
                        location = String.Format(location, asmShortName, majorVersion)
                    End If
                End If
                ClientFilesURLPrefix = location
            Else
                ' Without a context, as on the design surface, the same default pattern is
                ' formatted directly.
                location = "/aspnet_client/{0}/{1}/"
                Dim asmName As AssemblyName = Me.GetType().Assembly.GetName()
                Dim asmShortName As String = asmName.Name.Replace(".", "_").ToLower()
                Dim majorVersion As Object = asmName.Version.ToString().Split(New Char() {"."c})(0)
                'Apply version and name.
                location = String.Format(location, asmShortName, majorVersion)
                ClientFilesURLPrefix = location
            End If
        End If
        ' The file name is appended as given, so "error.gif" becomes
        ' "/aspnet_client/my_controls/3/error.gif" with the prefix above.
        Return ClientFilesURLPrefix & Filename
    End Function

#Region "Render Attached Documents"

    ''' <summary>
    ''' Adds the header and then one row per document element found under AttachedDocumentsXPath,
    ''' querying the service for each document's checkout state to decide which action buttons are
    ''' enabled and which status image is shown. Rows are only built when a server value is bound,
    ''' so an unbound control shows the header alone. Any exception is reported through CreateError
    ''' and leaves the rows built so far.
    ''' </summary>
    Private Function RenderAttachedDocuments(ByRef FileList As Table)
        Dim docNode As XmlNode
        Dim docNodes As XmlNodeList, myXmlElement As XmlElement
        Dim docsXml As String
        Dim xmlFile As New System.Xml.XmlDocument
        Dim asc As New System.Drawing.Color
        Dim i As Integer = 1
        Dim myws As SourceCode.K2SmartForms.K2SPS.K2SPSList
        xmlFile.XmlResolver = Nothing
        Try
            CreateFileListHeader(FileList)
            If SharePointServerValue <> "" Then
                myws = New SourceCode.K2SmartForms.K2SPS.K2SPSList
                myws.Url = SharePointServerValue & "_vti_bin/K2SpsList.asmx"
                ' Must use NTLM
                myws.Credentials = GetCredentials(SharePointServerValue)
                ' The control expects to sit on a K2SmartForm page; another page type fails this
                ' cast and is reported by the outer Catch.
                Dim k2Form As K2SmartForm = CType(Page, K2SmartForm)
                docsXml = k2Form.XMLDocuments(AttachedDocumentsXmlIndex)
                Try
                    ' Invalid XML is reported and the list stays at the header, leaving validation
                    ' of the document to other parts of the form.
                    xmlFile.LoadXml(docsXml)
                Catch ex As Exception
                    'Unable to load xml file. Probably invalid formatted XML. 
                    'We will let the Property editor or the XML validation deal with this issue.
                    CreateError(ex.Message)
                    Exit Function
                End Try
                ' A missing container makes ChildNodes throw below, which the outer Catch reports
                ' with only the header drawn.
                myXmlElement = XMLFieldMod.GetXMLNode(docsXml, AttachedDocumentsXPath)
                docNodes = myXmlElement.ChildNodes
                If Not docNodes Is Nothing Then
                    For Each docNode In docNodes
                        Dim strServer As String = ""
                        Dim strSite As String = ""
                        Dim strWorkspace As String = ""
                        Dim strFolder As String = ""
                        Dim strDocName As String = ""
                        Dim strFileFullUrl As String = ""
                        Dim strFileExtension As String = ""
                        Dim strServerSlash As String = ""
                        Dim strSiteSlash As String = ""
                        Dim strSolutionSlash As String = ""
                        Dim strFolderSlash As String = ""
                        Dim tr As New TableRow
                        Dim tc0 As New TableCell
                        Dim tc1 As New TableCell
                        Dim tc2 As New TableCell
                        Dim tc3 As New TableCell
                        Dim tc4 As New TableCell
                        Dim tbl As New Table
                        Dim tr1 As New TableRow
                        Dim tc1_0 As New TableCell
                        Dim tc1_1 As New TableCell
                        Dim hl As New HyperLink
                        Dim lbl As New Label
                        Dim removeImage As New ImageButton
                        Dim checkinImage As New ImageButton
                        Dim checkoutImage As New ImageButton
                        Dim statusImage As New Image
                        Dim typeImage As New Image
                        ' Children are matched by local name, so prefixed and unprefixed elements
                        ' read the same; filefullurl is not read, and the URL is rebuilt from the
                        ' parts instead.
                        For Each xmln As XmlNode In docNode.ChildNodes
                            Select Case xmln.LocalName
                                Case "server"
                                    If xmln.InnerText Is Nothing Then
                                        strServer = ""
                                    Else
                                        strServer = xmln.InnerText.Trim
                                    End If
                                Case "site"
                                    If xmln.InnerText Is Nothing Then
                                        strSite = ""
                                    Else
                                        strSite = xmln.InnerText.Trim
                                    End If
                                Case "workspace"
                                    If xmln.InnerText Is Nothing Then
                                        strWorkspace = ""
                                    Else
                                        strWorkspace = xmln.InnerText.Trim
                                    End If
                                Case "folder"
                                    If xmln.InnerText Is Nothing Then
                                        strFolder = ""
                                    Else
                                        strFolder = xmln.InnerText.Trim
                                    End If
                                Case "docname"
                                    If xmln.InnerText Is Nothing Then
                                        strDocName = ""
                                    Else
                                        strDocName = xmln.InnerText.Trim
                                    End If
                            End Select
                        Next

                        If strServer.Trim.Length = 0 Then
                            strServerSlash = ""
                        Else
                            strServerSlash = strServer & "/"
                        End If

                        If strSite.Trim.Length = 0 Then
                            strSiteSlash = ""
                        Else
                            strSiteSlash = strSite & "/"
                        End If

                        If strWorkspace.Trim.Length = 0 Then
                            strSolutionSlash = ""
                        Else
                            strSolutionSlash = strWorkspace & "/"
                        End If

                        If strFolder.Trim.Length = 0 Then
                            strFolderSlash = ""
                        Else
                            strFolderSlash = strFolder & "/"
                        End If

                        strFileFullUrl = strServerSlash & strSiteSlash & strSolutionSlash & strFolderSlash & strDocName & ""

                        Dim sScheme As String = "http://"
                        If strFileFullUrl.ToLower.StartsWith("https://") Then sScheme = "https://"
                        strFileFullUrl = strFileFullUrl.ToUpper().Replace("HTTPS://", "").Replace("HTTP://", "")
                        strFileFullUrl = strFileFullUrl.Replace("//", "/")
                        strFileFullUrl = sScheme & strFileFullUrl.ToLower()

                        ' Entries without a docname are skipped and do not advance i, so i stays
                        ' equal to the row's index in the table, with the header at 0.
                        If strDocName <> "" Then
                            Dim xmlDocumentDetail As New XmlDocument
                            Dim documentDetailCheckedOut As Boolean = False
                            Dim documentDetailCheckOutUser As String = ""
                            Dim documentDetailErrorMessage As String = ""
                            Dim documentDetailCanCheckIn As Boolean = False
                            Dim documentDetailCanCheckOut As Boolean = False
                            Dim currentuser As String = System.Threading.Thread.CurrentPrincipal.Identity.Name
                            Dim node As XmlNode
                            Dim documentDetail As String
                            xmlDocumentDetail.XmlResolver = Nothing

                            Try
                                ' LastIndexOf is zero-based and Mid is one-based, so adding 2
                                ' starts just after the last dot: "a.b.docx" has its last dot at
                                ' index 3 and yields "docx".
                                If InStr(strDocName, ".") > 0 Then strFileExtension = Mid(strDocName, strDocName.LastIndexOf(".") + 2) Else strFileExtension = ""
                            Catch
                                strFileExtension = ""
                            End Try

                            ' Get Document Detail...
                            FileList.Rows.Add(tr)
                            ' The row is added before it is filled; the attributes below are what
                            ' the action handlers and BuildXML read back from it.
                            FileList.Attributes.Add("runat", "server")
                            With tr
                                .Cells.Add(tc0)
                                .Cells.Add(tc1)
                                .Cells.Add(tc4)
                                .Attributes.Add("server", strServer)
                                .Attributes.Add("site", strSite)
                                .Attributes.Add("workspace", strWorkspace)
                                .Attributes.Add("folder", strFolder)
                                .Attributes.Add("docname", strDocName)
                                .Attributes.Add("url", strFileFullUrl)
                                ' ROWINDEX matches the row's position in the table because the
                                ' header occupies row 0 and i starts at 1.
                                .Attributes.Add("ROWINDEX", CStr(i))
                                .Attributes.Add("runat", "server")
                            End With

                            ' One service call per listed document; an error message is shown
                            ' through CreateError and leaves both check-in and check-out disabled
                            ' for that row.
                            documentDetail = myws.DocumentDetailFromUrl(strSite, strFileFullUrl, documentDetailErrorMessage)
                            If documentDetailErrorMessage Is Nothing Then documentDetailErrorMessage = ""
                            If documentDetailErrorMessage.Trim.Length <> 0 Then
                                CreateError(documentDetailErrorMessage)
                                documentDetailCheckedOut = False
                                documentDetailCheckOutUser = ""
                                documentDetailCanCheckIn = False
                                documentDetailCanCheckOut = False
                            Else
                                ' Malformed detail throws out of the loop to the outer Catch,
                                ' leaving the rows built so far.
                                xmlDocumentDetail.LoadXml(documentDetail)
                                If Not xmlDocumentDetail Is Nothing Then
                                    Try
                                        node = xmlDocumentDetail.SelectSingleNode("DocumentDetail/CheckOutStatus")
                                        documentDetailCheckedOut = IIf(node.InnerText.ToUpper = "NONE", False, True)
                                    Catch
                                        documentDetailCheckedOut = False
                                    End Try
                                    Try
                                        node = xmlDocumentDetail.SelectSingleNode("DocumentDetail/CheckedOutBy")
                                        documentDetailCheckOutUser = node.InnerText.Trim
                                    Catch
                                        documentDetailCheckOutUser = ""
                                    End Try

                                    ' The same decision table as the handlers: checked out to the
                                    ' current user enables check-in, checked out to someone else
                                    ' enables neither, and not checked out enables check-out.
                                    If documentDetailCheckedOut Then
                                        If documentDetailCheckOutUser.Trim.ToUpper = currentuser.Trim.ToUpper Then
                                            documentDetailCanCheckIn = True
                                            documentDetailCanCheckOut = False
                                        Else
                                            documentDetailCanCheckIn = False
                                            documentDetailCanCheckOut = False
                                        End If
                                    Else
                                        documentDetailCanCheckIn = False
                                        documentDetailCanCheckOut = True
                                    End If
                                End If
                            End If

                            With tc0
                                .BorderColor = Drawing.Color.Gray
                                .BorderStyle = BorderStyle.Solid
                                .BorderWidth = New System.Web.UI.WebControls.Unit(1.0#, UnitType.Pixel)
                                .BackColor = Drawing.Color.WhiteSmoke
                                .Attributes.Add("runat", "server")
                                .Controls.Add(tbl)
                            End With
                            With tbl
                                .CellSpacing = 0
                                .CellPadding = 0
                                .Width = New System.Web.UI.WebControls.Unit(100.0#, UnitType.Percentage)
                                ' ItemId matches the row index, and ServerUrl and FileDirRef hold
                                ' the server-relative paths of the file and its folder, such as
                                ' "sites/hr/Docs/Plan.doc" and "sites/hr/Docs/", using the
                                ' original, not lower-cased, parts.
                                .Attributes.Add("CTXName", "ctx1")
                                .Attributes.Add("ItemId", CStr(i))
                                .Attributes.Add("ServerUrl", strSiteSlash & strSolutionSlash & strFolderSlash & strDocName)
                                .Attributes.Add("FileDirRef", strSiteSlash & strSolutionSlash & strFolderSlash)
                                .Attributes.Add("HTMLType", "")
                                If strDocName <> "" Then
                                    If InStr(strDocName, ".") > 0 Then .Attributes.Add("FileType", "." & strFileExtension)
                                End If
                                .Attributes.Add("FSObjType", "0")
                                .Attributes.Add("COUId", "")
                                .Attributes.Add("SourceUrl", "")
                                .Attributes.Add("runat", "server")
                                .Rows.Add(tr1)
                            End With

                            With tr1
                                .Attributes.Add("runat", "server")
                                .Cells.Add(tc1_0)
                                .Cells.Add(tc1_1)
                            End With

                            With tc1_0
                                .Controls.Add(typeImage)
                            End With

                            With tc1_1
                                .Width = New System.Web.UI.WebControls.Unit(100.0#, UnitType.Percentage)
                                .Attributes.Add("runat", "server")

                                ' XLS, DOC and PPT files get a clickable label that opens the
                                ' document through script; every other type gets a hyperlink to
                                ' the rebuilt URL.
                                Select Case strFileExtension.ToUpper
                                    Case "XLS", "DOC", "PPT"
                                        .Controls.Add(lbl)
                                    Case Else
                                        .Controls.Add(hl)
                                End Select
                            End With

                            With tc1
                                .BorderColor = Drawing.Color.Gray
                                .BorderStyle = BorderStyle.Solid
                                .BorderWidth = New System.Web.UI.WebControls.Unit(1.0#, UnitType.Pixel)
                                .BackColor = Drawing.Color.WhiteSmoke
                                .Attributes.Add("runat", "server")
                                .Controls.Add(removeImage)
                                .Controls.Add(checkinImage)
                                .Controls.Add(checkoutImage)
                            End With

                            With typeImage
                                .Style.Add("margin-right", "3px")
                                .Attributes.Add("runat", "server")
                                ' An extension listed by ExtSupported picks "<ext>.gif" as its
                                ' icon; no extension or an unlisted one uses other.gif.
                                If strFileExtension = "" Then typeImage.ImageUrl = GetClientFileURL("other.gif") Else If ExtSupported(strFileExtension) Then typeImage.ImageUrl = GetClientFileURL(strFileExtension.Trim & ".gif") Else typeImage.ImageUrl = GetClientFileURL("other.gif")
                            End With

                            Select Case strFileExtension.ToUpper
                                Case "XLS", "DOC", "PPT"
                                    With lbl
                                        .Attributes.Add("runat", "server")
                                        .Style.Add("CURSOR", "hand")
                                        SetFont(lbl)
                                        .Style.Add("COLOR", "blue")
                                        .Style.Add("TEXT-DECORATION", "underline")
                                        .ID = ClientID & "_DocumentLink_" & CStr(i)
                                        .Width = New System.Web.UI.WebControls.Unit(100.0#, UnitType.Percentage)
                                        ' JavaScriptStringEncode escapes the URL for the
                                        ' single-quoted script argument, and the visible name is
                                        ' HTML-encoded because the label writes its text as
                                        ' markup.
                                        .Attributes.Add("onclick", "editDocumentWithProgID2('" & HttpUtility.JavaScriptStringEncode(strFileFullUrl) & "','','SharePoint.OpenDocuments')")
                                        .Text = HttpUtility.HtmlEncode(strDocName)
                                        .ToolTip = strFileFullUrl
                                    End With
                                Case Else
                                    With hl
                                        .Attributes.Add("runat", "server")
                                        SetFont(hl)
                                        .Style.Add("COLOR", "blue")
                                        .ID = ClientID & "_DocumentLink_" & CStr(i)
                                        .Width = New System.Web.UI.WebControls.Unit(100.0#, UnitType.Percentage)
                                        .Attributes.Add("onclick", "DispDocItemEx(this,'FALSE','FALSE','TRUE','SharePoint.OpenDocuments.2', 'TRUE')")
                                        .NavigateUrl = strFileFullUrl
                                        .Text = HttpUtility.HtmlEncode(strDocName)
                                        .ToolTip = .NavigateUrl
                                        ' Opens the document in a new browser window, with the
                                        ' full URL also shown as the tooltip.
                                        .Target = "_blank"
                                    End With
                            End Select

                            With removeImage
                                .Attributes.Add("runat", "server")
                                ' When removal is disallowed the button is still created with its
                                ' ID and ROWINDEX but is hidden, disabled and carries no command.
                                If AllowRemove Then
                                    .ID = ClientID & "_RemoveImage_" & CStr(i)
                                    .ToolTip = "Remove Document"
                                    .CommandName = "REMOVEFILE"
                                    .Attributes.Add("ROWINDEX", CStr(i))
                                    .ImageUrl = GetClientFileURL("remove.gif")
                                    .Enabled = True
                                    .Visible = True
                                Else
                                    .ID = ClientID & "_RemoveImage_" & CStr(i)
                                    .ToolTip = "Remove Document (Disabled)"
                                    .CommandName = ""
                                    .Attributes.Add("ROWINDEX", CStr(i))
                                    .ImageUrl = GetClientFileURL("removeDisabled.gif")
                                    .Enabled = False
                                    .Visible = False
                                End If
                            End With

                            ' The button always carries the CHECKINFILE command and its row index,
                            ' but it is enabled and shows checkin.gif only when the current user
                            ' holds the checkout; otherwise it shows none.gif and stays disabled.
                            With checkinImage
                                .Attributes.Add("runat", "server")
                                .ID = ClientID & "_CheckInImage_" & CStr(i)
                                .CommandName = "CHECKINFILE"
                                .Attributes.Add("ROWINDEX", CStr(i))
                                If documentDetailCanCheckIn Then
                                    .ToolTip = "Check In Document"
                                    .ImageUrl = GetClientFileURL("checkin.gif")
                                Else
                                    .ImageUrl = GetClientFileURL("none.gif")
                                End If
                                .Enabled = documentDetailCanCheckIn
                            End With

                            ' Same pattern for check-out: enabled with checkout.gif only when
                            ' nobody holds the document, otherwise disabled with none.gif.
                            With checkoutImage
                                .Attributes.Add("runat", "server")
                                .ID = ClientID & "_CheckOutImage_" & CStr(i)
                                .CommandName = "CHECKOUTFILE"
                                .Attributes.Add("ROWINDEX", CStr(i))
                                If documentDetailCanCheckOut Then
                                    .ToolTip = "Check Out Document"
                                    .ImageUrl = GetClientFileURL("checkout.gif")
                                Else
                                    .ImageUrl = GetClientFileURL("none.gif")
                                End If
                                .Enabled = documentDetailCanCheckOut
                            End With

                            ' Three states: checked out to the current user, checked out to
                            ' someone else (named in the tooltip), or checked in.
                            With statusImage
                                .Attributes.Add("runat", "server")
                                If documentDetailCheckedOut Then
                                    If documentDetailCheckOutUser.Trim.ToUpper = currentuser.Trim.ToUpper Then
                                        .ToolTip = "Document is checked out"
                                        .ImageUrl = GetClientFileURL("checkedoutbyuser.gif")
                                    Else
                                        .ToolTip = "Document is checked out to " & documentDetailCheckOutUser
                                        .ImageUrl = GetClientFileURL("checkedoutbyother.gif")
                                    End If
                                Else
                                    .ToolTip = "Document is checked in" & documentDetailCheckOutUser
                                    .ImageUrl = GetClientFileURL("checkedin.gif")
                                End If
                            End With

                            ' Status column, centred under the "Status" header cell.
                            With tc4
                                .Attributes.Add("runat", "server")
                                .BorderColor = Drawing.Color.Gray
                                .BorderStyle = BorderStyle.Solid
                                .BorderWidth = New System.Web.UI.WebControls.Unit(1.0#, UnitType.Pixel)
                                .BackColor = Drawing.Color.WhiteSmoke
                                .HorizontalAlign = HorizontalAlign.Center
                                .VerticalAlign = VerticalAlign.Middle
                                .Controls.Add(statusImage)
                            End With
                            ' Advanced only for rows actually added, keeping IDs and ROWINDEX
                            ' values consecutive.
                            i += 1
                        End If
                    Next
                End If
            End If
            SaveViewState()
        Catch ex As Exception
            CreateError(ex.Message)
        End Try
    End Function

#End Region

#Region "Create File List Header"

    ''' <summary>
    ''' Adds the header row with three cells matching the three cells of each document row: name,
    ''' action buttons and status. The list code depends on it being the first row added, so the
    ''' data rows start at index 1.
    ''' </summary>
    Private Function CreateFileListHeader(ByRef FileList As Table) As TableRow
        Try
            Dim tr As New TableRow
            Dim asc As New System.Drawing.Color
            Dim colA As New TableCell
            Dim colB As New TableCell
            Dim colB1 As New TableCell
            colA.Text = "Attached Documents"
            With colA
                .BorderColor = Drawing.Color.Gray
                .BorderStyle = BorderStyle.Solid
                .BorderWidth = New System.Web.UI.WebControls.Unit(1.0#, UnitType.Pixel)
                .BackColor = Drawing.Color.LightGray
                .HorizontalAlign = HorizontalAlign.Left
                .VerticalAlign = VerticalAlign.Middle
                .Width = New System.Web.UI.WebControls.Unit(100.0#, UnitType.Percentage)
            End With
            tr.Cells.Add(colA)
            colB.Text = ""
            With colB
                .BorderColor = Drawing.Color.Gray
                .BorderStyle = BorderStyle.Solid
                .BorderWidth = New System.Web.UI.WebControls.Unit(1.0#, UnitType.Pixel)
                .BackColor = Drawing.Color.LightGray
                .HorizontalAlign = HorizontalAlign.Center
                .VerticalAlign = VerticalAlign.Middle
            End With
            tr.Cells.Add(colB)
            colB1.Text = "Status"
            With colB1
                .BorderColor = Drawing.Color.Gray
                .BorderStyle = BorderStyle.Solid
                .BorderWidth = New System.Web.UI.WebControls.Unit(1.0#, UnitType.Pixel)
                .BackColor = Drawing.Color.LightGray
                .HorizontalAlign = HorizontalAlign.Center
                .VerticalAlign = VerticalAlign.Middle
                .Wrap = False
            End With
            tr.Cells.Add(colB1)
            FileList.Rows.Add(tr)
        Catch ex As Exception
            CreateError(ex.Message)
        End Try
    End Function

#End Region

#Region "Client Include"

    ''' <summary>
    ''' Builds script tags for ows.js and owsbrows.js from the client file prefix, for example a tag
    ''' whose src is "/aspnet_client/my_controls/3/ows.js".
    ''' </summary>
    Private Function GetClientIncludes()
        Dim script As String

        script &= String.Format("<script language=""JavaScript"" src=""{0}""></script>", GetClientFileURL("ows.js"))
        script &= String.Format("<script language=""JavaScript"" src=""{0}""></script>", GetClientFileURL("owsbrows.js"))
        Return script
    End Function

    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        MyBase.OnPreRender(e)
        ' The row buttons register for postback at PreRender, so the list is rebuilt after this
        ' postback's changes; rows built in CreateChildControls predate them.
        _FileListTable.Rows.Clear()
        ' Rebuilding here replaces the rows created during CreateChildControls with ones
        ' reflecting any add, remove or checkout done by this postback's handlers.
        RenderAttachedDocuments(_FileListTable)
        ' Keyed by the type's full name, so several instances on one page register the includes
        ' once.
        Dim key As String = Me.GetType.FullName
        Page.RegisterClientScriptBlock(key, GetClientIncludes())
    End Sub

#End Region

    ''' <summary>
    ''' Resolves one bindable property from its expression "Type: Name". Unbound or literal values
    ''' are stored as given, PROCDATA and ACTDATA read a data field of the process or activity, and
    ''' PROCXML and ACTXML register the XML field in the page's document list and, for the server
    ''' and library, read one value from it by XPath. The resolved server and library go to
    ''' SharePointServerValue and DocumentLibraryValue; the documents binding only records its index
    ''' and namespace.
    ''' </summary>
    Private Sub BindProperty(ByVal PropertyName As String, ByVal K2Proc As SourceCode.K2ROM.ProcessInstance, ByVal K2Act As SourceCode.K2ROM.ActivityInstanceDestination)
        Dim mybindingexpression As String
        Dim btype As String
        Dim mybindingvalue As String
        Dim mybindingvalue2 As String
        Dim meta As String
        Dim metatype As String
        Dim fieldXml As String
        Dim xml2 As String
        Dim xmlindex As Integer
        Dim myNamespace As String, xPath As String
        Dim myform As K2SmartForm = Page

        Select Case PropertyName
            Case "AttachedDocuments"
                mybindingexpression = AttachedDocuments
            Case "SharePointServer"
                mybindingexpression = SharePointServer
            Case "DocumentLibrary"
                mybindingexpression = IIf(DocumentLibrary Is Nothing, "", DocumentLibrary)
        End Select
        If mybindingexpression Is Nothing Then mybindingexpression = ""

        ' An empty expression leaves the property unbound with an empty value.
        If mybindingexpression = "" Then
            btype = "UNBOUND"
            mybindingvalue = ""
        Else
            If PropertyName = "SharePointServer" Then
                If mybindingexpression.ToLower.StartsWith("http://") Then
                    btype = "UNBOUND"
                ElseIf InStr(mybindingexpression, ":") > 0 Then
                    btype = mybindingexpression.Split(":")(0).Trim
                Else
                    btype = "UNBOUND"
                End If
            Else
                If InStr(mybindingexpression, ":") > 0 Then
                    btype = mybindingexpression.Split(":")(0).Trim
                Else
                    btype = "UNBOUND"
                End If
            End If
            Select Case btype.ToUpper
                Case "PROCXML", "ACTXML", "PROCDATA", "ACTDATA"
                    Try
                        ' Only the text between the first and second colon is kept, so "ProcXML:
                        ' Docs" gives "Docs".
                        mybindingvalue = mybindingexpression.Split(":")(1).Trim
                    Catch
                        mybindingvalue = ""
                    End Try
                Case Else
                    ' Any type not listed is treated as a literal, keeping the whole trimmed
                    ' expression, colons included.
                    btype = "UNBOUND"
                    mybindingvalue = mybindingexpression.Trim
            End Select
        End If
        Try
            Select Case btype.ToUpper
                Case "UNBOUND"
                    Select Case PropertyName
                        Case "SharePointServer"
                            SharePointServerValue = mybindingvalue
                        Case "DocumentLibrary"
                            DocumentLibraryValue = mybindingvalue
                    End Select
                Case "PROCDATA", "ACTDATA"
                    Select Case btype.ToUpper
                        Case "PROCDATA"
                            If Not K2Proc Is Nothing Then
                                Select Case PropertyName
                                    Case "SharePointServer", "DocumentLibrary"
                                        ' A missing process or activity leaves mybindingvalue2 as
                                        ' Nothing, which is then stored as the resolved value.
                                        mybindingvalue2 = K2Proc.DataFields(mybindingvalue).Value
                                End Select
                            End If
                        Case "ACTDATA"
                            If Not K2Act Is Nothing Then
                                Select Case PropertyName
                                    Case "SharePointServer", "DocumentLibrary"
                                        mybindingvalue2 = K2Act.DataFields(mybindingvalue).Value
                                End Select
                            End If
                    End Select
                    Select Case PropertyName
                        Case "SharePointServer"
                            SharePointServerValue = mybindingvalue2
                        Case "DocumentLibrary"
                            DocumentLibraryValue = mybindingvalue2
                    End Select
                Case "PROCXML", "ACTXML"
                    Select Case btype.ToUpper
                        Case "PROCXML"
                            If Not K2Proc Is Nothing Then
                                fieldXml = K2Proc.XmlFields(mybindingvalue).Value
                                fieldXml = IIf(fieldXml Is Nothing, "", fieldXml)
                                ' The page keeps parallel lists, XMLDocIndex of binding
                                ' expressions and XMLDocuments of their XML, so controls bound to
                                ' the same expression share one document. A new expression is
                                ' appended to both, and the value returned by Add on XMLDocIndex
                                ' is used as the index.
                                If myform.XMLDocIndex.Contains(mybindingexpression) Then
                                    xmlindex = myform.XMLDocIndex.IndexOf(mybindingexpression)
                                Else
                                    xmlindex = myform.XMLDocIndex.Add(mybindingexpression)
                                    myform.XMLDocuments.Add(fieldXml)
                                End If

                                xml2 = K2Proc.XmlFields(mybindingvalue).Schema
                                meta = K2Proc.XmlFields(mybindingvalue).MetaData
                                metatype = CommonFunctions.CheckMetaType(meta)
                                ' An empty field is seeded from its metadata or, if there is none,
                                ' from an empty document built from the field's schema, so the
                                ' XPath lookups and BuildXML have a document to work on.
                                If fieldXml = "" Then
                                    If meta.Trim.Length = 0 Then
                                        myform.XMLDocuments(xmlindex) = CommonFunctions.BuildEmptyXML(xml2)
                                    Else
                                        myform.XMLDocuments(xmlindex) = meta
                                    End If
                                End If
                                Select Case PropertyName
                                    Case "AttachedDocuments"
                                        ' The documents binding stores only where its XML lives
                                        ' and its namespace; the list itself is read from that
                                        ' document when rendering.
                                        AttachedDocumentsXmlIndex = xmlindex
                                        AttachedDocumentsTNS = CommonFunctions.GetTargetNameSpace(xml2)
                                    Case "SharePointServer"
                                        SharePointServerXmlIndex = xmlindex
                                        SharePointServerTNS = CommonFunctions.GetTargetNameSpace(xml2)
                                        myNamespace = SharePointServerTNS
                                        xPath = SharePointServerXPath
                                        ' The server URL is the single value at
                                        ' SharePointServerXPath in the bound document, read under
                                        ' the schema's target namespace.
                                        mybindingvalue2 = CommonFunctions.GetSingleValueFromXML(myform.XMLDocuments(xmlindex), xPath, myNamespace)
                                    Case "DocumentLibrary"
                                        DocumentLibraryXmlIndex = xmlindex
                                        DocumentLibraryTNS = CommonFunctions.GetTargetNameSpace(xml2)
                                        myNamespace = DocumentLibraryTNS
                                        xPath = DocumentLibraryXPath
                                        mybindingvalue2 = CommonFunctions.GetSingleValueFromXML(myform.XMLDocuments(xmlindex), xPath, myNamespace)
                                End Select
                            End If
                        Case "ACTXML"
                            If Not K2Act Is Nothing Then
                                fieldXml = K2Act.XmlFields(mybindingvalue).Value
                                fieldXml = IIf(fieldXml Is Nothing, "", fieldXml)
                                If myform.XMLDocIndex.Contains(mybindingexpression) Then
                                    xmlindex = myform.XMLDocIndex.IndexOf(mybindingexpression)
                                Else
                                    xmlindex = myform.XMLDocIndex.Add(mybindingexpression)
                                    myform.XMLDocuments.Add(fieldXml)
                                End If

                                ' Same steps as the PROCXML branch, reading the field, schema and
                                ' metadata from the activity destination instead.
                                xml2 = K2Act.XmlFields(mybindingvalue).Schema
                                meta = K2Act.XmlFields(mybindingvalue).MetaData
                                metatype = CommonFunctions.CheckMetaType(meta)
                                If fieldXml = "" Then
                                    If meta.Trim.Length = 0 Then
                                        myform.XMLDocuments(xmlindex) = CommonFunctions.BuildEmptyXML(xml2)
                                    Else
                                        myform.XMLDocuments(xmlindex) = meta
                                    End If
                                End If
                                Select Case PropertyName
                                    Case "AttachedDocuments"
                                        AttachedDocumentsXmlIndex = xmlindex
                                        AttachedDocumentsTNS = CommonFunctions.GetTargetNameSpace(xml2)
                                    Case "SharePointServer"
                                        SharePointServerXmlIndex = xmlindex
                                        SharePointServerTNS = CommonFunctions.GetTargetNameSpace(xml2)
                                        myNamespace = SharePointServerTNS
                                        xPath = SharePointServerXPath
                                        mybindingvalue2 = CommonFunctions.GetSingleValueFromXML(myform.XMLDocuments(xmlindex), xPath, myNamespace)
                                    Case "DocumentLibrary"
                                        DocumentLibraryXmlIndex = xmlindex
                                        DocumentLibraryTNS = CommonFunctions.GetTargetNameSpace(xml2)
                                        myNamespace = DocumentLibraryTNS
                                        xPath = DocumentLibraryXPath
                                        mybindingvalue2 = CommonFunctions.GetSingleValueFromXML(myform.XMLDocuments(xmlindex), xPath, myNamespace)
                                End Select
                            End If
                    End Select
                    Select Case PropertyName
                        Case "SharePointServer"
                            SharePointServerValue = mybindingvalue2
                        Case "DocumentLibrary"
                            DocumentLibraryValue = mybindingvalue2
                    End Select
            End Select
        Catch ex As Exception
            ' Any failure is rethrown as a plain exception carrying only the original message.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the process instance and the activity destination out of the data collection, the last
    ''' of each type winning, then resolves the three bindable properties in turn. Either may be
    ''' missing, in which case bindings that need it resolve to no value.
    ''' </summary>
    Public Sub Bind(ByVal Data As Microsoft.VisualBasic.Collection)
        Dim curData As Object
        Dim K2Act As SourceCode.K2ROM.ActivityInstanceDestination
        Dim K2Proc As SourceCode.K2ROM.ProcessInstance
        For Each curData In Data
            If TypeOf curData Is SourceCode.K2ROM.ProcessInstance Then
                K2Proc = curData
            ElseIf TypeOf curData Is SourceCode.K2ROM.ActivityInstanceDestination Then
                K2Act = curData
            End If
        Next

        BindProperty("AttachedDocuments", K2Proc, K2Act)
        BindProperty("SharePointServer", K2Proc, K2Act)
        BindProperty("DocumentLibrary", K2Proc, K2Act)
    End Sub

#Region "Site Tree Routines"

    ''' <summary>
    ''' Sets up the destination tree. With no preset library it adds a single "Portal Sites" ROOT
    ''' node whose children load when selected or expanded. Otherwise the service decides whether
    ''' the preset value is a site or a folder, and the root node points straight at it with the Add
    ''' button already enabled.
    ''' </summary>
    Private Function BuildSiteTreeRoot(ByRef Tree As TreeView)
        Dim rootNode As New TreeNode
        Tree.Nodes.Clear()
        ' A Nothing value is stored back as "", and since the getter only appends a slash to
        ' non-empty values the comparison below reads "".
        If DocumentLibraryValue Is Nothing Then DocumentLibraryValue = ""
        If DocumentLibraryValue = "" Then
            With rootNode
                .Expandable = ExpandableValue.Auto
                .Text = "Portal Sites"
                .NodeData = "ROOT|" & SharePointServerValue
                .ImageUrl = GetClientFileURL("spsroot.gif")
                .SelectedImageUrl = GetClientFileURL("spsroot.gif")
            End With
        Else
            Dim stype As String
            Dim ws As New SourceCode.K2SmartForms.K2SPS.K2SPSList
            With ws
                .Credentials = GetCredentials(SharePointServerValue)
                .Url = SharePointServerValue & "_vti_bin/K2Spslist.asmx"
            End With
            ' IsSite decides how the root node is typed; ResolveSiteFromFolderUrl returns the site
            ' that contains the path, which goes into NodeData for the later upload.
            If ws.IsSite(DocumentLibraryValue) Then stype = "SITE" Else stype = "FOLDER"
            Dim siteres As String = ws.ResolveSiteFromFolderUrl(DocumentLibraryValue)
            Dim serverfolder As String = DocumentLibraryValue
            Dim foldertocreate As String
            Select Case stype
                Case "FOLDER"
                    foldertocreate = IIf(serverfolder.EndsWith("/"), Strings.Left(serverfolder, serverfolder.Length - 1), serverfolder)
                    ' NodeData keeps the folder's path within its site, as the sub-folder nodes
                    ' do. Example: "sites/hr/Docs/Reports/" in site "sites/hr" is trimmed to
                    ' "sites/hr/Docs/Reports" and gives "Docs/Reports".
                    foldertocreate = foldertocreate.Substring(siteres.Length).TrimStart("/"c)
                    ' The folder overload returns a FOLDER node already filled with its
                    ' sub-folders, whose NodeData is replaced below; it returns Nothing when a
                    ' service call fails, leaving the tree empty.
                    rootNode = BuildSiteTreeFolders(Tree, DocumentLibraryValue)
                    If Not rootNode Is Nothing Then
                        With rootNode
                            .Expandable = ExpandableValue.Auto
                            .Text = SharePointServerValue & serverfolder.ToLower
                            .NodeData = stype & "|" & siteres & "|" & foldertocreate
                            .ImageUrl = GetClientFileURL("spsroot.gif")
                            .SelectedImageUrl = GetClientFileURL("spsroot.gif")
                        End With
                        _AddFileOKButton.Enabled = True
                    End If
                Case "SITE"
                    ' A site root has no children yet; expanding it goes through OnExpand, which
                    ' loads its sub-sites and folders because the node has none.
                    If Not rootNode Is Nothing Then
                        With rootNode
                            .Expandable = ExpandableValue.Auto
                            .Text = SharePointServerValue & serverfolder.ToLower
                            .NodeData = stype & "|" & siteres & "|" & serverfolder.ToLower
                            .ImageUrl = GetClientFileURL("spsroot.gif")
                            .SelectedImageUrl = GetClientFileURL("spsroot.gif")
                        End With
                        _AddFileOKButton.Enabled = True
                    End If
            End Select
        End If
        If Not rootNode Is Nothing Then Tree.Nodes.Add(rootNode)
    End Function

    ''' <summary>
    ''' Adds the portal's sites under the ROOT node once, leaving a node that already has children
    ''' untouched. Service errors are reported through CreateError and leave the node empty.
    ''' </summary>
    Private Function BuildSiteTreePortalSites(ByRef ParentNode As TreeNode)
        Dim ws As New SourceCode.K2SmartForms.K2SPS.K2SPSList
        If SharePointServerValue <> "" Then
            If Not ParentNode Is Nothing Then
                If ParentNode.Nodes.Count <= 0 Then
                    Dim ErrMsg, strSites As String
                    Dim node As XmlNode
                    Dim xmlNodes As XmlNodeList
                    Dim xmlDoc As XmlDocument
                    Dim MyNode As TreeNode
                    Try
                        With ws
                            .Credentials = GetCredentials(SharePointServerValue)
                            .Url = SharePointServerValue & "_vti_bin/K2Spslist.asmx"
                        End With
                        strSites = ws.GetPortalSites(ErrMsg)
                        If ErrMsg <> "" Then
                            CreateError(ErrMsg)
                            Exit Function
                        End If
                        ' Must use NTLM
                        xmlDoc = New XmlDocument
                        xmlDoc.XmlResolver = Nothing
                        xmlDoc.LoadXml(strSites)
                        ' The service returns a list of Site elements whose text is a
                        ' server-relative path.
                        xmlNodes = xmlDoc.DocumentElement.SelectNodes("Site")
                        For Each node In xmlNodes
                            Dim server As String = node.InnerText
                            ' The portal root "/" and paths starting with "/personal" are left
                            ' out, and only paths longer than eight characters are considered;
                            ' "/sites/hr" becomes a node with text "hr" and NodeData
                            ' "SITE|sites/hr", the leading slash dropped.
                            If server <> "/" AndAlso (server.Length > 8 AndAlso Not server.Substring(0, 9).ToLower = "/personal") Then
                                MyNode = New TreeNode
                                With MyNode
                                    .Text = GetSiteDisplay(server)
                                    .NodeData = "SITE|" + server.Substring(1)
                                    .Expandable = ExpandableValue.Always
                                    .ImageUrl = GetClientFileURL("spssite.gif")
                                    .SelectedImageUrl = GetClientFileURL("spssite.gif")
                                End With
                                ParentNode.Nodes.Add(MyNode)
                            End If
                        Next
                        ParentNode.Expanded = True
                    Catch ex As Exception
                        CreateError(ex.Message)
                    End Try
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Replaces a site node's children with its sub-sites as returned by GetSubSites for the site
    ''' path in NodeData. Any failure is swallowed, leaving the node with whatever children were
    ''' added before it.
    ''' </summary>
    Private Function BuildSiteTreeSites(ByRef ParentNode As TreeNode)
        If Not ParentNode.Text = "Portal Site" Then
            Dim ws As New SourceCode.K2SmartForms.K2SPS.K2SPSList
            Dim mysite As String, strSites As String
            Dim xmlNodes As XmlNodeList
            Dim xmlDoc As XmlDocument
            Dim siteNode As XmlNode
            Dim MyNode As TreeNode
            Try
                If Not ParentNode Is Nothing Then
                    ParentNode.Nodes.Clear()
                    If SharePointServerValue <> "" Then
                        With ws
                            .Credentials = GetCredentials(SharePointServerValue)
                            .Url = SharePointServerValue & "_vti_bin/K2Spslist.asmx"
                        End With
                        ' Must use NTLM
                        xmlDoc = New XmlDocument
                        xmlDoc.XmlResolver = Nothing
                        ParentNode.Nodes.Clear()
                        ' NodeData is "SITE|path", so the second field is the site path without a
                        ' leading slash.
                        Dim portalsite As String = ParentNode.NodeData.Split("|")(1)
                        strSites = ws.GetSubSites(portalsite)
                        xmlDoc.LoadXml(strSites)
                        xmlNodes = xmlDoc.DocumentElement.SelectNodes("Site")
                        For Each siteNode In xmlNodes
                            MyNode = New TreeNode
                            mysite = siteNode.InnerText
                            With MyNode
                                .Text = GetSiteDisplay(mysite)
                                .NodeData = "SITE|" + mysite.Substring(1)
                                .Expandable = ExpandableValue.Always
                                .ImageUrl = GetClientFileURL("spssite.gif")
                                .SelectedImageUrl = GetClientFileURL("spssite.gif")
                            End With
                            ParentNode.Nodes.Add(MyNode)
                        Next
                        ParentNode.Expanded = True
                    End If
                End If
            Catch
            End Try
        End If
    End Function

    ''' <summary>
    ''' Builds a single FOLDER node for FolderURL, filled with its sub-folders from the site's
    ''' folder tree. Returns Nothing if a service call or the XML load throws.
    ''' </summary>
    Private Function BuildSiteTreeFolders(ByRef Tree As TreeView, ByVal FolderURL As String) As TreeNode
        Dim ws As New SourceCode.K2SmartForms.K2SPS.K2SPSList
        Dim siteURL As String
        Dim err As String
        Dim folderNode As XmlNode
        Dim myXMLDoc As New XmlDocument
        Dim foldertree As String
        Dim node As New TreeNode
        Dim folderXPath As String
        myXMLDoc.XmlResolver = Nothing
        Try
            If SharePointServerValue <> "" Then
                With ws
                    .Credentials = GetCredentials(SharePointServerValue)
                    .Url = SharePointServerValue & "_vti_bin/K2Spslist.asmx"
                End With
                siteURL = ws.ResolveSiteFromFolderUrl(FolderURL)
                foldertree = ws.GetSiteFolderTree(siteURL, err)

                ' Render(Append) new folder tree.
                With node
                    .Text = FolderURL
                    .NodeData = "FOLDER|" & siteURL & "|" & FolderURL
                    .Expandable = ExpandableValue.Always
                    .ImageUrl = GetClientFileURL("spsfolder.gif")
                    .SelectedImageUrl = GetClientFileURL("spsfolder.gif")
                End With

                ' Get the descriptions XML.
                myXMLDoc.LoadXml(foldertree)

                ' The folder's Url in the tree is relative to its site and has no trailing slash:
                ' FolderURL "sites/hr/Docs/" with site "sites/hr" becomes "Docs".
                folderXPath = Replace(FolderURL, siteURL & "/", "")
                If folderXPath.EndsWith("/") Then
                    folderXPath = Left(folderXPath, folderXPath.Length - 1)
                End If
                ' The folder is searched at any depth in the tree XML; when none matches, the node
                ' is returned without children.
                folderNode = myXMLDoc.SelectSingleNode("//Folder[@Url='" & folderXPath & "']")

                If Not folderNode Is Nothing Then GetSubFolders(folderNode, node, siteURL)
            End If

            node.Expanded = True
            BuildSiteTreeFolders = node
        Catch
            BuildSiteTreeFolders = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Adds the site's top-level folders, each with its sub-folders, under a SITE node whose
    ''' NodeData names the site. A service error or any exception leaves the node unchanged.
    ''' </summary>
    Private Function BuildSiteTreeFolders(ByRef ParentNode As TreeNode)
        Dim ws As New SourceCode.K2SmartForms.K2SPS.K2SPSList
        Dim strFoldersXML As String, siteURL As String
        Dim err As String
        Dim folderNodes As XmlNodeList
        Dim folderNode As XmlNode
        Dim myXMLDoc As XmlDocument
        Try
            If Not ParentNode Is Nothing Then
                If SharePointServerValue <> "" Then
                    With ws
                        .Credentials = GetCredentials(SharePointServerValue)
                        .Url = SharePointServerValue & "_vti_bin/K2Spslist.asmx"
                    End With
                    ' Must use NTLM
                    myXMLDoc = New XmlDocument
                    myXMLDoc.XmlResolver = Nothing
                    siteURL = ParentNode.NodeData.Split("|")(1)
                    strFoldersXML = ws.GetSiteFolderTree(siteURL, err)
                    If err <> "" Then
                        Exit Function
                    End If
                    myXMLDoc.LoadXml(strFoldersXML)
                    ' Only Folder elements directly under the root are top-level folders; deeper
                    ' ones are added by GetSubFolders.
                    folderNodes = myXMLDoc.DocumentElement.SelectNodes("Folder")
                    For Each folderNode In folderNodes
                        Dim node As New TreeNode
                        With node
                            .Text = folderNode.Attributes("Name").Value
                            ' Url comes from the folder tree and is relative to the site, which is
                            ' the form OnAddDocumentOK joins after the site.
                            .NodeData = "FOLDER|" & siteURL & "|" & folderNode.Attributes("Url").Value
                            .Expandable = ExpandableValue.Always
                            .ImageUrl = GetClientFileURL("spsfolder.gif")
                            .SelectedImageUrl = GetClientFileURL("spsfolder.gif")
                        End With
                        GetSubFolders(folderNode, node, siteURL)
                        ParentNode.Nodes.Add(node)
                    Next
                End If
                ParentNode.Expanded = True
            End If
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Depth-first: each child element of xNode becomes a FOLDER node under ParentNode and is then
    ''' searched for its own sub-folders. Each child is expected to carry Name and Url attributes; a
    ''' missing one throws to the caller.
    ''' </summary>
    Private Sub GetSubFolders(ByVal xNode As XmlNode, ByVal ParentNode As TreeNode, ByVal Site As String)
        Dim fName As String
        Dim fUrl As String
        Dim subFolderNodes As XmlNodeList = xNode.ChildNodes
        Dim subFolderNode As XmlNode
        For Each subFolderNode In subFolderNodes
            fName = subFolderNode.Attributes("Name").Value
            fUrl = subFolderNode.Attributes("Url").Value
            Dim node As New TreeNode
            With node
                .Text = fName
                .NodeData = "FOLDER|" & Site & "|" & fUrl
                .ImageUrl = GetClientFileURL("spsfolder.gif")
                .SelectedImageUrl = GetClientFileURL("spsfolder.gif")
            End With
            ParentNode.Nodes.Add(node)
            GetSubFolders(subFolderNode, node, Site)
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Shows a message in the error panel and keeps it in view state. ErrorFlag has to be set
    ''' first, because setting it to True blanks ErrorMessage.
    ''' </summary>
    Private Sub CreateError(ByVal Message As String)
        ErrorFlag = True
        ErrorMessage = Message
        With _ErrorLabel
            .Text = Message
        End With
    End Sub

    ''' <summary>
    ''' Returns the last path segment for display: "/sites/hr" gives "hr", and a value without a
    ''' slash is returned whole.
    ''' </summary>
    Private Function GetSiteDisplay(ByVal URL As String) As String
        Return URL.Substring(URL.LastIndexOf("/") + 1)
    End Function

    ''' <summary>
    ''' Returns the current document list XML from the page, including any rows added or removed by
    ''' this control's handlers.
    ''' </summary>
    Public Function GetData() As String
        Return BuildReturnData()
    End Function

    Private Function BuildReturnData() As String
        ' The list lives in the page's XMLDocuments at the index BindProperty recorded, not in
        ' this control.
        Dim myform As K2SmartForm = Page
        Return myform.XMLDocuments(AttachedDocumentsXmlIndex)
    End Function

    ''' <summary>
    ''' Classifies an expression by the text before its first colon: PROCDATA, ACTDATA or PROC make
    ''' it "BOUND" and anything else "UNBOUND", so "ProcData: Server" is bound while "ProcXML: Docs"
    ''' and an empty expression are not.
    ''' </summary>
    Private Function GetBoundType(ByVal Expresion As String) As String
        If Expresion Is Nothing Then Expresion = ""
        If Expresion = "" Then
            GetBoundType = "UNBOUND"
        Else
            Dim bt, bv As String
            Try
                If InStr(Expresion, ":") > 0 Then
                    bt = Expresion.Split(":")(0)
                Else
                    bt = Expresion
                End If
                Select Case bt.ToUpper
                    Case "PROCDATA", "ACTDATA", "PROC"
                        bt = "BOUND"
                    Case Else
                        bt = "UNBOUND"
                End Select
                GetBoundType = bt
            Catch
                GetBoundType = "UNBOUND"
            End Try
        End If
    End Function

    ''' <summary>
    ''' Decides whether a type icon named after the extension is used. The trimmed, upper-cased
    ''' extension is looked for with InStr in the comma-separated list below, so "doc" or " Doc "
    ''' both match "DOC".
    ''' </summary>
    Private Function ExtSupported(ByVal Ext As String) As Boolean
        Dim e As String = "ACW,ADE,ADN,ADP,AIF,AIFC,AIFF,ASA,ASAX,ASCX,ASF,ASMX,ASP,ASPX,ASX,AU,AVI,BKF,BMP,C,CAT,CDA,CDF,CDX,CER,CHK,CHM,CIL,CLP,CNF,CONFIG,COV,CPL,CPP,CRL,CRT,CSS,CSV,CXX,DB,DCX,DER,DIB,DIC,DIF,DOC,DOCP,DOT,DQY,DSN,DUN,DWP,EML,EXC, FAD, FAV, FWP, GFI, GFX, GIF, GIM, GIX, GNA, GNX, GRA, GRP, GWX, GWZ, H, HLP, HT, HTA, HTM, HTML,HTT,HTW,HTX,HXX,INF,INI,INS,IQY,ISP,ITS,IVF,JFIF,JPE,JPEG,JPG,JS,JSE,LOG,M1V,M3U,MAD,MAF,MAG,MAM,MAPI,MAQ,MAR,MAT,MAV,MAW,MDA,MDB,MDE,MDN,MDT,MDW,MDZ,MHT,MHTML,MID,MIDI,MMM,MOV,MP2,MP2V,MP3,MPA,MPD,MPE,MPEG,MPG,MPP,MPS,MPT,MPV2,MPW,MPX,MSC,MSG,MSI,MSP,NFO,NMW,NWS,OCX,OFT,ONE,OPX,OQY,OSS,OST,OTHER,PAB,PBK,PCB,PCX,PFM,PFX,PIP,PMA,PMC,PML,PMR,PMW,PNG,POT,POTH,PPA,PPL,PPS,PPT,PPTP,PRF,PROP,PSP,PST,PTM,PTT,PUB,PWZ,QDS16,QT,RAT,REG,RMI,RNK,RQY,RTF,RWZ,SCP,SCT,SHB,SHS,SLK,SLL,SND,SNP,SPC,SST,STF,STL,STM,STT,TIF,TIFF,TXT,UDL,ULS,VBE,VBS,VCF,VDX,VSD,VSL,VSS,VST,VSU,VSW,VSX,VTX,WAB,WAV,WAX,WBK,WEB,WHT,WIF,WIZ,WM,WMA,WMD,WMP,WMS,WMV,WMX,WMZ,WRI,WSC,WSF,WSH,WTX,WVX,XDDOC,XIF,XLA,XLB,XLC,XLD,XLK,XLL,XLM,XLS,XLSP,XLT,XLV,XLW,XML,XNK,XSD,XSL,XSLT,ZAP,ZIP"
        If InStr(e, Ext.Trim.ToUpper) > 0 Then Return True
        Return False
    End Function

End Class
