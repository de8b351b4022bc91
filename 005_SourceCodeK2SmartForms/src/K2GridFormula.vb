' Defines three web controls that move values between a workflow item and a smart-form page.
' K2GridFormula is a label that shows one number. Bind loads it from a process or activity data
' field, an XML field or the folio, or Calculate aggregates a column of a K2DataGrid. GetData then
' hands the value back as a string for saving. XML fields are shared across controls through the
' page's XMLDocIndex and XMLDocuments lists, which are kept at matching positions. The XMLIndex
' property points into both, so a formula's Bind must run before its GetData. K2GotoButton asks
' the K2SmartForm page to save on click, then raises AfterClick and may redirect or close.
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' The inherited Text holds the formatted display string, while Value holds the raw number kept in
''' ViewState.
''' </summary>
<DefaultProperty("DataField"), ToolboxData("<K2:K2GridFormula runat=server></K2:K2GridFormula>")> _
Public Class K2GridFormula
    Inherits System.Web.UI.WebControls.Label

    ''' <summary>
    ''' Each getter below overwrites its backing field from ViewState before returning it. ViewState
    ''' is therefore the real store, and that is what lets the settings survive postbacks.
    ''' </summary>
    Private _dataField As String = ""
    Private _gridName As String = ""
    Private _columnName As String = ""
    Private _operation As K2Enum.K2Operation = K2Enum.K2Operation.Sum
    Private _datavalue As Double = 0
    Private _format As K2Enum.K2FormatOption = K2Enum.K2FormatOption.None
    Private _dataXpath As String
    Private _xmlTargetNamespace As String
    Private _xmlIndex As Integer

    ''' <summary>
    ''' The expected form is "prefix:name", for example "PROCXML:Order". The prefix selects the
    ''' source in Bind and GetData. An unset value reads back as "" rather than Nothing.
    ''' </summary>
    <Editor(GetType(SourceCode.K2SmartForms.Design.K2DataFieldTypeEditor), GetType(System.Drawing.Design.UITypeEditor)), Bindable(False), Category("K2"), DefaultValue("")> Public Property DataField() As String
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

    ''' <summary>
    ''' An unset ViewState entry converts to 0. The setter also refreshes Text through FormatOutput,
    ''' so assigning Value re-renders the label.
    ''' </summary>
    <Browsable(False), Category("K2"), DefaultValue("")> _
    Public Property Value() As Double
        Get
            _datavalue = ViewState("Value")
            Return _datavalue
        End Get
        Set(ByVal Value As Double)
            _datavalue = Value
            ViewState("Value") = _datavalue
            Text = FormatOutput(_datavalue)
        End Set
    End Property

    ''' <summary>
    ''' Unlike DataField, this getter returns Nothing when the name was never set.
    ''' </summary>
    <Bindable(False), Editor(GetType(SourceCode.K2SmartForms.Design.K2GridNameTypeEditor), GetType(System.Drawing.Design.UITypeEditor)), Category("K2"), DefaultValue("")> Public Property GridName() As String
        Get
            _gridName = ViewState("GridName")
            Return _gridName
        End Get
        Set(ByVal Value As String)
            _gridName = Value
            ViewState("GridName") = _gridName
        End Set
    End Property

    ''' <summary>
    ''' Calculate compares this exactly, and case-sensitively, against each grid column's
    ''' HeaderText.
    ''' </summary>
    <Bindable(False), Editor(GetType(SourceCode.K2SmartForms.Design.K2GridColumnTypeEditor), GetType(System.Drawing.Design.UITypeEditor)), Category("K2"), DefaultValue("")> Public Property ColumnName() As String
        Get
            _columnName = ViewState("ColumnName")
            Return _columnName
        End Get
        Set(ByVal Value As String)
            _columnName = Value
            ViewState("ColumnName") = _columnName
        End Set
    End Property

    ''' <summary>
    ''' When nothing is stored, the conversion yields 0, which is Sum.
    ''' </summary>
    <DefaultValueAttribute(GetType(K2Enum.K2Operation), "0"), Category("K2"), Bindable(False)> Public Property Operation() As K2Enum.K2Operation
        Get
            _operation = ViewState("Operation")
            Return _operation
        End Get
        Set(ByVal Value As K2Enum.K2Operation)
            _operation = Value
            ViewState("Operation") = _operation
        End Set
    End Property

    ''' <summary>
    ''' When nothing is stored, this reads as 0, which is None, so FormatOutput uses the plain
    ''' number.
    ''' </summary>
    <Bindable(False), Category("K2"), DefaultValueAttribute(GetType(K2Enum.K2FormatOption), "0")> Public Property FormatOption() As K2Enum.K2FormatOption
        Get
            _format = ViewState("FormatOption")
            Return _format
        End Get
        Set(ByVal Value As K2Enum.K2FormatOption)
            _format = Value
            ViewState("FormatOption") = _format
        End Set
    End Property

    <Editor(GetType(SourceCode.K2SmartForms.Design.K2SchemaBrowserTypeEditor), GetType(System.Drawing.Design.UITypeEditor)), Bindable(False), Category("K2"), DefaultValue("")> Public Property DataXPath() As String
        Get
            _dataXpath = ViewState("DataXPath")
            Return _dataXpath
        End Get
        Set(ByVal Value As String)
            _dataXpath = Value
            ViewState("DataXPath") = _dataXpath
        End Set
    End Property

    <Bindable(False), Category("K2"), Browsable(False), DefaultValue("")> Public Property XmlTargetNamespace() As String
        Get
            _xmlTargetNamespace = ViewState("XmlTargetNamespace")
            Return _xmlTargetNamespace
        End Get
        Set(ByVal Value As String)
            _xmlTargetNamespace = Value
            ViewState("XmlTargetNamespace") = _xmlTargetNamespace
        End Set
    End Property

    ''' <summary>
    ''' This is the position of this field's document in the page's XMLDocIndex and XMLDocuments
    ''' lists. It is set by Bind and reads as 0 before that.
    ''' </summary>
    <Bindable(False), Category("K2"), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DefaultValue("")> Public Property XMLIndex() As Integer
        Get
            _xmlIndex = ViewState("XMLIndex")
            Return _xmlIndex
        End Get
        Set(ByVal Value As Integer)
            _xmlIndex = Value
            ViewState("XMLIndex") = _xmlIndex
        End Set
    End Property

    ''' <summary>
    ''' Only Text is written, so the output is whatever Bind, Calculate or the Value setter last
    ''' placed there.
    ''' </summary>
    Protected Overrides Sub RenderContents(ByVal output As HtmlTextWriter)
        output.Write(Me.Text)
    End Sub

    ''' <summary>
    ''' Reads the value named by DataField from the workflow objects in Data and shows it formatted.
    ''' A non-numeric result shows "##ERROR##".
    ''' </summary>
    Public Sub Bind(ByVal Data As Collection)

        Dim fieldName As String
        Dim sFieldName As String
        ' The default is the string "0", so an empty DataField, a missing source object or an
        ' unmatched name still displays a formatted zero.
        Dim objValue As Object = "0"
        Dim objData As Object
        Dim oAD As SourceCode.K2ROM.ActivityInstanceDestination
        Dim SmartF As K2SmartForm = CType(MyBase.Page, K2SmartForm)
        Dim oPI As SourceCode.K2ROM.ProcessInstance
        Dim xmlDoc As String
        Dim xmlSchema As String
        Dim xmlMetaType As String
        Dim metaData As String

        ' If the collection holds several objects of one type, the last one seen wins.
        For Each objData In Data
            If TypeOf objData Is SourceCode.K2ROM.ProcessInstance Then

                oPI = CType(objData, SourceCode.K2ROM.ProcessInstance)

            ElseIf TypeOf objData Is SourceCode.K2ROM.ActivityInstanceDestination Then

                oAD = CType(objData, SourceCode.K2ROM.ActivityInstanceDestination)

            End If
        Next

        ' A non-empty DataField must contain a colon, because index 1 of the split is read
        ' unconditionally.
        If DataField.Trim.Length > 0 Then

            ' For "ProcData: Amount" this gives "ProcData" and "Amount". Only the prefix is
            ' upper-cased for matching, so the field name keeps its case.
            fieldName = DataField.Split(":")(0).Trim
            sFieldName = DataField.Split(":")(1).Trim

            Select Case fieldName.ToUpper
                Case "PROCDATA"
                    If Not oPI Is Nothing Then
                        objValue = oPI.DataFields(sFieldName).Value
                    End If
                Case "ACTDATA"
                    If Not oAD Is Nothing Then
                        objValue = oAD.DataFields(sFieldName).Value
                    End If
                Case "PROCXML"
                    If Not oPI Is Nothing Then
                        xmlDoc = oPI.XmlFields(sFieldName).Value
                        If xmlDoc Is Nothing Then xmlDoc = ""

                        ' Controls bound to the same DataField share one document. The first one
                        ' appends the key and the document together so both lists keep matching
                        ' positions, and later ones reuse the existing index.
                        If SmartF.XMLDocIndex.Contains(DataField.Trim) Then
                            XMLIndex = SmartF.XMLDocIndex.IndexOf(DataField.Trim)
                        Else
                            XMLIndex = SmartF.XMLDocIndex.Add(DataField.Trim)
                            SmartF.XMLDocuments.Add(xmlDoc)
                        End If

                        'get meta type (none, collection, array)
                        xmlSchema = oPI.XmlFields(sFieldName).Schema
                        metaData = oPI.XmlFields(sFieldName).MetaData
                        xmlMetaType = CommonFunctions.CheckMetaType(metaData)

                        ' An empty stored document is replaced in the shared slot. Metadata is
                        ' used when present, otherwise an empty document is built from the schema.
                        ' This happens even when another control registered the key first.
                        If xmlDoc = "" Then
                            If metaData.Trim.Length = 0 Then
                                SmartF.XMLDocuments(XMLIndex) = CommonFunctions.BuildEmptyXML(xmlSchema)
                            Else
                                SmartF.XMLDocuments(XMLIndex) = metaData
                            End If
                        End If
                        ' Reads one value at DataXPath under the given namespace from the possibly
                        ' replaced shared document.
                        objValue = CommonFunctions.GetSingleValueFromXML(SmartF.XMLDocuments(XMLIndex), Me.DataXPath, Me.XmlTargetNamespace)
                    End If
                Case "ACTXML"
                    If Not oAD Is Nothing Then
                        xmlDoc = oAD.XmlFields(sFieldName).Value
                        If xmlDoc Is Nothing Then xmlDoc = ""

                        ' Uses the same shared-document registration as the process XML branch,
                        ' keyed by the full trimmed DataField.
                        If SmartF.XMLDocIndex.Contains(DataField.Trim) Then
                            XMLIndex = SmartF.XMLDocIndex.IndexOf(DataField.Trim)
                        Else
                            XMLIndex = SmartF.XMLDocIndex.Add(DataField.Trim)
                            SmartF.XMLDocuments.Add(xmlDoc)
                        End If
                        'get meta type (none, collection, array)
                        xmlSchema = oAD.XmlFields(sFieldName).Schema
                        metaData = oAD.XmlFields(sFieldName).MetaData
                        xmlMetaType = CommonFunctions.CheckMetaType(metaData)

                        If xmlDoc = "" Then
                            If metaData.Trim.Length = 0 Then
                                SmartF.XMLDocuments(XMLIndex) = CommonFunctions.BuildEmptyXML(xmlSchema)
                            Else
                                SmartF.XMLDocuments(XMLIndex) = metaData
                            End If
                        End If
                        objValue = CommonFunctions.GetSingleValueFromXML(SmartF.XMLDocuments(XMLIndex), Me.DataXPath, Me.XmlTargetNamespace)
                    End If
                ' Only the exact, case-sensitive name "Folio" is handled. Any other name leaves
                ' the default "0".
                Case "PROC"
                    Select Case sFieldName
                        Case "Folio"
                            If Not oPI Is Nothing Then
                                objValue = oPI.Folio
                            End If
                    End Select
            End Select
        End If

        ' A non-numeric result leaves the stored Value unchanged, while Text still shows the error
        ' marker below.
        If IsNumeric(objValue) Then Me.Value = CType(objValue, Double)

        ' Both branches produce the same Text. A disabled control is switched on while Text is set
        ' and then switched off again, so Enabled ends as it began.
        If Me.Enabled = True Then
            If IsNumeric(objValue) Then
                Text = Me.FormatOutput(CType(objValue, Double))
            Else
                ' GetData recognises this exact marker and maps it to "__K2Error__".
                Text = "##ERROR##"
            End If
        Else
            Me.Enabled = True
            If IsNumeric(objValue) Then
                Text = Me.FormatOutput(CType(objValue, Double))
            Else
                Text = "##ERROR##"
            End If
            Me.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Returns the string to save for this control. For plain data it is the number, and for XML
    ''' fields it is the whole shared document after the number is written into it. It returns
    ''' Nothing when DataField is empty or has an unknown prefix.
    ''' </summary>
    Public Function GetData() As String

        Dim dataName As String
        Dim dataRoot As String
        Dim SmartF As K2SmartForm = CType(MyBase.Page, K2SmartForm)
        Dim currentValue As String

        If DataField.Trim.Length > 0 Then

            dataName = DataField.Split(":")(0).Trim
            dataRoot = DataField.Split(":")(1).Trim
            Select Case dataName.ToUpper
                Case "PROCDATA", "ACTDATA", "PROC"
                    If Me.Text = "##ERROR##" Then
                        currentValue = "__K2Error__"
                    Else
                        ' The Double is converted to a string under the current culture.
                        currentValue = Me.Value
                    End If
                    Return currentValue
                Case "PROCXML", "ACTXML"
                    If Me.Text = "##ERROR##" Then
                        currentValue = "__K2Error__"
                    Else
                        currentValue = Me.Value
                    End If
                    ' This uses the XMLIndex recorded by Bind, so calling GetData without a prior
                    ' Bind writes into slot 0. The updated document stays in the shared list for
                    ' other controls.
                    SmartF.XMLDocuments(Me.XMLIndex) = CommonFunctions.SetSingleValueToXML(SmartF.XMLDocuments.Item(XMLIndex), Me.DataXPath, Me.XmlTargetNamespace, currentValue)
                    Return SmartF.XMLDocuments.Item(XMLIndex)
            End Select
        End If
    End Function

    ''' <summary>
    ''' Finds the column whose header equals ColumnName and applies Operation to its cell text
    ''' across all rows. Any non-numeric cell flags an error for the display.
    ''' </summary>
    Public Sub Calculate(ByRef Grid As K2DataGrid)
        Dim objColumns As Object
        Dim i As Integer = 0
        Dim dGridItem As DataGridItem
        Dim dResult As Double = 0
        Dim dValue As String = ""
        Dim bResult As Boolean = True
        Dim dMin As Double
        Dim dMax As Double
        Dim iCount As Integer

        Try

            For Each objColumns In Grid.Columns
                ' The counter i advances for every column, so cells are read at the same position
                ' as the matching column.
                If objColumns.HeaderText = Me.ColumnName Then
                    Select Case Me.Operation
                        Case K2Enum.K2Operation.Sum
                            For Each dGridItem In Grid.Items
                                ' Cell text is parsed rather than underlying data. Blank or
                                ' non-numeric cells set bResult to False but are otherwise
                                ' skipped.
                                dValue = dGridItem.Cells(i).Text 'use text to be consistent
                                If IsNumeric(dValue) Then
                                    dResult = dResult + CDbl(dValue)
                                Else
                                    bResult = False
                                End If
                            Next
                        Case K2Enum.K2Operation.Average
                            For Each dGridItem In Grid.Items
                                dValue = dGridItem.Cells(i).Text
                                If IsNumeric(dValue) Then
                                    dResult = dResult + CDbl(dValue)
                                Else
                                    bResult = False
                                End If
                            Next
                            ' The divisor counts every row, including skipped non-numeric ones.
                            ' Cells 2, 4 and "x" give 6 / 3 = 2 plus the error flag, and an empty
                            ' grid gives 0 / 0, which is NaN.
                            dResult = dResult / Grid.Items.Count
                        Case K2Enum.K2Operation.Count
                            ' Count is the number of rows, whatever the cells contain, so it never
                            ' sets the error flag.
                            dResult = Grid.Items.Count
                        Case K2Enum.K2Operation.Maximum
                            ' The first numeric cell seeds dMax through iCount = 0, so
                            ' all-negative columns work. Cells -5 and -2 give -2, and a grid with
                            ' no numeric cells gives 0.
                            dMax = 0
                            iCount = 0
                            For Each dGridItem In Grid.Items
                                dValue = dGridItem.Cells(i).Text
                                If IsNumeric(dValue) Then
                                    dResult = CDbl(dValue)
                                    If iCount = 0 Then dMax = dResult
                                    If dResult > dMax Then dMax = dResult
                                    iCount = iCount + 1
                                Else
                                    bResult = False
                                End If
                                dResult = dMax
                            Next
                        Case K2Enum.K2Operation.Minimum
                            ' Seeding works as for Maximum. Cells 3, 1 and 7 give 1, and no
                            ' numeric cells give 0.
                            dMin = 0
                            iCount = 0
                            For Each dGridItem In Grid.Items
                                dValue = dGridItem.Cells(i).Text
                                If IsNumeric(dValue) Then
                                    dResult = CDbl(dValue)
                                    If iCount = 0 Then dMin = dResult
                                    If dResult < dMin Then dMin = dResult
                                    iCount = iCount + 1
                                Else
                                    bResult = False
                                End If
                            Next
                            dResult = dMin
                    End Select
                    ' The setter formats Text at once. When a bad cell was seen, the lines below
                    ' replace it with the error marker while Value keeps the partial result.
                    Me.Value = dResult
                    If Me.Enabled = True Then
                        If bResult = True Then
                            Text = Me.FormatOutput(Me.Value)
                        Else
                            Text = "##ERROR##"
                        End If
                    Else
                        Me.Enabled = True
                        If bResult = True Then
                            Text = Me.FormatOutput(Me.Value)
                        Else
                            Text = "##ERROR##"
                        End If
                        Me.Enabled = False
                    End If
                End If
                i = i + 1
            Next
        Catch ex As Exception
            ' Callers receive a plain Exception that carries only the original message.
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Maps each format option to a Visual Basic Format pattern. For example, with US culture
    ''' 1234.5 becomes "1,235" under WholeNumber and 0.25 becomes "25.00%" under Percent. None uses
    ''' the default Double-to-String conversion.
    ''' </summary>
    Private Function FormatOutput(ByVal Value As Double) As String
        Select Case Me.FormatOption
            Case K2Enum.K2FormatOption.None
                FormatOutput = Value
            Case K2Enum.K2FormatOption.Currency
                FormatOutput = Format(Value, "Currency")
            Case K2Enum.K2FormatOption.Fixed
                FormatOutput = Format(Value, "Fixed")
            Case K2Enum.K2FormatOption.GeneralNumber
                FormatOutput = Format(Value, "General Number")
            Case K2Enum.K2FormatOption.Percent
                FormatOutput = Format(Value, "Percent")
            Case K2Enum.K2FormatOption.Scientific
                FormatOutput = Format(Value, "Scientific")
            Case K2Enum.K2FormatOption.Standard
                FormatOutput = Format(Value, "Standard")
            Case K2Enum.K2FormatOption.WholeNumber
                FormatOutput = Format(Value, "#,##0")
        End Select
    End Function

