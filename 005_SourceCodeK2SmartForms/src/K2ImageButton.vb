' Provides an image button that asks the hosting K2SmartForm to save its data according to the
' button's Type. Only after a successful save does it raise AfterClick and, if configured, close
' the page or redirect. Its settings are kept in view state so they survive postbacks. GetData
' returns this button's value: plain data fields return DataValue, while XML fields write
' DataValue into the page's shared XML document at DataXPath.
Option Strict On
Imports System.ComponentModel
Imports System.Web.UI
Imports SourceCode.K2SmartForms.Design
Imports System.Drawing.Design

<ToolboxDataAttribute("<K2:K2ImageButton runat=server></K2:K2ImageButton>"), DefaultPropertyAttribute("Type")> _
Public Class K2ImageButton
    Inherits System.Web.UI.WebControls.ImageButton

    Public Event AfterClick(ByVal sender As Object, ByVal e As System.EventArgs)

#Region " Properties "
    ''' <summary>
    ''' Backing fields are refreshed from ViewState on each get and written through on each set.
    ''' </summary>
    Dim _type As K2Enum.K2ButtonType
    Dim _dataField, _datavalue As String
    Dim _afterClickAction As K2Enum.K2ButtonAfterClickAction
    Dim _redirectURL, _dataXpath As String
    Dim _xmlTargetNamespace As String
    Dim _xmlIndex As Integer

    <CategoryAttribute("K2"), EditorAttribute(GetType(K2SchemaBrowserTypeEditor), GetType(System.Drawing.Design.UITypeEditor)), DefaultValueAttribute(""), BindableAttribute(False)> _
    Public Property DataXPath() As String
        Get
            _dataXpath = CType(Me.ViewState("DataXPath"), String)
            Return _dataXpath
        End Get
        Set(ByVal Value As String)
            _dataXpath = Value
            Me.ViewState("DataXPath") = _dataXpath
        End Set
    End Property

    <CategoryAttribute("K2"), DefaultValueAttribute(""), BindableAttribute(False), BrowsableAttribute(False)> _
    Public Property XmlTargetNamespace() As String
        Get
            _xmlTargetNamespace = CType(Me.ViewState("XmlTargetNamespace"), String)
            Return _xmlTargetNamespace
        End Get
        Set(ByVal Value As String)
            _xmlTargetNamespace = Value
            Me.ViewState("XmlTargetNamespace") = _xmlTargetNamespace
        End Set
    End Property

    ''' <summary>
    ''' Expected as "Type: name", for example "ProcXML: Order"; the getter turns an unset value into
    ''' an empty string.
    ''' </summary>
    <CategoryAttribute("K2"), EditorAttribute(GetType(K2DataFieldTypeEditor), GetType(System.Drawing.Design.UITypeEditor)), DefaultValueAttribute(""), BindableAttribute(False)> _
    Public Property DataField() As String
        Get
            _datafield = CType(Me.ViewState("DataField"), String)
            If _dataField Is Nothing Then
                _dataField = ""
            End If
            Return _datafield
        End Get
        Set(ByVal Value As String)
            _datafield = Value
            Me.ViewState("DataField") = _datafield
        End Set
    End Property

    ''' <summary>
    ''' Value handed over by GetData; for XML fields it is written at DataXPath.
    ''' </summary>
    <CategoryAttribute("K2"), DefaultValueAttribute(""), BindableAttribute(False), BrowsableAttribute(True)> _
        Public Property DataValue() As String
        Get
            _datavalue = CType(Me.ViewState("DataValue"), String)
            Return _datavalue
        End Get
        Set(ByVal Value As String)
            _datavalue = Value
            Me.ViewState("DataValue") = _datavalue
        End Set
    End Property

    <CategoryAttribute("K2"), DefaultValueAttribute(GetType(K2Enum.K2ButtonType), "0"), BindableAttribute(False)> _
        Public Property Type() As K2Enum.K2ButtonType
        Get
            _type = CType(CStr(Me.ViewState("Type")), K2Enum.K2ButtonType)
            Return _type
        End Get
        Set(ByVal Value As K2Enum.K2ButtonType)
            _type = Value
            Me.ViewState("Type") = _type
        End Set
    End Property

    <CategoryAttribute("K2"), DefaultValueAttribute(GetType(K2Enum.K2ButtonAfterClickAction), "0"), BindableAttribute(False)> _
        Public Property AfterClickAction() As K2Enum.K2ButtonAfterClickAction
        Get
            ' An unset entry converts to the enum's zero value.
            _afterClickAction = CType(Me.ViewState("AfterClickAction"), K2Enum.K2ButtonAfterClickAction)
            Return _afterClickAction
        End Get
        Set(ByVal Value As K2Enum.K2ButtonAfterClickAction)
            _afterClickAction = Value
            Me.ViewState("AfterClickAction") = _afterClickAction
        End Set
    End Property

    <CategoryAttribute("K2"), DefaultValueAttribute(""), BindableAttribute(False)> _
        Public Property RedirectURL() As String
        Get
            _redirectURL = CType(Me.ViewState("RedirectURL"), String)
            Return _redirectURL
        End Get
        Set(ByVal Value As String)
            _redirectURL = Value
            Me.ViewState("RedirectURL") = _redirectURL
        End Set
    End Property

    <CategoryAttribute("K2"), DefaultValueAttribute(""), BindableAttribute(False), BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property XMLIndex() As Integer
        Get
            ' An unset entry reads as 0.
            _xmlIndex = CType(Me.ViewState("XMLIndex"), Integer)
            Return _xmlIndex
        End Get
        Set(ByVal Value As Integer)
            _xmlIndex = Value
            Me.ViewState("XMLIndex") = _xmlIndex
        End Set
    End Property
