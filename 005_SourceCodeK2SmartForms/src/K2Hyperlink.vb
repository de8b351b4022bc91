' Renders a hyperlink whose URL and caption come either from literal text or from K2 process and
' activity data. Each of the two bindings is set as a "Type: name" string kept in view state, plus
' an XPath for XML fields. Bind gathers the process and activity instances from a collection and
' calls BindProperty once for the URL and once for the caption. XML fields are loaded into the
' hosting K2SmartForm's shared document lists, so other controls on the same page that bind the
' same field name reuse that document. The namespace and list position used are stored in view
' state beside each binding.
Imports SourceCode.K2ROM
Imports SourceCode.IxreNo
Imports SourceCode.K2PTI
Imports SourceCode.K2SmartForms.Design
Imports SourceCode.eWeaver.Utilities.TypeConverters
Imports SourceCode.eWeaver.Utilities
Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.Web.UI

<ToolboxDataAttribute("<K2:K2Hyperlink runat=server></K2:K2Hyperlink>"), DefaultPropertyAttribute("NavigateURLDataField")> _
Public Class K2Hyperlink : Inherits System.Web.UI.WebControls.HyperLink

    ''' <summary>
    ''' Backing fields are only scratch copies: every getter reloads from ViewState and every setter
    ''' writes through, so view state is what persists across postbacks.
    ''' </summary>
    Dim _navigateURL, _navigateURLXPath, _navigateURLTNS, _navigateURLXMLIndex As String
    Dim _text, _textXPath, _textTNS, _textXMLindex As String

