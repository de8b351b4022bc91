' Implements a web button for K2SmartForm pages that saves form data when clicked and then acts on
' the result. A click raises the ordinary Click event first. It then asks the hosting K2SmartForm
' to save, using a save type derived from the button's Type. Only when that save returns True does
' AfterClick fire, followed for finish and plan buttons by a close-page reload or a redirect.
' Every setting is kept in view state, so it survives postbacks. GetData hands the page this
' button's DataValue, either directly or by writing it into an XML document the page holds in its
' shared XMLDocIndex and XMLDocuments lists.
Imports System.IO
Imports System.Web
Imports System.web.ui
Imports System.web.ui.Webcontrols
Imports System.ComponentModel


<ToolboxData("<K2:K2Button runat=server></K2:K2Button>"), _
DefaultProperty("Type")> _
Public Class K2Button
    Inherits Button

    ''' <summary>
    ''' Set while OnClick runs, so a second OnClick that arrives before the first finishes returns
    ''' at once and one click triggers one save.
    ''' </summary>
    Private _bClicked As Boolean

    Private _type As K2Enum.K2ButtonType
    ''' <summary>
    ''' OnClick converts this value by number into a save type, and OnAfterClick acts only when it
    ''' is FinishButton or PlanButton.
    ''' </summary>
    <Bindable(False)> _
    <DefaultValue(GetType(K2Enum.K2ButtonType), "0")> _
    <Category("K2")> _
    Public Property Type() As K2Enum.K2ButtonType
        Get
            _type = CStr(ViewState("Type"))
            Return _type
        End Get
        Set(ByVal Value As K2Enum.K2ButtonType)
            _type = Value
            ViewState("Type") = _type
        End Set
    End Property

    Private _dataField As String
    ''' <summary>
    ''' Expected as Prefix:Key, for example ProcXml:Order; GetData picks its case from the prefix,
    ''' and the whole trimmed string is the key into the page's XMLDocIndex. Reads back as an empty
    ''' string when never set.
    ''' </summary>
    <Category("K2")> _
    <EditorAttribute(GetType(Design.K2DataFieldTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <DefaultValue("")> _
    <Bindable(False)> _
    Public Property DataField() As String
        Get
            _dataField = ViewState("DataField")
            If _dataField Is Nothing Then _dataField = ""
            Return _dataField
        End Get
        Set(ByVal Value As String)
            _dataField = Value
            ViewState("DataField") = _dataField
        End Set
    End Property

    Private _dataXpath As String
    ''' <summary>
    ''' XPath of the node in the shared XML document that GetData writes DataValue to; used only for
    ''' ProcXml and ActXml fields.
    ''' </summary>
    <Category("K2")> _
    <EditorAttribute(GetType(Design.K2SchemaBrowserTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <Bindable(False)> _
    <DefaultValue("")> _
    Public Property DataXPath() As String
        Get
            _dataXpath = ViewState("DataXPath")
            Return _dataXpath
        End Get
        Set(ByVal Value As String)
            _dataXpath = Value
            ViewState("DataXPath") = _dataXpath
        End Set
    End Property

    Private _xmlTargetNamespace As String
    <DefaultValue("")> _
    <Category("K2")> _
    <Browsable(False)> _
    <Bindable(False)> _
    Public Property XmlTargetNamespace() As String
        Get
            _xmlTargetNamespace = ViewState("XmlTargetNamespace")
            Return _xmlTargetNamespace
        End Get
        Set(ByVal Value As String)
            _xmlTargetNamespace = Value
            ViewState("XmlTargetNamespace") = _xmlTargetNamespace
        End Set
    End Property

    Private _datavalue As String
    ''' <summary>
    ''' The value this button contributes: GetData returns it as is for ProcData, ActData and Proc
    ''' fields, or writes it at DataXPath for XML fields.
    ''' </summary>
    <Bindable(False)> _
    <Browsable(True)> _
    <Category("K2")> _
    <DefaultValue("")> _
    Public Property DataValue() As String
        Get
            _datavalue = ViewState("DataValue")
            Return _datavalue
        End Get
        Set(ByVal Value As String)
            _datavalue = Value
            ViewState("DataValue") = _datavalue
        End Set
    End Property

    Private _afterClickAction As K2Enum.K2ButtonAfterClickAction
    <DefaultValue(GetType(K2Enum.K2ButtonAfterClickAction), "0")> _
    <Category("K2")> _
    <Bindable(False)> _
    Public Property AfterClickAction() As K2Enum.K2ButtonAfterClickAction
        Get
            _afterClickAction = ViewState("AfterClickAction")
            Return _afterClickAction
        End Get
        Set(ByVal Value As K2Enum.K2ButtonAfterClickAction)
            _afterClickAction = Value
            ViewState("AfterClickAction") = _afterClickAction
        End Set
    End Property


    Private _redirectURL As String
    <DefaultValue("")> _
    <Category("K2")> _
    <Bindable(False)> _
    Public Property RedirectURL() As String
        Get
            _redirectURL = ViewState("RedirectURL")
            Return _redirectURL
        End Get
        Set(ByVal Value As String)
            _redirectURL = Value
            If _redirectURL.ToUpper.StartsWith("WWW.") Then
                _redirectURL = "http://" & _redirectURL
            End If
            ViewState("RedirectURL") = _redirectURL
        End Set
    End Property


    Private _xmlIndex As Integer
    ''' <summary>
    ''' Position of this field's document in the page's parallel XMLDocIndex and XMLDocuments lists,
    ''' set by GetData; -1 when the key was not found.
    ''' </summary>
    <DefaultValue("")> _
    <Category("K2")> _
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Bindable(False)> _
    Public Property XMLIndex() As Integer
        Get
            _xmlIndex = ViewState("XMLIndex")
            Return _xmlIndex
        End Get
        Set(ByVal Value As Integer)
            _xmlIndex = Value
            ViewState("XMLIndex") = _xmlIndex
        End Set
    End Property

    Public Event AfterClick(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' The base call raises Click before the save, so Click handlers run first; the page's SaveData
    ''' result then decides whether AfterClick and any redirect follow.
    ''' </summary>
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)

        If _bClicked Then Exit Sub

        _bClicked = True

        MyBase.OnClick(e)

        Dim bSaved As Boolean

        ' CType between two enums converts by underlying number, so each button type selects the
        ' save type with the same value. On a page that is not a K2SmartForm, bSaved stays False
        ' and no after-click step runs.
        If TypeOf Page Is K2SmartForm Then
            Dim WebPage As K2SmartForm = Page
            bSaved = WebPage.SaveData(CType(Type, K2Enum.K2SaveType), Me)
        End If

        If bSaved Then
            OnAfterClick(e)
        End If

        _bClicked = False

    End Sub

    Protected Overridable Sub OnAfterClick(ByVal e As EventArgs)

        ' AfterClick handlers run before any redirect below, because Response.Redirect ends the
        ' current response by default.
        RaiseEvent AfterClick(Me, e)

        Select Case AfterClickAction
            Case K2Enum.K2ButtonAfterClickAction.CloseBrowser
                If (Type = K2Enum.K2ButtonType.FinishButton) Or (Type = K2Enum.K2ButtonType.PlanButton) Then
                    ' Request.Path carries no query string, so the page reloads with
                    ' closepage=true as its only parameter.
                    Page.Response.Redirect(Page.Request.Path & "?closepage=true")
                End If

            Case K2Enum.K2ButtonAfterClickAction.Redirect
                ' Buttons of other types ignore both the close and the redirect setting.
                If ((Type = K2Enum.K2ButtonType.FinishButton) Or (Type = K2Enum.K2ButtonType.PlanButton)) AndAlso Not RedirectURL Is Nothing Then
                    Page.Response.Redirect(RedirectURL)
                End If
        End Select

    End Sub

    ''' <summary>
    ''' The page must be a K2SmartForm, since Page is converted to that type. Returns Nothing when
    ''' DataField is empty or its prefix matches no case.
    ''' </summary>
    Public Function GetData() As String
        If DataField Is Nothing Then DataField = ""
        Dim WebPage As K2SmartForm = Page
        Dim FieldName, KeyField As String
        If DataField.Trim.Length > 0 Then
            ' ProcXml:Order splits into FieldName ProcXml and KeyField Order; a DataField without
            ' a colon makes the index 1 lookup throw.
            FieldName = DataField.Split(":")(0).Trim
            KeyField = DataField.Split(":")(1).Trim

            Select Case FieldName.ToUpper

                Case "PROCDATA", "ACTDATA", "PROC"
                    If Me.DataValue Is Nothing Then
                        Return ""
                    Else
                        Return Me.DataValue
                    End If

                Case "PROCXML", "ACTXML"
                    ' This only writes into a document some other control already registered under
                    ' the same DataField, as the calendar's Bind does; it never adds one itself.
                    If WebPage.XMLDocIndex.Contains(DataField.Trim) = True Then
                        XMLIndex = WebPage.XMLDocIndex.IndexOf(DataField.Trim)
                    Else
                        ' No document is registered under this key, so there is nothing to write.
                        XMLIndex = -1
                        Return ""
                    End If

                    ' The updated XML replaces the list entry, so later writers to the same
                    ' document build on this value.
                    WebPage.XMLDocuments(XMLIndex) = SetSingleValueToXML(WebPage.XMLDocuments(XMLIndex), DataXPath, XmlTargetNamespace, Me.DataValue)
                    Return ""

            End Select
        End If
    End Function

End Class