#End Region

    ''' <summary>
    ''' _isClicking blocks a nested OnClick while the save runs. The base handler raises Click
    ''' before the save happens. Type is converted to K2SaveType by its underlying number. On a page
    ''' that is not a K2SmartForm, result stays False, so AfterClick is not raised.
    ''' </summary>
    Protected Overrides Sub OnClick(ByVal e As System.Web.UI.ImageClickEventArgs)
        If Me._isClicking Then Exit Sub
        Me._isClicking = True

        MyBase.OnClick(e)
        Dim result As Boolean
        If TypeOf (Me.Page) Is K2SmartForm Then
            Dim mypage As K2SmartForm = DirectCast(Me.Page, K2SmartForm)
            result = mypage.SaveData(CType(Me.Type, K2Enum.K2SaveType), Me)
        End If

        ' The flag is cleared before OnAfterClick because a Response.Redirect there can end the
        ' request.
        Me._isClicking = False

        If result Then
            OnAfterClick(e)
        End If
    End Sub
    Private _isClicking As Boolean = False

    Protected Overridable Sub OnAfterClick(ByVal e As System.EventArgs)
        RaiseEvent AfterClick(Me, e)

        Select Case Me.AfterClickAction
            Case K2Enum.K2ButtonAfterClickAction.CloseBrowser
                If Me.Type = K2Enum.K2ButtonType.FinishButton Or Me.Type = K2Enum.K2ButtonType.PlanButton Then
                    ' The same path is requested again with closepage=true in its query string.
                    Me.Page.Response.Redirect(Me.Page.Request.Path & "?closepage=true")
                End If
            Case K2Enum.K2ButtonAfterClickAction.Redirect
                If (Me.Type = K2Enum.K2ButtonType.FinishButton Or Me.Type = K2Enum.K2ButtonType.PlanButton) AndAlso Not Me.RedirectURL Is Nothing Then
                    If Not Me.RedirectURL.StartsWith("http://") AndAlso Not Me.RedirectURL.StartsWith("https://") Then Me.RedirectURL = "http://" & Me.RedirectURL
                    Me.Page.Response.Redirect(Me.RedirectURL)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' The page must be a K2SmartForm, and a non-empty DataField must contain a colon, since the
    ''' text after it is read. Returns DataValue (or "") for PROCDATA, ACTDATA and PROC, and ""
    ''' after updating the XML document for PROCXML and ACTXML. Any other tag, or an empty
    ''' DataField, returns Nothing.
    ''' </summary>
    Public Function GetData() As String
        Dim mypage As K2SmartForm = DirectCast(Me.Page, K2SmartForm)

        If Me.DataField Is Nothing Then Me.DataField = ""
        If Me.DataField.Trim.Length > 0 Then
            Dim tag As String = Me.DataField.Split(CChar(":"))(0).Trim
            Dim fieldname As String = Me.DataField.Split(CChar(":"))(1).Trim
            Select Case tag.ToUpper
                Case "PROCDATA", "ACTDATA", "PROC"
                    If Me.DataValue Is Nothing Then Return "" Else Return Me.DataValue
                Case "PROCXML", "ACTXML"
                    ' The document is located by the trimmed DataField text in the page's
                    ' XMLDocIndex, and XMLIndex records the position used.
                    If mypage.XMLDocIndex.Contains(Me.DataField.Trim) Then
                        Me.XMLIndex = mypage.XMLDocIndex.IndexOf(Me.DataField.Trim)
                    Else
                        Me.XMLIndex = 0
                    End If
                    ' The updated XML replaces the page's copy, so later readers of XMLDocuments
                    ' see DataValue at DataXPath within XmlTargetNamespace.
                    mypage.XMLDocuments(Me.XMLIndex) = CommonFunctions.SetSingleValueToXML(CType(mypage.XMLDocuments(Me.XMLIndex), String), Me.DataXPath, Me.XmlTargetNamespace, Me.DataValue)
                    Return ""
            End Select
        End If

    End Function

End Class
