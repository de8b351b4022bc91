Imports System
Imports System.IO
Imports System.Xml
Imports Microsoft.VisualBasic
Imports SourceCode.K2ROM
Imports System.Management
Imports System.ComponentModel

''' <summary>
''' Page base class that links a web form to one workflow item. On the first request it connects to
''' the server through K2ROM, reusing a connection cached in Session, gets either an existing
''' worklist item or a new process instance, and binds the form's controls to it. SaveData later
''' writes control values back and runs the action a button asks for. Almost every setting is stored
''' in ViewState so that it survives postbacks.
''' </summary>
<DefaultPropertyAttribute("Solution")> Public Class K2SmartForm
    Inherits System.Web.UI.Page

    Dim _authType As K2Enum.K2AuthenticationType
    Dim _pageType As K2Enum.K2PageType
    Dim _site As System.ComponentModel.ISite = Nothing
    Dim _solution As String
    Dim _project As String
    Dim _process As String
    Dim _activity As String
    Dim _loaded As Boolean
    Dim _serialNo As String
    ''' <summary>
    ''' LoadData fills this with exactly two entries on the first request: the process instance,
    ''' then the activity instance destination. Either entry may be Nothing. The collection is
    ''' handed unchanged to every control's Bind method.
    ''' </summary>
    Dim _data As New Collection
    ''' <summary>
    ''' Counts values that failed validation during a save. SaveControlData and SaveButtonData add
    ''' one for each "__K2Error__" value and for each unsupported PROC column. SaveData runs the
    ''' workflow action only while the count is zero.
    ''' </summary>
    Dim _notValid As Integer
    ''' <summary>
    ''' Backing field for XMLDocuments. The getter overwrites it from ViewState on every read, so
    ''' the value set here only matters until the first read.
    ''' </summary>
    Dim _xmlDoc As New ArrayList
    Dim _xmlSchema As New ArrayList
    Dim _planserver As String = ""
    Dim _allocate As Boolean
    Dim _handleErrors As Boolean = True
    ''' <summary>
    ''' Backing field for XMLDocIndex. Like _xmlDoc, it is refreshed from ViewState on every read.
    ''' </summary>
    Dim _xmlDocIndex As New ArrayList
    Dim _url As String
    Dim _loginPageUrl As String
    Dim _showLoginPage As Boolean
    Private _worklistItem As SourceCode.K2ROM.WorklistItem

    Public Event AfterLoad As AfterLoadEventHandler

    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        MyBase.OnInit(e)
    End Sub

    ''' <summary>
    ''' Runs on every request. The query string is re-read each time, so SerialNo and Allocate
    ''' always follow the current URL. Loading and binding happen only on the first request. On a
    ''' postback, control state comes from ViewState instead, and the two K2ROM objects are not
    ''' fetched again.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Dim item As Object
        Dim indx As Integer

        ' Must run before LoadData, which depends on SerialNo being set and on Allocate for the
        ' worklist open.
        Call GetQueryString()
        If (IsPostBack = False) Then
            ' Assigning through the setters stores fresh empty lists in ViewState for documents
            ' and the index. XMLSchemas keeps its list only in the field.
            XMLDocuments = New ArrayList()
            XMLDocIndex = New ArrayList()
            XMLSchemas = New ArrayList()

            If (LoadData()) Then
                For Each item In Me.Controls
                    ' Compares the full type name as a string, so only the server-side form is
                    ' searched. Controls placed directly on the page outside it are neither bound
                    ' nor cleared.
                    If (item.GetType().ToString() = "System.Web.UI.HtmlControls.HtmlForm") Then
                        LoadControlData(item)
                    End If
                Next
            Else
                ' When loading fails, every control inside the form is removed, so the error text
                ' written by LoadData is the only thing the user sees.
                For Each item In Me.Controls
                    If (item.GetType().ToString() = "System.Web.UI.HtmlControls.HtmlForm") Then
                        ' Walks from the last index down to 0 because removing a control shifts
                        ' the later ones down. Counting upward would skip every other control.
                        For indx = item.controls.count - 1 To 0 Step -1

                            Dim x As Object = item.Controls(indx)

                            item.controls.remove(x)
                        Next
                    End If
                Next
            End If

        End If
        ' The base OnLoad is called last, so Load handlers in a derived page see controls that are
        ' already bound or already cleared.
        MyBase.OnLoad(e)
    End Sub

    <BrowsableAttribute(False)> _
    <Bindable(False)> _
    <Category("K2")> _
     <DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
     Public Property XMLDocIndex() As ArrayList
        Get
            ' Reads ViewState on every access. When nothing is stored, a new empty list is
            ' returned but not saved, so items added to that list are lost unless the list is
            ' assigned back through the setter.
            _xmlDocIndex = CType(ViewState("XMLDocIndex"), ArrayList)
            If _xmlDocIndex Is Nothing Then
                _xmlDocIndex = New ArrayList()
            End If
            Return _xmlDocIndex
        End Get
        Set(ByVal newValue As ArrayList)
            _xmlDocIndex = newValue
            ViewState("XMLDocIndex") = _xmlDocIndex
        End Set
    End Property

    <Bindable(False), Category("K2")> _
    <DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <BrowsableAttribute(False)> _
    Public Property XMLDocuments() As ArrayList
        Get
            ' The ViewState key is "XMLDocument" (singular). Save code looks up entries by the
            ' integer XMLIndex or AttachedDocumentsXmlIndex of a control, so the positions in this
            ' list must match those indexes.
            _xmlDoc = ViewState("XMLDocument")
            If _xmlDoc Is Nothing Then
                _xmlDoc = New ArrayList()
            End If
            Return _xmlDoc
        End Get
        Set(ByVal newValue As ArrayList)
            _xmlDoc = newValue
            ViewState("XMLDocument") = _xmlDoc
        End Set
    End Property

    <Category("K2")> _
    <Bindable(False)> _
    <BrowsableAttribute(False)> _
    Public Property XMLSchemas() As ArrayList
        Get
            ' Unlike the other lists, this one is kept only in the field and not in ViewState. It
            ' does not survive from one request to the next.
            If _xmlSchema Is Nothing Then
                _xmlSchema = New ArrayList()
            End If
            Return _xmlSchema
        End Get
        Set(ByVal newValue As ArrayList)
            _xmlSchema = newValue
        End Set
    End Property

      <Category("K2")> _
        <Bindable(False)> _
        <DefaultValue(K2Enum.K2PageType.ClientPage)> _
         <DescriptionAttribute("This property defines the type of page the SmartForm will be. If the type is PlanPage be sure to update the PlanServer setting in the Web.config file with the K2.net Server name you want to use.")> _
        Public Property PageType() As K2Enum.K2PageType
        Get
            ' When ViewState holds nothing, the conversion yields the enum's zero value. LoadData
            ' uses this property to decide whether PlanServer is cleared or read from
            ' configuration.
            _pageType = ViewState("PageType")
            Return _pageType
        End Get
            Set(ByVal newValue As K2Enum.K2PageType)
                _pageType = newValue
                ViewState("PageType") = _pageType
            End Set
    End Property

    <Category("K2"), DefaultValue(True), Bindable(False)> _
    Public Property AuthenticationType() As K2Enum.K2AuthenticationType
        Get
            _authType = ViewState("AuthenticationType")
            Return _authType
        End Get
        Set(ByVal newValue As K2Enum.K2AuthenticationType)

            ' ShowLoginPage is set before the new type is stored, so its setter still sees the
            ' previous AuthenticationType. The ShowLoginPage getter then forces its own value for
            ' ConfigAuthentication and ExternalManagerAuthentication. IntegratedAuthentication
            ' leaves the stored flag unchanged.
            Select Case newValue
                Case K2Enum.K2AuthenticationType.ConfigAuthentication
                    Me.ShowLoginPage = False

                Case K2Enum.K2AuthenticationType.ExternalManagerAuthentication
                    Me.ShowLoginPage = True

            End Select

            _authType = newValue
            ViewState("AuthenticationType") = _authType

        End Set
    End Property

      <Category("K2")> _
    <Bindable(False)> _
      <DefaultValue("")> _
    <EditorAttribute(GetType(SourceCode.K2SmartForms.Design.K2SolutionTypeEditor), _
    GetType(System.Drawing.Design.UITypeEditor))> _
      Public Property Solution() As String
        Get
            ' Never returns Nothing: a missing value becomes "".
            _solution = ViewState("Solution")
            If _solution Is Nothing Then _solution = ""
            Return _solution
        End Get

        Set(ByVal newValue As String)
            _solution = newValue
            ViewState("Solution") = _solution
            ' Clearing cascades down the hierarchy. Setting Solution to "" clears Project, which
            ' clears Process, which clears Activity, so no stale lower-level selection is left
            ' behind.
            If newValue = "" Then
                Me.Project = ""
            End If
        End Set
    End Property

      <Category("K2")> _
      <DefaultValue("")> _
    <EditorAttribute(GetType(SourceCode.K2SmartForms.Design.K2ProjectTypeEditor), GetType(System.Drawing.Design.UITypeEditor)), Bindable(False)> Public Property Project() As String
        Get
            ' Can return Nothing, because there is no "" fallback here. LoadData and SaveData
            ' build the process path as Project & "\" & Process. With "Sales" and "Approval" that
            ' gives "Sales\Approval", and Nothing concatenates as an empty string.
            _project = ViewState("Project")
            Return _project
        End Get

        Set(ByVal newValue As String)
            _project = newValue
            ViewState("Project") = _project
            ' Clearing the project also clears Process, and that in turn clears Activity.
            If newValue = "" Then
                Me.Process = ""
            End If
        End Set
    End Property

    <Category("K2")> _
      <DefaultValue("")> _
        <Bindable(False)> _
    <EditorAttribute(GetType(SourceCode.K2SmartForms.Design.K2ProcessTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
      Public Property Process() As String
        Get
            _process = ViewState("Process")
            Return _process
        End Get

        Set(ByVal newValue As String)
            _process = newValue
            ViewState("Process") = _process
            ' Clearing the process also clears Activity.
            If newValue = "" Then
                Me.Activity = ""
            End If
        End Set
    End Property

      <DefaultValue("")> _
    <Bindable(False)> _
    <EditorAttribute(GetType(SourceCode.K2SmartForms.Design.K2ActivityTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <Category("K2")> _
      Public Property Activity() As String
        Get
            _activity = ViewState("Activity")
            Return _activity
        End Get

        Set(ByVal newValue As String)
            _activity = newValue
            ViewState("Activity") = _activity
        End Set
    End Property

      <Category("K2")> _
        <DefaultValue("")> _
      Private Property SerialNo() As String
        Get
            ' Holds the raw "sn" query value stored by GetQueryString. The part before the first
            ' comma is used as the server name for Open, while the full string is passed to
            ' OpenWorklistItem.
            _serialNo = ViewState("SerialNo")
            Return _serialNo
        End Get

        Set(ByVal newValue As String)
            _serialNo = newValue
            ViewState("SerialNo") = _serialNo
        End Set
    End Property

    Public Delegate Sub AfterLoadEventHandler(ByVal sender As System.Object, ByVal e As System.EventArgs)

    <DefaultValue(""), _
    Bindable(False), _
    Category("K2"), _
    BrowsableAttribute(False)> _
    Public Property PlanServer() As String

        Get
            ' Set by LoadData on each first request according to PageType. SaveData's PlanButton
            ' path uses it as the server name.
            _planserver = ViewState("PlanServer")
            Return _planserver
        End Get

        Set(ByVal Value As String)
            _planserver = Value
            ViewState("PlanServer") = _planserver
        End Set
    End Property

    <BrowsableAttribute(False), Bindable(False)> _
        <DefaultValue(GetType(Boolean), "True")> _
      <Category("K2")> _
      Public Property Allocate() As Boolean
        Get
            ' A missing ViewState value converts to False, but GetQueryString assigns this
            ' property on every request before it is read.
            _allocate = ViewState("Allocate")
            Return _allocate
        End Get
        Set(ByVal newValue As Boolean)
            _allocate = newValue
            ViewState("Allocate") = _allocate
        End Set
    End Property

    <DefaultValue(GetType(Boolean), "True"), Bindable(False), Category("K2")> _
    Public Property HandleLoadErrors() As Boolean
        Get
            ' The explicit Nothing check makes the default True. Without it, the conversion of
            ' Nothing to Boolean would yield False, and load errors would be thrown instead of
            ' written to the page.
            If ViewState("HandleLoadErrors") Is Nothing Then Return True
            _handleErrors = ViewState("HandleLoadErrors")
            Return _handleErrors
        End Get
        Set(ByVal newValue As Boolean)
            _handleErrors = newValue
            ViewState("HandleLoadErrors") = _handleErrors
        End Set
    End Property

      <Category("K2")> _
      <DefaultValue("")> _
    <Bindable(False)> _
        <BrowsableAttribute(False)> Public Property URL() As String
        Get
            _url = ViewState("URL")
            Return _url
        End Get

        Set(ByVal newValue As String)
            _url = newValue
            ViewState("URL") = _url
        End Set
    End Property

    <DefaultValue(""), Bindable(False)> _
    <Category("K2")> _
    Public Property LoginPageURL() As String
        Get

            ' A login page URL is kept only for IntegratedAuthentication and
            ' ExternalManagerAuthentication. Any other type reads as "". LoadData adds
            ' "?ParentPage=" and the encoded current URL to it when redirecting.
            Select Case AuthenticationType
                Case K2Enum.K2AuthenticationType.IntegratedAuthentication, K2Enum.K2AuthenticationType.ExternalManagerAuthentication

                    _loginPageUrl = ViewState("LoginPageURL")

                    If _loginPageUrl Is Nothing Then _loginPageUrl = ""
                    Return _loginPageUrl

                Case Else

                    Return ""
            End Select

        End Get

        Set(ByVal newValue As String)

            ' For other authentication types, the stored value is blanked instead of saved.
            Select Case AuthenticationType
                Case K2Enum.K2AuthenticationType.IntegratedAuthentication, K2Enum.K2AuthenticationType.ExternalManagerAuthentication

                    _loginPageUrl = newValue
                    ViewState("LoginPageURL") = _loginPageUrl
                Case Else

                    ViewState("LoginPageURL") = ""
            End Select

        End Set
    End Property

      <DefaultValue("")> _
      <Bindable(False)> _
      <Category("K2")> _
      Public Property ShowLoginPage() As Boolean
        Get
            ' The getter writes ViewState as a side effect. ConfigAuthentication always yields
            ' False and ExternalManagerAuthentication always yields True. Only
            ' IntegratedAuthentication uses the stored flag, and a missing flag converts to False.
            ' Any type outside these three falls through and returns the Boolean default, False.
            Select Case AuthenticationType
                Case K2Enum.K2AuthenticationType.ConfigAuthentication
                    ViewState("ShowLoginPage") = False
                    Return False

                Case K2Enum.K2AuthenticationType.ExternalManagerAuthentication
                    ViewState("ShowLoginPage") = True
                    Return True

                Case K2Enum.K2AuthenticationType.IntegratedAuthentication
                    _showLoginPage = ViewState("ShowLoginPage")
                    Return _showLoginPage
            End Select

        End Get
        Set(ByVal newValue As Boolean)

            ' The incoming value is honoured only under IntegratedAuthentication. For the two
            ' other listed types it is replaced by the fixed value that the getter also enforces.
            Select Case AuthenticationType
                Case K2Enum.K2AuthenticationType.ConfigAuthentication
                    _showLoginPage = False

                Case K2Enum.K2AuthenticationType.ExternalManagerAuthentication
                    _showLoginPage = True

                Case K2Enum.K2AuthenticationType.IntegratedAuthentication
                    _showLoginPage = newValue
            End Select
            ViewState("ShowLoginPage") = _showLoginPage

        End Set
    End Property

    Private Sub GetQueryString()

        Try

            ' Allocate becomes False only when the parameter, trimmed and upper-cased, equals
            ' "FALSE". So " false " gives False, while a missing parameter, "no" or "0" all give
            ' True. Any exception here also leaves Allocate True.
            If Request.QueryString("Allocate") Is Nothing Then
                Allocate = True
            ElseIf Request.QueryString("Allocate").Trim.ToUpper = "FALSE" Then
                Allocate = False
            Else
                Allocate = True
            End If
        Catch
            Allocate = True
        End Try

        ' Concatenating "" turns a missing "sn" parameter into an empty string, so LoadData can
        ' call Trim on SerialNo without a null check.
        Me.SerialNo = Request.QueryString("sn") & ""

    End Sub

    ''' <summary>
    ''' Runs only on the first request and returns True without work on postbacks. A False return
    ''' means an error message has already been written to the response, and OnLoad then empties the
    ''' form. The connection is cached in Session("K2Conn") and reused across pages.
    ''' Session("K2ConnectionString") is only read and cleared in this class.
    ''' </summary>
    Private Function LoadData() As Boolean
        Dim K2Proc As SourceCode.K2ROM.ProcessInstance
        Dim K2Act As SourceCode.K2ROM.ActivityInstanceDestination
        Dim K2Conn As SourceCode.K2ROM.Connection
        Dim ConfigReader As New System.Configuration.AppSettingsReader()
        Dim Connected As Boolean
        Dim ConnectString As String
        Dim WorklistItem As WorklistItem
        Dim SN As String

        If (IsPostBack = False) Then

            ' Chooses the server. ClientPage clears PlanServer so the serial-number path is used.
            ' PlanPage reads "PlanServer" from appSettings. This read happens outside the Try
            ' below, so a failure here is not turned into a written message.
            Select Case Me.PageType
                Case K2Enum.K2PageType.ClientPage
                    Me.PlanServer = ""
                Case K2Enum.K2PageType.PlanPage
                    Me.PlanServer = ConfigReader.GetValue("PlanServer", GetType(System.String))
            End Select
            If PlanServer Is Nothing Then PlanServer = ""

            Try

                ' Without a serial number, the page can only start a new process, which needs a
                ' plan server. A ClientPage opened without "sn" leaves Connected False and ends in
                ' the "can not be initialized" message.
                If Me.SerialNo.Trim = "" Then
                    If PlanServer.Trim = "" Then
                        Connected = False
                    Else
                        ConnectString = Session("K2ConnectionString")
                        K2Conn = Session("K2Conn")
                        Select Case AuthenticationType
                            ' Configuration authentication needs no login page. The connection
                            ' string comes from appSettings "K2ConnectionString", and the opened
                            ' connection is cached in Session for later requests and for SaveData.
                            Case K2Enum.K2AuthenticationType.ConfigAuthentication

                                If K2Conn Is Nothing Then
                                    ConnectString = ConfigReader.GetValue("K2ConnectionString", GetType(System.String))
                                    K2Conn = New SourceCode.K2ROM.Connection()
                                    K2Conn.Open(PlanServer, ConnectString)
                                    Session("K2Conn") = K2Conn
                                Else
                                    K2Conn = Session("K2Conn")
                                End If

                            ' With no cached connection and no connection string in Session, the
                            ' user is either sent to the login page or connected with the
                            ' one-argument Open overload, which passes no connection string.
                            Case K2Enum.K2AuthenticationType.IntegratedAuthentication

                                If K2Conn Is Nothing Then
                                    If ConnectString = "" Then
                                        If ShowLoginPage Then
                                            ' The current absolute URL is URL-encoded so that its
                                            ' own query string, including "sn", travels as a
                                            ' single ParentPage value.
                                            Dim redirectUrl As String = LoginPageURL & "?ParentPage=" & Server.UrlEncode(Page.Request.Url.AbsoluteUri)
                                            Page.Response.Redirect(redirectUrl)
                                        Else
                                            K2Conn = New SourceCode.K2ROM.Connection()
                                            K2Conn.Open(PlanServer)
                                            Session("K2Conn") = K2Conn
                                        End If
                                    Else
                                        K2Conn = New SourceCode.K2ROM.Connection()
                                        K2Conn.Open(PlanServer, ConnectString)
                                        Session("K2Conn") = K2Conn
                                    End If
                                Else
                                    K2Conn = Session("K2Conn")
                                End If

                            ' External-manager authentication always needs a connection string in
                            ' Session. Without one, the user is sent to the login page.
                            Case K2Enum.K2AuthenticationType.ExternalManagerAuthentication

                                If K2Conn Is Nothing Then
                                    If ConnectString = "" Then
                                        Dim redirectUrl As String = LoginPageURL & "?ParentPage=" & Server.UrlEncode(Page.Request.Url.AbsoluteUri)
                                        Page.Response.Redirect(redirectUrl)
                                    Else
                                        Connected = False
                                        ' The loop body runs at most once: success sets Connected
                                        ' to True, and a failure is re-thrown to the outer Catch.
                                        While Connected = False
                                            Try
                                                K2Conn = New SourceCode.K2ROM.Connection()
                                                K2Conn.Open(PlanServer, ConnectString)
                                                Session("K2Conn") = K2Conn
                                                Connected = True
                                            Catch ex As Exception
                                                Connected = False
                                                Throw
                                            End Try
                                        End While
                                    End If
                                Else
                                    K2Conn = Session("K2Conn")
                                End If
                        End Select

                        Connected = True
                    End If

                Else

                    ' Only the text before the first comma is used as the server name. For a
                    ' serial number "srv1,42_7", Open receives "srv1", while OpenWorklistItem
                    ' below receives the whole "srv1,42_7".
                    SN = Split(Me.SerialNo, ",")(0).Trim()

                    ConnectString = Session("K2ConnectionString")
                    K2Conn = Session("K2Conn")

                    Select Case AuthenticationType
                        Case K2Enum.K2AuthenticationType.ConfigAuthentication

                            If K2Conn Is Nothing Then
                                K2Conn = New SourceCode.K2ROM.Connection()
                                ConnectString = ConfigReader.GetValue("K2ConnectionString", GetType(System.String))
                                K2Conn.Open(SN, ConnectString)
                                Session("K2Conn") = K2Conn
                            Else
                                K2Conn = Session("K2Conn")
                            End If
                        Case K2Enum.K2AuthenticationType.IntegratedAuthentication

                            If K2Conn Is Nothing Then
                                If ConnectString = "" Then
                                    If ShowLoginPage Then
                                        Dim redirectUrl As String = LoginPageURL & "?ParentPage=" & Server.UrlEncode(Page.Request.Url.AbsoluteUri)
                                        Page.Response.Redirect(redirectUrl)
                                    Else
                                        K2Conn = New SourceCode.K2ROM.Connection()
                                        K2Conn.Open(SN)
                                        Session("K2Conn") = K2Conn
                                    End If
                                Else
                                    K2Conn = New SourceCode.K2ROM.Connection()
                                    K2Conn.Open(SN, ConnectString)
                                    Session("K2Conn") = K2Conn
                                End If
                            Else
                                K2Conn = Session("K2Conn")
                            End If
                        Case K2Enum.K2AuthenticationType.ExternalManagerAuthentication

                            If K2Conn Is Nothing Then
                                ' Session("K2ConnectionString") is read again here, with the same
                                ' value already read above.
                                ConnectString = Session("K2ConnectionString")
                                If ConnectString = "" Then
                                    Dim redirectUrl As String = LoginPageURL & "?ParentPage=" & Server.UrlEncode(Page.Request.Url.AbsoluteUri)
                                    Page.Response.Redirect(redirectUrl)
                                Else
                                    Connected = False
                                    K2Conn = New SourceCode.K2ROM.Connection()
                                    K2Conn.Open(SN, ConnectString)
                                    Session("K2Conn") = K2Conn
                                    Connected = True
                                End If
                            Else
                                K2Conn = Session("K2Conn")
                            End If
                    End Select

                    Connected = True

                End If
            Catch ex As Exception
                Connected = False
                ' Dropping the cached connection and connection string makes the next request
                ' build a new connection, or redirect to the login page, instead of reusing a
                ' failed one.
                Session("K2Conn") = Nothing
                Session("K2ConnectionString") = ""
                ' With HandleLoadErrors on, the raw message is written and False is returned, so
                ' OnLoad clears the form. Otherwise the error is wrapped, with the original kept
                ' as the inner exception.
                If Me.HandleLoadErrors Then
                    Page.Response.Write(ex.Message)
                    Return False
                Else
                    Throw New Exception(ex.Message, ex)
                End If
            End Try

            If Connected = True Then

                ' A worklist item is opened only when there is no plan server, that is, on the
                ' serial-number path. The platform string is "ASP", and the Allocate flag from the
                ' query string is passed as well.
                If PlanServer.Trim = "" Then

                    Try
                        WorklistItem = K2Conn.OpenWorklistItem(SerialNo, "ASP", Me.Allocate)
                    Catch ex As Exception
                        WorklistItem = Nothing
                        If PlanServer.Trim = "" Then
                            If Me.HandleLoadErrors Then
                                Page.Response.Write(ex.Message & "<br>")
                                Return False
                            Else
                                Throw New Exception(ex.Message, ex)
                            End If
                        End If
                    End Try

                Else
                    ' On a plan page there is no existing item, so control falls to the creation
                    ' of a new process instance below.
                    WorklistItem = Nothing
                End If

                ' A new instance is created from "Project\Process" only to give the controls
                ' something to bind to. SaveData's PlanButton path creates and starts a separate
                ' instance of its own.
                If WorklistItem Is Nothing Then

                    Try
                        K2Proc = K2Conn.CreateProcessInstance(Project & "\" & Process)
                        ' The order of the two Add calls matters: process first, activity second,
                        ' both with and without a worklist item, because _data is passed as-is to
                        ' every control's Bind.
                        _data.Add(K2Proc)
                        K2Act = Nothing
                        _data.Add(K2Act)
                    Catch ex As Exception
                        If Me.HandleLoadErrors Then
                            Page.Response.Write(ex.Message & "<br>")
                            Return False
                        Else
                            Throw New Exception(ex.Message, ex)
                        End If
                    End Try
                Else
                    ' An existing worklist item provides both the process instance and the
                    ' activity destination, so controls can show both process-level and
                    ' activity-level fields.
                    K2Proc = WorklistItem.ProcessInstance
                    _data.Add(K2Proc)
                    K2Act = WorklistItem.ActivityInstanceDestination
                    _data.Add(K2Act)
                End If

            Else
                ' Two Nothing entries keep _data's shape the same, process then activity, even
                ' when no connection was made.
                K2Proc = Nothing
                _data.Add(K2Proc)
                K2Act = Nothing
                _data.Add(K2Act)
                If Me.HandleLoadErrors Then
                    Page.Response.Write("Page can not be initialized. The item either does not exist or it has already been completed<br>")
                    Return False
                Else
                    Throw New Exception("Page can not be initialized. The item either does not exist or it has already been completed<br>")
                End If
            End If

        End If

        Return True

    End Function

    ''' <summary>
    ''' Depth-first walk over the control tree, starting at the server form. Button-type names are
    ''' matched after upper-casing, so "K2Button" matches "K2BUTTON". Those buttons are enabled only
    ''' when Allocate is True, so a "?Allocate=false" link gives a read-only view. Bind and the
    ''' recursion are late-bound calls in their own empty Catch blocks, so a control without Bind or
    ''' without children is skipped without stopping its siblings.
    ''' </summary>
    Private Function LoadControlData(ByVal Item As Object) As Boolean
        Dim Ctrl As Object
        Dim CtrlType As String
        Try
            For Each Ctrl In Item.Controls
                CtrlType = Ctrl.GetType().Name.ToUpper()
                If CtrlType = "K2BUTTON" OrElse CtrlType = "K2IMAGEBUTTON" OrElse CtrlType = "K2GOTOBUTTON" OrElse CtrlType = "K2REDIRECTBUTTON" Then
                    Ctrl.Enabled = Allocate
                End If

                Try
                    Ctrl.Bind(_data)
                Catch
                End Try

                Try
                    LoadControlData(Ctrl)
                Catch
                End Try
            Next
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Mirrors LoadControlData in reverse: each control's DataField, written as "TYPE:Column",
    ''' routes GetData's value to the matching K2ROM field. "ProcData:Amount" writes
    ''' DataFields("Amount") on the process, and "ActXml:Doc" writes XmlFields("Doc") on the
    ''' activity, taking its text from XMLDocuments at the control's XMLIndex. A field without a
    ''' colon fails on Split(...)(1), and the empty Catch skips that control. Buttons are skipped
    ''' here; SaveData handles the clicked one through SaveButtonData.
    ''' </summary>
    Private Function SaveControlData(ByVal Item As Object, ByRef K2Proc As SourceCode.K2ROM.ProcessInstance, ByRef K2Act As SourceCode.K2ROM.ActivityInstanceDestination) As Boolean
        Dim Ctrl As Object
        Dim CtrlType As String
        Dim Value As String
        Dim Field As String
        Dim TypeOfData As String
        Dim ColumnData As String
        Dim AttachedIndex As Integer
        For Each Ctrl In Item.Controls
            Try
                CtrlType = Ctrl.GetType().Name.ToUpper()
                ' Attachment controls use AttachedDocuments instead of DataField and support only
                ' the two XML targets. Their XML comes from XMLDocuments at
                ' AttachedDocumentsXmlIndex.
                If CtrlType = "K2DOCATTACHMENT" Then
                    Dim cc As K2DocAttachment
                    Try
                        cc = Ctrl
                        Field = cc.AttachedDocuments
                        TypeOfData = Field.Split(":")(0).Trim
                        ColumnData = Field.Split(":")(1).Trim
                        Select Case TypeOfData.ToUpper
                            Case "PROCXML"
                                If Not K2Proc Is Nothing Then
                                    K2Proc.XmlFields.Item(ColumnData).Value = CType(Me.XMLDocuments.Item(cc.AttachedDocumentsXmlIndex), String)
                                End If
                            Case "ACTXML"
                                If Not K2Act Is Nothing Then
                                    K2Act.XmlFields.Item(ColumnData).Value = CType(Me.XMLDocuments.Item(cc.AttachedDocumentsXmlIndex), String)
                                End If
                        End Select
                    Catch ex As Exception
                    End Try
                ElseIf CtrlType <> "K2BUTTON" AndAlso CtrlType <> "K2IMAGEBUTTON" AndAlso CtrlType <> "K2REDIRECTBUTTON" AndAlso CtrlType <> "K2GOTOBUTTON" Then
                    Try
                        Value = CType(Ctrl.GetData(), String)
                        Field = Ctrl.DataField
                        TypeOfData = Field.Split(":")(0).Trim
                        ColumnData = Field.Split(":")(1).Trim
                        Select Case TypeOfData.ToUpper
                            Case "PROCDATA"

                                If Not K2Proc Is Nothing Then
                                    ' "__K2Error__" is the value GetData returns for invalid
                                    ' input. It is counted instead of written, and any count above
                                    ' zero stops SaveData before the workflow action.
                                    If Value = "__K2Error__" Then
                                        _notValid = _notValid + 1
                                    Else
                                        K2Proc.DataFields.Item(ColumnData).Value = Value
                                    End If
                                End If
                            Case "ACTDATA"
                                If Not K2Act Is Nothing Then
                                    If Value = "__K2Error__" Then
                                        _notValid = _notValid + 1
                                    Else
                                        K2Act.DataFields.Item(ColumnData).Value = Value
                                    End If
                                End If
                            Case "PROCXML"
                                If Not K2Proc Is Nothing Then
                                    If Value = "__K2Error__" Then
                                        _notValid = _notValid + 1
                                    Else
                                        K2Proc.XmlFields.Item(ColumnData).Value = CType(Me.XMLDocuments.Item(Ctrl.XMLIndex), String)
                                    End If
                                End If
                            Case "ACTXML"
                                If Not K2Act Is Nothing Then
                                    If Value = "__K2Error__" Then
                                        _notValid = _notValid + 1
                                    Else
                                        K2Act.XmlFields.Item(ColumnData).Value = CType(Me.XMLDocuments.Item(Ctrl.XMLIndex), String)
                                    End If
                                End If
                            ' "PROC" supports only the folio. Any other column, such as
                            ' "Proc:Priority", is counted as invalid, which also blocks the save.
                            Case "PROC"
                                Select Case ColumnData.ToUpper
                                    Case "FOLIO"
                                        If Not K2Proc Is Nothing Then
                                            If Value = "__K2Error__" Then
                                                _notValid = _notValid + 1
                                            Else
                                                K2Proc.Folio = Value
                                            End If
                                        End If
                                    Case Else
                                        _notValid = _notValid + 1
                                End Select
                        End Select
                    Catch ex As Exception
                    End Try
                End If
            Catch
            End Try

            Try
                ' The recursion sits in its own Try, so the children of every control are visited,
                ' even when the control's own value could not be read.
                SaveControlData(Ctrl, K2Proc, K2Act)
            Catch
            End Try
        Next
    End Function

    ''' <summary>
    ''' Recursively disables every control. Hyperlinks also lose their NavigateURL, because a
    ''' disabled link's target would still be in the markup. TreeViews are hidden as well. Type
    ''' names are compared exactly, by short name, so a subclass with another name is only disabled.
    ''' A control without Enabled throws into the empty Catch, and its children are still visited.
    ''' </summary>
    Private Function LockControl(ByVal Item As Object) As Boolean
        Dim Ctrl As Object
        Dim CtrlType As String
        For Each Ctrl In Item.Controls
            Try
                CtrlType = Ctrl.GetType().Name
                If CtrlType = "HyperLink" Then
                    Ctrl.Enabled = False
                    Ctrl.NavigateURL = ""
                ElseIf CtrlType = "TreeView" Then
                    Ctrl.Enabled = False
                    Ctrl.Visible = False
                Else
                    Ctrl.Enabled = False
                End If
            Catch
            End Try

            Try
                If Ctrl.HasControls Then
                    LockControl(Ctrl)
                End If
            Catch
            End Try

        Next
    End Function

    ''' <summary>
    ''' Applies LockControl only to the server form, the same scope that loading and saving use.
    ''' </summary>
    Private Sub LockAllControls()
        Dim item As Object
        For Each item In Me.Controls
            If (item.GetType().ToString() = "System.Web.UI.HtmlControls.HtmlForm") Then
                LockControl(item)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs the action given by SaveType, using TriggerControl late-bound for AfterClickAction,
    ''' GetData, DataField and the name of the dropdown or text box. No connection is opened here
    ''' for integrated or external-manager authentication, so LoadData must already have cached one
    ''' in Session. Every exception ends in the final Catch, which writes the message and returns
    ''' False. True is returned even when validation blocked the action.
    ''' </summary>
    Public Function SaveData(ByVal SaveType As K2Enum.K2SaveType, ByVal TriggerControl As Object) As Boolean
        Dim K2Proc As SourceCode.K2ROM.ProcessInstance
        Dim K2Act As SourceCode.K2ROM.ActivityInstanceDestination
        Dim K2Conn As New SourceCode.K2ROM.Connection()
        Dim ConfigReader As New System.Configuration.AppSettingsReader()
        Dim WasPageSaved As Boolean
        Dim K2Wrk As SourceCode.K2ROM.WorklistItem
        ' This local shadows the Allocate property, so the assignments below affect only this call
        ' and never the ViewState value.
        Dim Allocate As Boolean
        Dim SN As String
        Dim CurrentUser As System.Security.Principal.IIdentity
        Dim Item As Object
        Dim ConnectString As String

        Try
            CurrentUser = System.Threading.Thread.CurrentPrincipal.Identity

            Select Case SaveType
                Case K2Enum.K2SaveType.PlanButton
                    ' A Nothing trigger skips all work, and the function still returns True.
                    If Not TriggerControl Is Nothing Then
                        SN = PlanServer
                        Try
                            Select Case AuthenticationType
                                Case K2Enum.K2AuthenticationType.ConfigAuthentication
                                    K2Conn = Session("K2Conn")
                                    If K2Conn Is Nothing Then
                                        ConnectString = ConfigReader.GetValue("K2ConnectionString", GetType(System.String))
                                        K2Conn = New SourceCode.K2ROM.Connection()
                                        K2Conn.Open(SN, ConnectString)
                                        Session("K2Conn") = K2Conn
                                        Allocate = True
                                    Else
                                        Session("K2Conn") = K2Conn
                                        Allocate = True
                                    End If

                                Case K2Enum.K2AuthenticationType.IntegratedAuthentication
                                    K2Conn = Session("K2Conn")
                                    If K2Conn Is Nothing Then
                                        Allocate = False
                                        Throw New Exception("Connection to the K2.net server " & SN & " is invalid.")
                                    Else
                                        Session("K2Conn") = K2Conn
                                        Allocate = True
                                    End If

                                Case K2Enum.K2AuthenticationType.ExternalManagerAuthentication
                                    K2Conn = Session("K2Conn")
                                    If K2Conn Is Nothing Then
                                        Allocate = False
                                        Throw New Exception("Connection to the K2.net server " & SN & " is invalid.")
                                    Else
                                        Session("K2Conn") = K2Conn
                                        Allocate = True
                                    End If

                            End Select
                        Catch ex As Exception

                            ' The message is raised again with the same text, and the outer Catch
                            ' writes it to the response.
                            Throw New Exception(ex.Message)

                        End Try

                        If Allocate = True Then

                            Try
                                ' Each plan-button click creates and fills a fresh process
                                ' instance. It does not reuse the one created in LoadData.
                                K2Proc = K2Conn.CreateProcessInstance(Project & "\" & Process)
                            Catch ex As Exception

                                Throw New Exception(ex.Message)

                            End Try


                            ' K2Act stays Nothing on this path, so ActData and ActXml fields are
                            ' ignored when starting a new process.
                            For Each Item In Me.Controls
                                If (Item.GetType().ToString() = "System.Web.UI.HtmlControls.HtmlForm") Then
                                    SaveControlData(Item, K2Proc, K2Act)
                                End If
                            Next

                            ' The button's own DataField is applied after all form controls. If
                            ' both write "ProcData:Status", the button's value wins.
                            SaveButtonData(TriggerControl, K2Proc, K2Act)
                            ' When any value was invalid, the instance is never started and
                            ' nothing is locked, so the user can correct the form and click again.
                            If _notValid = 0 Then
                                K2Conn.StartProcessInstance(K2Proc)
                                If TriggerControl.AfterClickAction = K2Enum.K2ButtonAfterClickAction.DisablePage Then
                                    LockAllControls()
                                End If
                            End If

                        End If

                    End If

                Case K2Enum.K2SaveType.UpdateButton, K2Enum.K2SaveType.FinishButton, K2Enum.K2SaveType.GotoButton
                    SN = Split(Me.SerialNo, ",")(0).Trim()
                    If Not TriggerControl Is Nothing Then
                        Try

                            K2Conn = Session("K2Conn")
                            Select Case AuthenticationType
                                Case K2Enum.K2AuthenticationType.ConfigAuthentication
                                    If K2Conn Is Nothing Then
                                        ConnectString = ConfigReader.GetValue("K2ConnectionString", GetType(System.String))
                                        K2Conn = New SourceCode.K2ROM.Connection()
                                        K2Conn.Open(SN, ConnectString)
                                        Session("K2Conn") = K2Conn
                                        WasPageSaved = True
                                    Else
                                        Session("K2Conn") = K2Conn
                                        WasPageSaved = True
                                    End If
                                Case K2Enum.K2AuthenticationType.IntegratedAuthentication
                                    If K2Conn Is Nothing Then
                                        WasPageSaved = False
                                        Throw New Exception("Connection to the K2.net server " & SN & " is invalid.")
                                    Else
                                        Session("K2Conn") = K2Conn
                                        WasPageSaved = True
                                    End If

                                Case K2Enum.K2AuthenticationType.ExternalManagerAuthentication
                                    If K2Conn Is Nothing Then
                                        WasPageSaved = False
                                        Throw New Exception("Connection to the K2.net server " & SN & " is invalid.")
                                    Else
                                        Session("K2Conn") = K2Conn
                                        WasPageSaved = True
                                    End If
                            End Select

                        Catch ex As Exception

                            WasPageSaved = False
                            Throw New Exception(ex.Message)

                        End Try

                        ' GetQueryString stores at least an empty string each request, so this
                        ' check passes whenever it is reached.
                        If Not (Me.SerialNo Is Nothing) Then
                            WasPageSaved = True
                        Else
                            WasPageSaved = False
                        End If

                        If WasPageSaved = True Then

                            ' The whole serial number, including the server prefix, identifies the
                            ' item. This overload passes no Allocate flag.
                            K2Wrk = K2Conn.OpenWorklistItem(Me.SerialNo, "ASP")
                            K2Proc = K2Wrk.ProcessInstance
                            K2Act = K2Wrk.ActivityInstanceDestination

                            For Each Item In Me.Controls
                                If (Item.GetType().ToString() = "System.Web.UI.HtmlControls.HtmlForm") Then
                                    SaveControlData(Item, K2Proc, K2Act)
                                End If
                            Next

                            SaveButtonData(TriggerControl, K2Proc, K2Act)

                            ' On invalid input, the trigger button is re-enabled so the user can
                            ' fix the fields and submit again.
                            If _notValid = 0 Then
                                Select Case SaveType
                                    Case K2Enum.K2SaveType.FinishButton
                                        K2Wrk.Finish()
                                        If TriggerControl.AfterClickAction = K2Enum.K2ButtonAfterClickAction.DisablePage Then
                                            LockAllControls()
                                        End If

                                    Case K2Enum.K2SaveType.UpdateButton
                                        ' Update saves the values but leaves the item open. The
                                        ' button is re-enabled for further updates, and the page
                                        ' is never locked on this path.
                                        K2Wrk.Update()
                                        TriggerControl.Enabled = True

                                    Case K2Enum.K2SaveType.GotoButton

                                        Dim DD As Object
                                        ' FindControl on the page searches only the page's own
                                        ' naming container, so the dropdown's ID must be reachable
                                        ' from there.
                                        DD = Me.FindControl(TriggerControl.GotoDropDownName)
                                        If DD Is Nothing Then

                                            Throw New Exception("Could not find the control " & TriggerControl.GotoDropDownName & ".")

                                        Else

                                            Dim actName As String
                                            actName = CType(DD.SelectedItem.Text, String)
                                            If Trim(actName).Length > 0 Then
                                                ' Update runs before GotoActivity, so the form's
                                                ' values are saved before the item moves to the
                                                ' chosen activity.
                                                K2Wrk.Update()
                                                K2Wrk.GotoActivity(actName, False)
                                            Else
                                                Throw New Exception("Invalid goto activity name.")
                                            End If

                                        End If

                                        If TriggerControl.AfterClickAction = K2Enum.K2ButtonAfterClickAction.DisablePage Then
                                            LockAllControls()
                                        End If

                                End Select
                            Else
                                TriggerControl.Enabled = True
                            End If
                        End If


                    End If

                ' Redirect writes no form data. It only hands the item to the user name typed into
                ' the named text box.
                Case K2Enum.K2SaveType.RedirectButton
                    SN = Split(Me.SerialNo, ",")(0).Trim()
                    If Not TriggerControl Is Nothing Then
                        Try

                            K2Conn = Session("K2Conn")
                            Select Case AuthenticationType
                                Case K2Enum.K2AuthenticationType.ConfigAuthentication
                                    If K2Conn Is Nothing Then
                                        ConnectString = ConfigReader.GetValue("K2ConnectionString", GetType(System.String))
                                        K2Conn = New SourceCode.K2ROM.Connection()
                                        K2Conn.Open(SN, ConnectString)
                                        Session("K2Conn") = K2Conn
                                        WasPageSaved = True
                                    Else
                                        Session("K2Conn") = K2Conn
                                        WasPageSaved = True
                                    End If
                                Case K2Enum.K2AuthenticationType.IntegratedAuthentication
                                    If K2Conn Is Nothing Then
                                        WasPageSaved = False
                                        Throw New Exception("Connection to the K2.net server " & SN & " is invalid.")
                                    Else
                                        Session("K2Conn") = K2Conn
                                        WasPageSaved = True
                                    End If

                                Case K2Enum.K2AuthenticationType.ExternalManagerAuthentication
                                    If K2Conn Is Nothing Then
                                        WasPageSaved = False
                                        Throw New Exception("Connection to the K2.net server " & SN & " is invalid.")
                                    Else
                                        Session("K2Conn") = K2Conn
                                        WasPageSaved = True
                                    End If
                            End Select

                        Catch ex As Exception

                            WasPageSaved = False
                            Throw New Exception(ex.Message)

                        End Try

                        If Not (Me.SerialNo Is Nothing) Then
                            WasPageSaved = True
                        Else
                            WasPageSaved = False
                        End If

                        If WasPageSaved = True Then


                            K2Wrk = K2Conn.OpenWorklistItem(Me.SerialNo, "ASP")

                            Dim DD As Object
                            DD = Me.FindControl(TriggerControl.RedirectTextBoxName)
                            If DD Is Nothing Then

                                Throw New Exception("Could not find the control " & TriggerControl.RedirectTextBoxName & ".")

                            Else

                                Dim actName As String
                                actName = CType(DD.Text, String)
                                If Trim(actName).Length > 0 Then
                                    K2Wrk.Redirect(actName)
                                    If TriggerControl.AfterClickAction = K2Enum.K2ButtonAfterClickAction.DisablePage Then
                                        LockAllControls()
                                    End If
                                Else
                                    Throw New Exception("Invalid redirect username.")
                                End If

                            End If
                        Else
                            ' Reached only if WasPageSaved is False, which, given the check above,
                            ' does not happen after a successful connection.
                            TriggerControl.Enabled = True
                        End If
                    End If
            End Select

            Return True
        Catch ex As Exception
            ' HTML-encoding makes characters such as "<" in the message display literally, unlike
            ' the raw messages written by LoadData.
            Page.Response.Write(Server.HtmlEncode(ex.Message) & "<br>")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Applies the clicked button's own DataField with the same "TYPE:Column" rules and
    ''' "__K2Error__" counting as SaveControlData. A button with no DataField, or one without a
    ''' colon, throws into the empty Catch and writes nothing. The ByRef instances are only changed
    ''' through their fields, never replaced.
    ''' </summary>
    Private Sub SaveButtonData(ByVal ThisButton As Object, ByRef K2Process As SourceCode.K2ROM.ProcessInstance, ByRef K2Activity As SourceCode.K2ROM.ActivityInstanceDestination)
        Dim Value As String
        Dim Field As String
        Dim ColumnData As String
        Dim TypeOfData As String

        Try
            Value = CType(ThisButton.GetData(), String)
            Field = ThisButton.DataField
            TypeOfData = Field.Split(":")(0).Trim
            ColumnData = Field.Split(":")(1).Trim
            Select Case TypeOfData.ToUpper
                Case "PROCDATA"

                    If Not K2Process Is Nothing Then
                        If Value = "__K2Error__" Then
                            _notValid = _notValid + 1
                        Else
                            K2Process.DataFields.Item(ColumnData).Value = Value
                        End If
                    End If
                Case "ACTDATA"
                    If Not K2Activity Is Nothing Then
                        If Value = "__K2Error__" Then
                            _notValid = _notValid + 1
                        Else
                            K2Activity.DataFields.Item(ColumnData).Value = Value
                        End If
                    End If
                Case "PROCXML"
                    If Not K2Process Is Nothing Then
                        If Value = "__K2Error__" Then
                            _notValid = _notValid + 1
                        Else
                            ' The button's XMLIndex selects which entry of XMLDocuments becomes
                            ' the XML field's text. An index outside the list throws, and nothing
                            ' is written.
                            K2Process.XmlFields.Item(ColumnData).Value = CType(Me.XMLDocuments.Item(ThisButton.XMLIndex), String)
                        End If
                    End If
                Case "ACTXML"
                    If Not K2Activity Is Nothing Then
                        If Value = "__K2Error__" Then
                            _notValid = _notValid + 1
                        Else
                            K2Activity.XmlFields.Item(ColumnData).Value = CType(Me.XMLDocuments.Item(ThisButton.XMLIndex), String)
                        End If
                    End If
                Case "PROC"
                    Select Case ColumnData.ToUpper
                        Case "FOLIO"
                            If Not K2Process Is Nothing Then
                                If Value = "__K2Error__" Then
                                    _notValid = _notValid + 1
                                Else
                                    K2Process.Folio = Value
                                End If
                            End If
                        ' Any PROC column other than FOLIO counts as invalid, which blocks the
                        ' workflow action in SaveData.
                        Case Else
                            _notValid = _notValid + 1
                    End Select
            End Select

        Catch
        End Try


    End Sub
End Class