End Class

''' <summary>
''' A drop-down list with an extra ActivityList setting chosen through a design-time editor.
''' </summary>
<DefaultProperty("ActivityList"), ToolboxData("<K2:K2GotoDropDown runat=server></K2:K2GotoDropDown>")> _
Public Class K2GotoDropDown
    Inherits DropDownList

    ''' <summary>
    ''' Unlike the other controls' settings, this is kept in a field rather than ViewState, so a
    ''' value assigned in code lasts only for the current request.
    ''' </summary>
    Dim _activityList As String

    <Category("K2"), Editor(GetType(SourceCode.K2SmartForms.Design.K2GotoActivityTypeEditor), GetType(System.Drawing.Design.UITypeEditor)), Browsable(True)> Public Property ActivityList() As String
        Get
            Return _activityList
        End Get
        Set(ByVal Value As String)
            _activityList = Value
        End Set
    End Property

End Class

''' <summary>
''' A button whose click saves the form through the K2SmartForm page, then optionally redirects or
''' closes. When saved, it contributes the fixed DataValue to its DataField.
''' </summary>
<ToolboxData("<K2:K2GotoButton runat=server></K2:K2GotoButton>"), DefaultProperty("GotoDropDownName")> _
Public Class K2GotoButton
    Inherits System.Web.UI.WebControls.Button

    Private _dataField As String
    Private _datavalue As String
    Private _afterClickAction As K2Enum.K2ButtonAfterClickAction
    Private _redirectURL As String
    Private _dataXpath As String
    Private _xmlTargetNamespace As String
    Private _gotoDropDownName As String
    Private _xmlIndex As Integer

    ''' <summary>
    ''' Raised only after the page's SaveData reports success.
    ''' </summary>
    Public Event AfterClick(ByVal sender As Object, ByVal e As System.EventArgs)

    <Category("K2"), Bindable(False), Browsable(False), DefaultValue("")> _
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

    <Editor(GetType(SourceCode.K2SmartForms.Design.K2DataFieldTypeEditor), GetType(System.Drawing.Design.UITypeEditor)), Bindable(False), Category("K2"), DefaultValue("")> Public Property DataField() As String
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

    ''' <summary>
    ''' The fixed string this button writes to its DataField when GetData is called.
    ''' </summary>
    <Category("K2"), Bindable(False), Browsable(True), DefaultValue("")> Public Property DataValue() As String
        Get
            _datavalue = ViewState("DataValue")
            Return _datavalue
        End Get
        Set(ByVal Value As String)
            _datavalue = Value
            ViewState("DataValue") = _datavalue
        End Set
    End Property

    <Editor(GetType(SourceCode.K2SmartForms.Design.K2SchemaBrowserTypeEditor), GetType(System.Drawing.Design.UITypeEditor)), DefaultValue(""), Category("K2"), Bindable(False)> Public Property DataXPath() As String
        Get
            _dataXpath = ViewState("DataXPath")
            Return _dataXpath
        End Get
        Set(ByVal Value As String)
            _dataXpath = Value
            ViewState("DataXPath") = _dataXpath
        End Set
    End Property

    <DefaultValueAttribute(GetType(K2Enum.K2ButtonAfterClickAction), "0"), Category("K2"), Bindable(False)> Public Property AfterClickAction() As K2Enum.K2ButtonAfterClickAction
        Get
            _afterClickAction = ViewState("AfterClickAction")
            Return _afterClickAction
        End Get
        Set(ByVal Value As K2Enum.K2ButtonAfterClickAction)
            _afterClickAction = Value
            ViewState("AfterClickAction") = _afterClickAction
        End Set
    End Property

    <Bindable(False), Category("K2"), DefaultValue("")> Public Property RedirectURL() As String
        Get
            _redirectURL = ViewState("RedirectURL")
            Return _redirectURL
        End Get
        Set(ByVal Value As String)
            _redirectURL = Value
            ViewState("RedirectURL") = _redirectURL
        End Set
    End Property

    <Editor(GetType(SourceCode.K2SmartForms.Design.K2GotoDropDownNameTypeEditor), GetType(System.Drawing.Design.UITypeEditor)), Category("K2"), Bindable(False), DefaultValue("")> Public Property GotoDropDownName() As String
        Get
            _gotoDropDownName = ViewState("GotoDropDownName")
            Return _gotoDropDownName
        End Get
        Set(ByVal Value As String)
            _gotoDropDownName = Value
            ViewState("GotoDropDownName") = _gotoDropDownName
        End Set
    End Property

    <Bindable(False), Category("K2"), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DefaultValue("")> Public Property XMLIndex() As Integer
        Get
            _xmlIndex = ViewState("XMLIndex")
            Return _xmlIndex
        End Get
        Set(ByVal Value As Integer)
            _xmlIndex = Value
            ViewState("XMLIndex") = _xmlIndex
        End Set
    End Property

    ''' <summary>
    ''' Guards against OnClick re-entering on this instance while a save is in progress. It is reset
    ''' once the click finishes.
    ''' </summary>
    Private isClicked As Boolean = False
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        If Not isClicked Then
            isClicked = True
            ' The base call raises Click first, so click handlers run before the save.
            MyBase.OnClick(e)
            Dim bSave As Boolean
            ' On any other page type, bSave stays False, so neither AfterClick nor a redirect
            ' happens.
            If TypeOf Page Is K2SmartForm Then
                Dim SmartForm As K2SmartForm = CType(Page, K2SmartForm)
                bSave = SmartForm.SaveData(K2Enum.K2SaveType.GotoButton, Me)
            End If
            If bSave = True Then
                OnAfterClick(e)
            End If
            isClicked = False
        End If
    End Sub

    ''' <summary>
    ''' Handlers of AfterClick run before any redirect, because Response.Redirect ends the current
    ''' response.
    ''' </summary>
    Protected Overridable Sub OnAfterClick(ByVal e As EventArgs)
        RaiseEvent AfterClick(Me, e)
        Select Case AfterClickAction
            Case K2Enum.K2ButtonAfterClickAction.CloseBrowser
                ' Request.Path has no query string, so the page reloads with only closepage=true.
                Page.Response.Redirect(Page.Request.Path & "?closepage=true")
            Case K2Enum.K2ButtonAfterClickAction.Redirect
                If Not RedirectURL Is Nothing Then
                    If Not RedirectURL.ToUpper.StartsWith("HTTP://") AndAlso Not RedirectURL.ToUpper.StartsWith("HTTPS://") Then RedirectURL = "http://" & RedirectURL
                    Page.Response.Redirect(RedirectURL)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Returns DataValue for plain data fields. For XML fields it writes DataValue into the shared
    ''' document already registered for this DataField and returns that document. It returns Nothing
    ''' when DataField is empty or the prefix is unknown.
    ''' </summary>
    Public Function GetData() As String

        Dim dataName, dataRoot As String
        Dim SmartF As K2SmartForm = CType(MyBase.Page, K2SmartForm)

        If DataField.Trim.Length > 0 Then

            dataName = DataField.Split(":")(0).Trim
            dataRoot = DataField.Split(":")(1).Trim

            Select Case dataName.ToUpper
                Case "PROCDATA", "ACTDATA", "PROC"
                    Return Me.DataValue
                Case "PROCXML", "ACTXML"
                    ' The index is looked up here rather than taken from a prior Bind. If no other
                    ' control registered this DataField, XMLIndex becomes -1 and nothing is
                    ' written.
                    If SmartF.XMLDocIndex.Contains(DataField.Trim) Then
                        XMLIndex = SmartF.XMLDocIndex.IndexOf(DataField.Trim)
                    Else
                        XMLIndex = -1
                        Return Nothing
                    End If
                    SmartF.XMLDocuments(XMLIndex) = CommonFunctions.SetSingleValueToXML(SmartF.XMLDocuments.Item(XMLIndex), Me.DataXPath, Me.XmlTargetNamespace, Me.DataValue)
                    Return SmartF.XMLDocuments.Item(XMLIndex)

            End Select
        End If
    End Function

End Class
