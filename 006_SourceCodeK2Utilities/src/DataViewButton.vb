' Defines a small button that sits next to a TextBox or ComboBox and fills it with a K2 field
' picked from a DataBrowser dialog. The host sets K2Object to an Activity or a Process and sets
' LinkedControl before the first click, otherwise the click handler throws. The Show… properties
' only hold flags; each click copies them onto a fresh DataBrowser, shows it modally, and either
' splices the chosen field's label into the control or replaces the control's text with it.
' GetReturnDataField and GetDesignFieldReturnDF let the host read back the last chosen field
' afterwards.
Imports System.ComponentModel
Imports SourceCode.K2Utilities.TemplateFunctions

Public Class DataViewButton

    ''' <summary>
    ''' Declared WithEvents, so the control's events can be handled here. The typed
    ''' m_TextBox/m_ComboBox references hold the same object for TextBox- or ComboBox-specific
    ''' members such as SelectionStart.
    ''' </summary>
    Private WithEvents m_LinkedControl As Control

    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        ' MyClass.New runs this class's parameterless constructor, so size, font and designer
        ' setup happen before the component is registered with the container.
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)
    End Sub

    ''' <summary>
    ''' Creates a new DataViewButton Object.
    ''' The <see cref="LinkedControl">LinkedControl</see> and the <see cref="K2Object" />
    ''' must be set. The <see cref="LinkedControl">LinkedControl</see> only supports
    ''' System.Windows.Forms.TextBox and System.Windows.Forms.ComboBox.
    ''' </summary>
    ''' <remarks>
    ''' When the button is clicked it opens the DataBrowser. It uses the K2Object to get
    ''' the information needed for populating the DataBrowser. The FullyQualifiedName from
    ''' the selected DataField is applied to the Text property of
    ''' <see cref="LinkedControl">LinkedControl</see>.
    ''' </remarks>
    Public Sub New()
        MyBase.New()

        'This call is required by the Designer.
        InitializeComponent()

        ' Any failure while setting the default size or font is swallowed, so the button is still
        ' created with whatever InitializeComponent produced.
        Try
            Me.Size = New Size(24, 21)
            Font = New Font("Tahoma", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Each of these designer-visible properties only stores a value; nothing reaches the
    ''' DataBrowser until the click handler copies it across. The DefaultValue attributes match the
    ''' field initializers below.
    ''' </summary>
    <Category("K2DataBrowser"), Description("Display Folio"), _
    DefaultValue(True)> Public Property ShowFolio() As Boolean
        Get
            Return m_ShowFolio
        End Get
        Set(ByVal Value As Boolean)
            m_ShowFolio = Value
        End Set
    End Property
    <Category("K2DataBrowser"), Description("Display StringTable"), _
    DefaultValue(True)> Public Property ShowStringTable() As Boolean
        Get
            Return m_ShowStringTable
        End Get
        Set(ByVal Value As Boolean)
            m_ShowStringTable = Value
        End Set
    End Property
    <Category("K2DataBrowser"), Description("Display ProcessFields"), _
    DefaultValue(True)> Public Property ShowProcessFields() As Boolean
        Get
            Return m_ShowProcessFields
        End Get
        Set(ByVal Value As Boolean)
            m_ShowProcessFields = Value
        End Set
    End Property
    <Category("K2DataBrowser"), Description("Display ProcessDataFields"), _
    DefaultValue(True)> Public Property ShowProcessDataFields() As Boolean
        Get
            Return m_ShowProcessDataFields
        End Get
        Set(ByVal Value As Boolean)
            m_ShowProcessDataFields = Value
        End Set
    End Property
    <Category("K2DataBrowser"), Description("Display ProcessXMLFields"), _
    DefaultValue(True)> Public Property ShowProcessXMLFields() As Boolean
        Get
            Return m_ShowProcessXMLFields
        End Get
        Set(ByVal Value As Boolean)
            m_ShowProcessXMLFields = Value
        End Set
    End Property
    <Category("K2DataBrowser"), Description("Display ProcessXMLFieldNamesOnly"), _
   DefaultValue(False)> Public Property ShowProcessXMLFieldNamesOnly() As Boolean
        Get
            Return m_ShowProcessXMLFieldNamesOnly
        End Get
        Set(ByVal Value As Boolean)
            m_ShowProcessXMLFieldNamesOnly = Value
        End Set
    End Property
    <Category("K2DataBrowser"), Description("Display ActivityFields"), _
    DefaultValue(True)> Public Property ShowActivityFields() As Boolean
        Get
            Return m_ShowActivityFields
        End Get
        Set(ByVal Value As Boolean)
            m_ShowActivityFields = Value
        End Set
    End Property
    <Category("K2DataBrowser"), Description("Display ActivityDataFields"), _
    DefaultValue(True)> Public Property ShowActivityDataFields() As Boolean
        Get
            Return m_ShowActivityDataFields
        End Get
        Set(ByVal Value As Boolean)
            m_ShowActivityDataFields = Value
        End Set
    End Property
    <Category("K2DataBrowser"), Description("Display ClientEventURL"), _
    DefaultValue(False)> Public Property ShowClientEventURL() As Boolean
        Get
            Return m_ShowClientEventURL
        End Get
        Set(ByVal Value As Boolean)
            m_ShowClientEventURL = Value
        End Set
    End Property
    <Category("K2DataBrowser"), Description("Display Text for the ClientEventURL"), _
    DefaultValue("")> Public Property ClientEventURLText() As String
        Get
            Return m_ClientEventURLString
        End Get
        Set(ByVal Value As String)
            m_ClientEventURLString = Value
        End Set
    End Property
    <Category("K2DataBrowser"), Description("Display ActivityXMLFields"), _
    DefaultValue(True)> Public Property ShowActivityXMLFields() As Boolean
        Get
            Return m_ShowActivityXMLFields
        End Get
        Set(ByVal Value As Boolean)
            m_ShowActivityXMLFields = Value
        End Set
    End Property
    <Category("K2DataBrowser"), Description("Display ActivityXMLFieldNamesOnly"), _
   DefaultValue(False)> Public Property ShowActivityXMLFieldNamesOnly() As Boolean
        Get
            Return m_ShowActivityXMLFieldNamesOnly
        End Get
        Set(ByVal Value As Boolean)
            m_ShowActivityXMLFieldNamesOnly = Value
        End Set
    End Property
    <Category("K2DataBrowser"), Description("Display ShowXMLFieldsAttributes"), _
    DefaultValue(False)> Public Property ShowXMLFieldsAttributes() As Boolean
        Get
            Return m_ShowXMLFieldsAttributes
        End Get
        Set(ByVal Value As Boolean)
            m_ShowXMLFieldsAttributes = Value
        End Set
    End Property
    <Category("K2DataBrowser"), Description("Display Originator"), _
   DefaultValue(True)> Public Property ShowOriginator() As Boolean
        Get
            Return m_ShowOriginator
        End Get
        Set(ByVal Value As Boolean)
            m_ShowOriginator = Value
        End Set
    End Property
    <Category("K2DataBrowser"), Description("Open data browser at this node"), _
   DefaultValue("")> Public Property PreviousSelection() As String
        Get
            Return m_PreviousSelection
        End Get
        Set(ByVal Value As String)
            m_PreviousSelection = Value
        End Set
    End Property

    <Category("K2DataBrowser"), Description("Can Linked Control contain multiple K2 Fields"), _
    DefaultValue(True)> Public Property MultipleField() As Boolean
        Get
            Return m_MultipleField
        End Get
        Set(ByVal Value As Boolean)
            m_MultipleField = Value
        End Set
    End Property

    ''' <summary>
    ''' These initializers must stay in step with the DefaultValue attributes above; otherwise the
    ''' designer would treat default values as changes, or miss real ones.
    ''' </summary>
    Private m_ShowFolio As Boolean = True
    Private m_ShowStringTable As Boolean = True
    Private m_ShowProcessFields As Boolean = True
    Private m_ShowProcessDataFields As Boolean = True
    Private m_ShowProcessXMLFields As Boolean = True
    Private m_ShowProcessXMLFieldNamesOnly As Boolean = False
    Private m_ShowActivityFields As Boolean = True
    Private m_ShowActivityDataFields As Boolean = True
    Private m_ShowActivityXMLFields As Boolean = True
    Private m_ShowActivityXMLFieldNamesOnly As Boolean = False
    Private m_ShowXMLFieldsAttributes As Boolean = False
    Private m_ShowClientEventURL As Boolean = False
    Private m_ClientEventURLString As String = ""
    Private m_PreviousSelection As String = ""
    Private m_MultipleField As Boolean = True

    Private m_ShowOriginator As Boolean = True

    ''' <summary>
    ''' Only the reference matching the type passed to LinkedControl is assigned. The other keeps
    ''' whatever it held before.
    ''' </summary>
    Private m_TextBox As TextBox
    Private m_ComboBox As ComboBox

    ''' <summary>
    ''' At most one of these is set per K2Object assignment, but neither is cleared. Where both are
    ''' set, every method here checks oActivity first and uses its Process.
    ''' </summary>
    Private oActivity As K2Studio.Activity
    Private oProcess As K2Studio.Process

    ''' <summary>
    ''' Holds the field chosen the last time the dialog closed with OK. It stays Nothing until then.
    ''' </summary>
    Private m_ReturnDataField As DataBrowserField

    Public WriteOnly Property K2Object() As Object
        Set(ByVal Value As Object)
            ' Anything other than an Activity or Process, including Nothing, throws, and the
            ' fields already set stay unchanged.
            If TypeOf Value Is K2Studio.Activity Then
                oActivity = CType(Value, K2Studio.Activity)
            ElseIf TypeOf Value Is K2Studio.Process Then
                oProcess = CType(Value, K2Studio.Process)
            Else
                Throw New Exception("K2Object must be of type K2Studio.Activity or K2Studio.Process")
            End If
        End Set
    End Property
    Public WriteOnly Property LinkedControl() As Control
        Set(ByVal Value As Control)
            ' Nothing fails both TypeOf tests, so clearing the link throws instead of unlinking.
            If Not (TypeOf Value Is TextBox Or TypeOf Value Is ComboBox) Then
                Throw New Exception("LinkedControl only supports System.Windows.Forms.TextBox or System.Windows.Forms.ComboBox.")
            End If

            If TypeOf Value Is TextBox Then
                m_TextBox = CType(Value, TextBox)
            End If
            If TypeOf Value Is ComboBox Then
                m_ComboBox = CType(Value, ComboBox)
            End If

            m_LinkedControl = Value
        End Set
    End Property

    Public Function GetReturnDataField() As DataBrowserField
        ' Returns the cached dialog result exactly as chosen, or Nothing, without comparing it to
        ' the control's current text.
        Return m_ReturnDataField
    End Function

    'Returns a generic DataBrowserField based on the linked control's Text
    'XPath is set if the field user wants to send back to Design field
    Public Function GetDesignFieldReturnDF(Optional ByVal XPath As String = "") As DataBrowserField
        ' The cached field is reused only while its K2 string still equals the control's text. If
        ' the user has edited the text, the cache is dropped and a generic field is built from the
        ' text instead.
        If Not m_ReturnDataField Is Nothing Then
            Dim oFH As New TemplateFunctions.FieldHelper
            If TypeOf Me.m_LinkedControl Is TextBox Then
                If m_ReturnDataField.mK2String = m_TextBox.Text Then
                    Return m_ReturnDataField
                Else
                    m_ReturnDataField = Nothing
                End If
            ElseIf TypeOf Me.m_LinkedControl Is ComboBox Then
                If m_ReturnDataField.mK2String = m_ComboBox.Text Then
                    Return m_ReturnDataField
                Else
                    m_ReturnDataField = Nothing
                End If
            End If
        End If
        ' The generic field is tied to the Activity's Process or the Process when one is known.
        ' Its type is marked Unknown because the text was not picked in the browser.
        Dim Result As DataBrowserField
        If Not oActivity Is Nothing Then
            Result = New DataBrowserField(oActivity.Process)
        ElseIf Not oProcess Is Nothing Then
            Result = New DataBrowserField(oProcess)
        Else
            Result = New DataBrowserField
        End If
        Result.K2Type = DataBrowserField.K2TypeEnum.Unknown
        If TypeOf Me.m_LinkedControl Is TextBox Then
            Result.mK2String = m_TextBox.Text
        End If
        If TypeOf Me.m_LinkedControl Is ComboBox Then
            Result.mK2String = m_ComboBox.Text
        End If
        ' The XPath argument is applied only when the new field's xPath is still Nothing after
        ' construction; if it already holds a value, xPath is set to an empty string.
        If Result.xPath Is Nothing Then
            Result.xPath = XPath
        Else
            Result.xPath = ""
        End If
        Return Result
    End Function

    ''' <summary>
    ''' The selection is captured before the dialog opens, because the modal dialog takes focus and
    ''' the dialog result is spliced back at these positions.
    ''' </summary>
    Private SelStart As Integer = 0
    Private SelLen As Integer = 0
    Private oBrowser As DataBrowser

    Private Sub DataViewButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Click

        ' For a TextBox the current caret and selection are kept, so the field is inserted where
        ' the user was typing or replaces the selected text.
        If TypeOf Me.m_LinkedControl Is TextBox Then
            SelStart = m_TextBox.SelectionStart
            SelLen = m_TextBox.SelectionLength
        End If
        If TypeOf Me.m_LinkedControl Is ComboBox Then
            ' A ComboBox always gets an empty selection at the end of its text, so a picked field
            ' is appended.
            SelStart = m_ComboBox.Text.Length
            SelLen = 0
        End If

        ' A new DataBrowser is built on every click, and the one used is disposed at the end of
        ' the handler.
        If oActivity Is Nothing And oProcess Is Nothing Then Throw New Exception("K2Object not set to an instance of an object")
        If Not oActivity Is Nothing Then
            oBrowser = New DataBrowser(oActivity)
        ElseIf Not oProcess Is Nothing Then
            oBrowser = New DataBrowser(oProcess)
        End If

        Dim oSTr As New ArrayList
        oBrowser.ShowClientEventURL = m_ShowClientEventURL
        ' ClientEventURLString is assigned only for non-empty text, so an empty ClientEventURLText
        ' leaves the browser's own value in place.
        If m_ClientEventURLString.Length > 0 Then
            oSTr.Add(m_ClientEventURLString)
            oBrowser.ClientEventURLString = oSTr
        End If
        oBrowser.ShowFolioField = m_ShowFolio
        oBrowser.ShowProcessFields = m_ShowProcessFields
        oBrowser.ShowProcessDataFields = m_ShowProcessDataFields
        oBrowser.ShowProcessXMLFields = m_ShowProcessXMLFields
        oBrowser.ShowProcessXMLFieldNamesOnly = m_ShowProcessXMLFieldNamesOnly
        oBrowser.ShowActivityFields = m_ShowActivityFields
        oBrowser.ShowActivityDataFields = m_ShowActivityDataFields
        oBrowser.ShowActivityXMLFields = m_ShowActivityXMLFields
        oBrowser.ShowActivityXMLFieldNamesOnly = m_ShowActivityXMLFieldNamesOnly
        oBrowser.ShowStringTable = m_ShowStringTable
        oBrowser.ShowXMLFieldsAttributes = m_ShowXMLFieldsAttributes
        oBrowser.ShowOriginator = m_ShowOriginator


        ' In single-field mode the control's current value is used to preselect its type and XPath
        ' in the browser. The [{ and }] markers are stripped before the text is turned into a
        ' label string.
        If Not m_MultipleField Then
            Try
                Dim s, k2F As String

                k2F = Me.m_LinkedControl.Text
                If Not Me.oActivity Is Nothing Then
                    k2F = k2F.Replace("[{", "")
                    k2F = k2F.Replace("}]", "")
                    k2F = GetFieldLabelK2String(oActivity.Process, k2F, False)
                ElseIf Not Me.oProcess Is Nothing Then
                    k2F = k2F.Replace("[{", "")
                    k2F = k2F.Replace("}]", "")
                    k2F = GetFieldLabelK2String(oProcess, k2F, False)
                End If

                s = k2F
                ' The XPath is the text from two characters after the first "(" up to one
                ' character before the last ")". For example, F('/a') gives EndP 3 and Len 6-1-3 =
                ' 2, so the result is /a.
                Dim EndP As Integer = k2F.IndexOf("(") + 2
                Dim Len As Integer = k2F.LastIndexOf(")") - 1 - EndP
                k2F = k2F.Substring(EndP, Len) 'XPath
                Dim xp As String = k2F
                Dim oFH As New TemplateFunctions.FieldHelper
                ' The type comes from the whole label string s, not from the extracted XPath.
                oBrowser.DefaultDataType = CType(oFH.GetFieldType(s).FieldType, DataBrowserField.K2TypeEnum)
                oBrowser.DefaultXPath = xp
            Catch ex As Exception

            End Try
        End If

        Dim Result As String

        ' ShowDialog blocks until the browser closes, so SelStart and SelLen still describe the
        ' control as it was at the click.
        Dim dResult As System.Windows.Forms.DialogResult = oBrowser.ShowDialog
        If dResult = Windows.Forms.DialogResult.OK Then
            m_ReturnDataField = oBrowser.oReturnDataField
            If Not Me.oActivity Is Nothing Then
                ' Result stays empty if neither K2 object is set, but the check at the start of
                ' the handler makes that impossible here.
                Result = GetFieldLabel(oActivity.Process, m_ReturnDataField.K2String, False)
            ElseIf Not Me.oProcess Is Nothing Then
                Result = GetFieldLabel(oProcess, m_ReturnDataField.K2String, False)
            End If
            ' The label replaces the saved selection and the caret moves to just after it. For
            ' example, text "abcd" with SelStart 2 and SelLen 1 becomes "ab" & Result & "d", with
            ' the caret at 2 + Result.Length.
            If m_MultipleField Then
                Dim BString, AString As String
                BString = Me.m_LinkedControl.Text.Substring(0, SelStart)
                AString = Me.m_LinkedControl.Text.Substring(SelStart + SelLen)
                Me.m_LinkedControl.Text = BString & Result & AString
                Me.m_LinkedControl.Focus()
                If TypeOf Me.m_LinkedControl Is TextBox Then
                    m_TextBox.SelectionStart = SelStart + Result.Length
                    m_TextBox.SelectionLength = 0
                End If
                If TypeOf Me.m_LinkedControl Is ComboBox Then
                    m_ComboBox.SelectionStart = SelStart + Result.Length
                    m_ComboBox.SelectionLength = 0
                End If
            Else
                ' In single-field mode the chosen XPath is kept in the control's Tag and the whole
                ' text is replaced by the label.
                Me.m_LinkedControl.Tag = m_ReturnDataField.xPath
                Me.m_LinkedControl.Text = Result
                Me.m_LinkedControl.Focus()
            End If
        Else
            ' On Cancel or any other result the control's text is left alone, and in
            ' multiple-field mode its original selection is restored.
            Me.m_LinkedControl.Focus()
            If m_MultipleField Then
                If TypeOf Me.m_LinkedControl Is TextBox Then
                    m_TextBox.SelectionStart = SelStart
                    m_TextBox.SelectionLength = SelLen
                End If
                If TypeOf Me.m_LinkedControl Is ComboBox Then
                    m_ComboBox.SelectionStart = SelStart
                    m_ComboBox.SelectionLength = SelLen
                End If
            End If
        End If
        ' Disposing here releases the dialog that was created for this click.
        oBrowser.Dispose()
    End Sub

End Class