#Region "NavigateUrl Properties"
    ''' <summary>
    ''' Binding for the link target, either a literal URL or a "Type: name" reference such as
    ''' "ProcData: Url"; BindProperty parses it. Returns Nothing when never set.
    ''' </summary>
    <CategoryAttribute("K2"), EditorAttribute(GetType(K2PropertyBindingsTypeEditor), _
        GetType(System.Drawing.Design.UITypeEditor)), DefaultValueAttribute(""), BindableAttribute(False)> _
    Public Property NavigateURLDataField() As String
        Get
            Me._navigateURL = CType(Me.ViewState("NavigateURLDataField"), String)
            Return _navigateURL
        End Get
        Set(ByVal Value As String)
            Me._navigateURL = Value
            Me.ViewState("NavigateURLDataField") = Me._navigateURL
        End Set
    End Property

    ''' <summary>
    ''' XPath read from the XML field document when the URL binding is ProcXML or ActXML; ignored
    ''' for other binding types.
    ''' </summary>
    <CategoryAttribute("K2"), DefaultValueAttribute(""), BindableAttribute(False), _
    EditorAttribute(GetType(K2SchemaBrowserTypeEditor), GetType(UITypeEditor))> _
        Public Property NavigateURLXPath() As String
        Get
            Me._navigateURLXPath = CType(Me.ViewState("NavigateURLXPath"), String)
            Return _navigateURLXPath
        End Get
        Set(ByVal Value As String)
            Me._navigateURLXPath = Value
            Me.ViewState("NavigateURLXPath") = Me._navigateURLXPath
        End Set
    End Property

    ''' <summary>
    ''' Target namespace of the bound XML schema, written by BindProperty and passed along with the
    ''' XPath; hidden from the designer.
    ''' </summary>
    <CategoryAttribute("K2"), BrowsableAttribute(False), DefaultValueAttribute(""), BindableAttribute(False)> _
        Private Property NavigateURLTNS() As String
        Get
            Me._navigateURLTNS = CType(Me.ViewState("NavigateURLTNS"), String)
            Return _navigateURLTNS
        End Get
        Set(ByVal Value As String)
            Me._navigateURLTNS = Value
            Me.ViewState("NavigateURLTNS") = Me._navigateURLTNS
        End Set
    End Property

    ''' <summary>
    ''' Position of the URL's XML document in the page's XMLDocuments list, stored as text.
    ''' </summary>
    <CategoryAttribute("K2"), BrowsableAttribute(False), DefaultValueAttribute(""), BindableAttribute(False)> _
        Private Property NavigateURLXMLIndex() As String
        Get
            Me._navigateURLXMLIndex = CType(Me.ViewState("NavigateURLXMLIndex"), String)
            Return _navigateURLXMLIndex
        End Get
        Set(ByVal Value As String)
            Me._navigateURLXMLIndex = Value
            Me.ViewState("NavigateURLXMLIndex") = Me._navigateURLXMLIndex
        End Set
    End Property
#End Region

#Region "Text Properties"
    ''' <summary>
    ''' Caption binding, same format and parsing as NavigateURLDataField.
    ''' </summary>
    <CategoryAttribute("K2"), EditorAttribute(GetType(K2PropertyBindingsTypeEditor), _
        GetType(System.Drawing.Design.UITypeEditor)), DefaultValueAttribute(""), BindableAttribute(False)> _
    Public Property TextDataField() As String
        Get
            Me._text = CType(Me.ViewState("TextDataField"), String)
            Return _text
        End Get
        Set(ByVal Value As String)
            Me._text = Value
            Me.ViewState("TextDataField") = Me._text
        End Set
    End Property

    ''' <summary>
    ''' XPath for the caption when TextDataField names an XML field.
    ''' </summary>
    <CategoryAttribute("K2"), DefaultValueAttribute(""), BindableAttribute(False), _
    EditorAttribute(GetType(K2SchemaBrowserTypeEditor), GetType(UITypeEditor))> _
        Public Property TextXPath() As String
        Get
            Me._textXPath = CType(Me.ViewState("TextXPath"), String)
            Return _textXPath
        End Get
        Set(ByVal Value As String)
            Me._textXPath = Value
            Me.ViewState("TextXPath") = Me._textXPath
        End Set
    End Property

    ''' <summary>
    ''' Namespace for the caption's XML field, set by BindProperty.
    ''' </summary>
    <CategoryAttribute("K2"), BrowsableAttribute(False), DefaultValueAttribute(""), BindableAttribute(False)> _
        Private Property TextTNS() As String
        Get
            Me._textTNS = CType(Me.ViewState("TextTNS"), String)
            Return _textTNS
        End Get
        Set(ByVal Value As String)
            Me._textTNS = Value
            Me.ViewState("TextTNS") = Me._textTNS
        End Set
    End Property

    ''' <summary>
    ''' Caption's position in the page's XMLDocuments list, stored as text.
    ''' </summary>
    <CategoryAttribute("K2"), BrowsableAttribute(False), DefaultValueAttribute(""), BindableAttribute(False)> _
        Private Property TextXMLIndex() As String
        Get
            Me._textXMLIndex = CType(Me.ViewState("TextXMLIndex"), String)
            Return _textXMLIndex
        End Get
        Set(ByVal Value As String)
            Me._textXMLIndex = Value
            Me.ViewState("TextXMLIndex") = Me._textXMLIndex
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Resolves the binding named by PropertyName into NavigateUrl or Text. K2Proc and K2Act may
    ''' each be Nothing, in which case a field bound to that source ends up as an empty string. The
    ''' page must be a K2SmartForm, because the cast runs before any check.
    ''' </summary>
    Private Sub BindProperty(ByVal PropertyName As String, ByRef K2Proc As ProcessInstance, ByRef K2Act As ActivityInstanceDestination)
        Dim mypage As K2SmartForm = DirectCast(Me.Page, K2SmartForm)
        Dim mytype, mydata, Metatype, Metadata, TNS As String
        Dim mydatatext As String = Nothing
        Dim mydatavalue As String = Nothing
        Dim xi As Integer
        Dim schema As String
        Dim XmlDoc As Object
        Dim myXpath As String = Nothing

        ' Any other PropertyName leaves mydata Nothing, which becomes an unbound empty value and
        ' sets no property below.
        Select Case PropertyName
            Case "NavigateURLDataField"
                mydata = Me.NavigateURLDataField
            Case "TextDataField"
                mydata = Me.TextDataField
        End Select

        If mydata Is Nothing Then mydata = ""
        If mydata = "" Then
            mytype = "UNBOUND"
            mydatatext = ""
        Else
            ' Parsing example: "ProcData: Amount" gives type "ProcData" and name "Amount". "Total
            ' 5" (no colon) or "note: x" (unknown prefix) is unbound and used literally as the
            ' whole string. Only the text between the first and second colon is kept as the name.
            If InStr(mydata, ":") > 0 Then
                mytype = mydata.Split(CChar(":"))(0).Trim
            Else
                mytype = "UNBOUND"
            End If
            Select Case mytype.ToUpper
                Case "PROCDATA", "PROCXML", "ACTDATA", "ACTXML", "PROC"
                    Try
                        mydatatext = mydata.Split(CChar(":"))(1).Trim
                    Catch ex As Exception
                        mydatatext = ""
                    End Try
                Case Else
                    mytype = "UNBOUND"
                    mydatatext = mydata
            End Select
        End If

        Try
            Select Case mytype.ToUpper
                Case "UNBOUND"
                    If mydatatext Is Nothing Then mydatatext = ""

                    Select Case PropertyName
                        Case "NavigateURLDataField"
                            If mydatatext.ToUpper.StartsWith("WWW.") Then mydatatext = "http://" & mydatatext
                            Me.NavigateUrl = mydatatext
                        Case "TextDataField"
                            Me.Text = mydatatext
                    End Select

                Case "PROCDATA", "ACTDATA", "PROCXML", "ACTXML", "PROC"

                    Select Case mytype.ToUpper
                        Case "PROC"
                            ' Only the exact, case-sensitive name "Folio" is read for PROC; any
                            ' other name leaves the value empty.
                            If mydatatext = "Folio" AndAlso Not K2Proc Is Nothing Then mydatavalue = K2Proc.Folio
                        Case "PROCDATA"
                            If Not K2Proc Is Nothing Then mydatavalue = CType(K2Proc.DataFields(mydatatext).Value, String)
                        Case "ACTDATA"
                            If Not K2Act Is Nothing Then mydatavalue = CType(K2Act.DataFields(mydatatext).Value, String)
                        Case "PROCXML"
                            If Not K2Proc Is Nothing Then
                                XmlDoc = K2Proc.XmlFields(mydatatext).Value
                                If XmlDoc Is Nothing Then XmlDoc = ""

                                ' XMLDocIndex holds field names and XMLDocuments holds the
                                ' matching documents at the same positions, so the index returned
                                ' by Add is also the document's position and the two lists must
                                ' grow together. A field already loaded by another control keeps
                                ' the page's copy instead of the value just read.
                                If mypage.XMLDocIndex.Contains(mydatatext) Then
                                    xi = mypage.XMLDocIndex.IndexOf(mydatatext)
                                Else
                                    xi = mypage.XMLDocIndex.Add(mydatatext)
                                    mypage.XMLDocuments.Add(XmlDoc)
                                End If

                                schema = K2Proc.XmlFields(mydatatext).Schema
                                Metadata = K2Proc.XmlFields(mydatatext).MetaData
                                Metatype = CommonFunctions.CheckMetaType(Metadata)

                                ' An empty field value is replaced in the page list by the field's
                                ' metadata or, when that is blank, by an empty document built from
                                ' the schema, so the XPath lookup below has XML to read.
                                If XmlDoc = "" Then
                                    If Metadata.Trim.Length = 0 Then
                                        mypage.XMLDocuments(xi) = CommonFunctions.BuildEmptyXML(schema)
                                    Else
                                        mypage.XMLDocuments(xi) = Metadata
                                    End If
                                End If

                                ' Namespace and list position are stored per binding, so the URL
                                ' and the caption can point at different XML fields.
                                Select Case PropertyName
                                    Case "NavigateURLDataField"
                                        NavigateURLTNS = CommonFunctions.GetTargetNameSpace(schema)
                                        TNS = NavigateURLTNS
                                        myXpath = Me.NavigateURLXPath
                                        NavigateURLXMLIndex = CStr(xi)
                                    Case "TextDataField"
                                        TextTNS = CommonFunctions.GetTargetNameSpace(schema)
                                        TNS = TextTNS
                                        myXpath = Me.TextXPath
                                        TextXMLIndex = CStr(xi)
                                End Select

                                mydatavalue = CommonFunctions.GetSingleValueFromXML(CType(mypage.XMLDocuments(xi), String), myXpath, TNS)
                            End If
                        ' Same steps as PROCXML, reading the field from the activity instance.
                        Case "ACTXML"
                            If Not K2Act Is Nothing Then
                                XmlDoc = K2Act.XmlFields(mydatatext).Value
                                If XmlDoc Is Nothing Then XmlDoc = ""

                                If mypage.XMLDocIndex.Contains(mydatatext) Then
                                    xi = mypage.XMLDocIndex.IndexOf(mydatatext)
                                Else
                                    xi = mypage.XMLDocIndex.Add(mydatatext)
                                    mypage.XMLDocuments.Add(XmlDoc)
                                End If

                                schema = K2Act.XmlFields(mydatatext).Schema
                                Metadata = K2Act.XmlFields(mydatatext).MetaData
                                Metatype = CommonFunctions.CheckMetaType(Metadata)

                                If XmlDoc = "" Then
                                    If Metadata.Trim.Length = 0 Then
                                        mypage.XMLDocuments(xi) = CommonFunctions.BuildEmptyXML(schema)
                                    Else
                                        mypage.XMLDocuments(xi) = Metadata
                                    End If
                                End If

                                Select Case PropertyName
                                    Case "NavigateURLDataField"
                                        NavigateURLTNS = CommonFunctions.GetTargetNameSpace(schema)
                                        TNS = NavigateURLTNS
                                        myXpath = Me.NavigateURLXPath
                                        NavigateURLXMLIndex = CStr(xi)
                                    Case "TextDataField"
                                        TextTNS = CommonFunctions.GetTargetNameSpace(schema)
                                        TNS = TextTNS
                                        myXpath = Me.TextXPath
                                        TextXMLIndex = CStr(xi)
                                End Select

                                mydatavalue = CommonFunctions.GetSingleValueFromXML(CType(mypage.XMLDocuments(xi), String), myXpath, TNS)
                            End If
                    End Select

                    ' Unresolved values, such as a missing instance or an unknown PROC name,
                    ' become empty strings here.
                    If mydatavalue Is Nothing Then mydatavalue = ""

                    If Me.Enabled Then
                        Select Case PropertyName
                            Case "NavigateURLDataField"
                                If mydatavalue.ToUpper.StartsWith("WWW.") Then mydatavalue = "http://" & mydatavalue
                                If Not HasKnownScheme(mydatavalue) Then mydatavalue = ""
                                Me.NavigateUrl = mydatavalue
                            Case "TextDataField"
                                ' HyperLink renders Text as raw HTML, so bound values are encoded,
                                ' e.g. "a<b" becomes "a&lt;b".
                                Me.Text = System.Web.HttpUtility.HtmlEncode(mydatavalue)
                        End Select
                    Else
                        ' On a disabled link the values are assigned between Enabled = True and
                        ' Enabled = False, so the control ends disabled, as it started.
                        Me.Enabled = True

                        Select Case PropertyName
                            Case "NavigateURLDataField"
                                If mydatavalue.ToUpper.StartsWith("WWW.") Then mydatavalue = "http://" & mydatavalue
                                If Not HasKnownScheme(mydatavalue) Then mydatavalue = ""
                                Me.NavigateUrl = mydatavalue
                            Case "TextDataField"
                                Me.Text = System.Web.HttpUtility.HtmlEncode(mydatavalue)
                        End Select

                        Me.Enabled = False
                    End If
            End Select
        Catch ex As Exception
            ' Errors from the K2 calls surface as a plain Exception that carries only the original
            ' message.
            Throw (New Exception(ex.Message))
        End Try

    End Sub

    Private Shared Function HasKnownScheme(ByVal url As String) As Boolean
        Dim colon As Integer = url.IndexOf(":")
        If colon < 0 Then Return True
        Dim delim As Integer = url.IndexOfAny(New Char() {"/"c, "?"c, "#"c})
        If delim >= 0 AndAlso delim < colon Then Return True
        Dim sb As New System.Text.StringBuilder
        Dim c As Char
        For Each c In url.Substring(0, colon)
            ' Skipping characters at or below space stops embedded tabs or newlines from hiding a
            ' scheme name from the comparison.
            If c > " "c Then sb.Append(c)
        Next
        Select Case sb.ToString().ToLower()
            Case Uri.UriSchemeHttp, Uri.UriSchemeHttps, Uri.UriSchemeFtp, Uri.UriSchemeMailto, _
                 Uri.UriSchemeNews, Uri.UriSchemeNntp, Uri.UriSchemeGopher, Uri.UriSchemeFile
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Scans the collection for a process instance and an activity destination. When several of one
    ''' kind are present the last one wins, and a kind that is absent stays Nothing. The URL is
    ''' bound before the caption.
    ''' </summary>
    Public Sub Bind(ByVal Data As Collection)
        Dim objData As Object
        Dim objAct As ActivityInstanceDestination
        Dim objProc As ProcessInstance

        For Each objData In Data
            If TypeOf objData Is ProcessInstance Then
                objProc = DirectCast(objData, ProcessInstance)
            ElseIf TypeOf objData Is ActivityInstanceDestination Then
                objAct = DirectCast(objData, ActivityInstanceDestination)
            End If
        Next

        BindProperty("NavigateURLDataField", objProc, objAct)
        BindProperty("TextDataField", objProc, objAct)

    End Sub

End Class
