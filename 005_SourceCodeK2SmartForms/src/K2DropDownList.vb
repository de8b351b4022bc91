' Binds a drop-down list to a K2 process or activity value and writes the selected value back.
' Bind reads DataField as "table:field" and fetches a value from a data field, an XML field or the
' process folio, then selects the first item whose Value matches it. For XML fields, the page's
' XMLDocIndex and XMLDocuments lists hold one document per distinct DataField, and XMLIndex keeps
' this control's position in view state. GetData reads that same position, so for XML-bound fields
' Bind must have run before GetData. GetData returns either the selected value or the whole
' updated XML document.
#Region " Imports "

Imports System.ComponentModel
Imports System.Web.UI
Imports SourceCode.K2ROM

#End Region

<DefaultProperty("DataField"), ToolboxData("<K2:K2DropDownList runat=server></K2:K2DropDownList>")> Public Class K2DropDownList
    Inherits System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Each getter reloads these fields from ViewState, so view state is the only real store and
    ''' the fields keep nothing between requests.
    ''' </summary>
    Private _dataField, _dataXpath, _xmlTargetNamespace As String
    Private _xmlIndex As Integer

    ''' <summary>
    ''' The getter turns a missing entry into an empty string, so Bind and GetData can call Trim on
    ''' it directly.
    ''' </summary>
    <Bindable(False), Category("K2"), DefaultValue(""), DesignOnly(True), Editor(GetType(Design.K2DataFieldTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property DataField() As String
        Get
            _dataField = CType(ViewState("DataField"), String)
            If _dataField Is Nothing Then
                _dataField = ""
            End If
            Return (_dataField)
        End Get
        Set(ByVal Value As String)
            _dataField = Value
            ViewState("DataField") = _dataField
        End Set
    End Property

    ''' <summary>
    ''' Unlike DataField, this returns Nothing when it was never set.
    ''' </summary>
    <Bindable(False), Category("K2"), DefaultValue(""), Editor(GetType(Design.K2SchemaBrowserTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property DataXPath() As String
        Get
            _dataXpath = CType(ViewState("DataXPath"), String)
            Return (_dataXpath)
        End Get
        Set(ByVal Value As String)
            _dataXpath = Value
            ViewState("DataXPath") = _dataXpath
        End Set
    End Property

    <Bindable(False), Category("K2"), DefaultValue(""), Browsable(False)> Public Property XmlTargetNamespace() As String
        Get
            _xmlTargetNamespace = CType(ViewState("XmlTargetNamespace"), String)
            Return (_xmlTargetNamespace)
        End Get
        Set(ByVal Value As String)
            _xmlTargetNamespace = Value
            ViewState("XmlTargetNamespace") = _xmlTargetNamespace
        End Set
    End Property

    ''' <summary>
    ''' Converting a missing view-state entry to Integer gives 0, so a control that was never bound
    ''' to XML points at slot 0.
    ''' </summary>
    <Bindable(False), Category("K2"), DefaultValue(""), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> Public Property XMLIndex() As Integer
        Get
            _xmlIndex = CType(ViewState("XMLIndex"), Integer)
            Return (_xmlIndex)
        End Get
        Set(ByVal Value As Integer)
            _xmlIndex = Value
            ViewState("XMLIndex") = _xmlIndex
        End Set
    End Property

    ''' <summary>
    ''' When Data holds several process or activity instances, the loop keeps the last one of each
    ''' type. FieldValue stays Nothing when no branch assigns it.
    ''' </summary>
    Public Sub Bind(ByVal Data As Collection)
        Dim FieldValue, FieldName, KeyTableName As String
        Dim i As Long
        Dim DataItem As Object
        Dim TheActivity As ActivityInstanceDestination
        Dim MyPage As K2SmartForm = CType(Me.Page, K2SmartForm)
        Dim TheProcess As ProcessInstance
        Dim XmlMetaData, XmlType, XmlSchema, XmlDoc As String
        Dim stopVal, count As Long
        For Each DataItem In Data
            If TypeOf (DataItem) Is ProcessInstance Then
                TheProcess = CType(DataItem, ProcessInstance)
            ElseIf TypeOf (DataItem) Is ActivityInstanceDestination Then
                TheActivity = CType(DataItem, ActivityInstanceDestination)
            End If
        Next
        If DataField.Trim().Length > 0 Then
            ' DataField must contain a colon. For example, "ProcData:Amount" gives table
            ' "ProcData" and field "Amount". The table part is compared in upper case, so its
            ' casing does not matter.
            KeyTableName = DataField.Split(":")(0).Trim()
            FieldName = DataField.Split(":")(1).Trim()
            Select Case KeyTableName.ToUpper()
                Case "PROCDATA"
                    If Not TheProcess Is Nothing Then
                        FieldValue = TheProcess.DataFields(FieldName).Value
                    End If
                Case "ACTDATA"
                    If Not TheActivity Is Nothing Then
                        FieldValue = TheActivity.DataFields(FieldName).Value
                    End If
                Case "PROCXML"
                    If Not TheProcess Is Nothing Then
                        XmlDoc = TheProcess.XmlFields(FieldName).Value
                        If XmlDoc Is Nothing Then
                            XmlDoc = ""
                        End If
                        ' Controls bound to the same XML field reuse one slot and so share one
                        ' document. Otherwise the index returned by Add becomes the slot, and the
                        ' document is appended at that position, which keeps the two lists
                        ' aligned.
                        If MyPage.XMLDocIndex.Contains(DataField.Trim()) Then
                            XMLIndex = MyPage.XMLDocIndex.IndexOf(DataField.Trim())
                        Else
                            XMLIndex = MyPage.XMLDocIndex.Add(DataField.Trim())
                            MyPage.XMLDocuments.Add(XmlDoc)
                        End If
                        XmlSchema = TheProcess.XmlFields(FieldName).Schema
                        XmlMetaData = TheProcess.XmlFields(FieldName).MetaData
                        XmlType = CommonFunctions.CheckMetaType(XmlMetaData)
                        ' An empty field value is replaced by the metadata text, or by an empty
                        ' document built from the schema when the metadata is blank. This
                        ' overwrites the slot even when it was reused.
                        If XmlDoc = "" Then
                            If XmlMetaData.Trim().Length = 0 Then
                                MyPage.XMLDocuments(XMLIndex) = CommonFunctions.BuildEmptyXML(XmlSchema)
                            Else
                                MyPage.XMLDocuments(XMLIndex) = XmlMetaData
                            End If
                        End If
                        FieldValue = CommonFunctions.GetSingleValueFromXML(MyPage.XMLDocuments(XMLIndex), DataXPath, XmlTargetNamespace)
                    End If
                ' Same steps as PROCXML, but reading the activity's XML field.
                Case "ACTXML"
                    If Not TheActivity Is Nothing Then
                        XmlDoc = TheActivity.XmlFields(FieldName).Value
                        If XmlDoc Is Nothing Then
                            XmlDoc = ""
                        End If
                        If MyPage.XMLDocIndex.Contains(DataField.Trim()) Then
                            XMLIndex = MyPage.XMLDocIndex.IndexOf(DataField.Trim())
                        Else
                            XMLIndex = MyPage.XMLDocIndex.Add(DataField.Trim())
                            MyPage.XMLDocuments.Add(XmlDoc)
                        End If
                        XmlSchema = TheActivity.XmlFields(FieldName).Schema
                        XmlMetaData = TheActivity.XmlFields(FieldName).MetaData
                        XmlType = CommonFunctions.CheckMetaType(XmlMetaData)
                        If XmlDoc = "" Then
                            If XmlMetaData.Trim().Length = 0 Then
                                MyPage.XMLDocuments(XMLIndex) = CommonFunctions.BuildEmptyXML(XmlSchema)
                            Else
                                MyPage.XMLDocuments(XMLIndex) = XmlMetaData
                            End If
                        End If
                        FieldValue = CommonFunctions.GetSingleValueFromXML(MyPage.XMLDocuments(XMLIndex), DataXPath, XmlTargetNamespace)
                    End If
                ' "Folio" is the only name recognised here; any other name leaves FieldValue as
                ' Nothing.
                Case "PROC"
                    Select Case FieldName
                        Case "Folio"
                            If Not TheProcess Is Nothing Then
                                FieldValue = TheProcess.Folio
                            End If
                    End Select
            End Select
        End If
        ' Item 0 is selected first and stays selected when no item matches, including when
        ' FieldValue is Nothing.
        If Me.Enabled Then
            Me.SelectedIndex = 0
            count = Me.Items.Count
            For i = 0 To count - 1
                If Me.Items(i).Value = FieldValue Then
                    Me.SelectedIndex = i
                    Exit For
                End If
            Next
        Else
            ' A disabled control runs the same search while briefly enabled, and Enabled is set
            ' back to False afterwards.
            Me.Enabled = True
            Me.SelectedIndex = 0
            stopVal = Me.Items.Count
            For i = 0 To stopVal - 1
                If Me.Items(i).Value = FieldValue Then
                    Me.SelectedIndex = i
                    Exit For
                End If
            Next
            Me.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' For data fields and the folio, this returns the selected item's Value. It returns Nothing
    ''' when DataField is blank or its table part is not recognised, because ReturnVal is never
    ''' assigned.
    ''' </summary>
    Public Function GetData() As String
        Dim MyPage As K2SmartForm = CType(Me.Page, K2SmartForm)
        Dim FieldName, KeyTableName, ReturnVal As String
        If DataField.Trim().Length > 0 Then
            KeyTableName = DataField.Split(":")(0).Trim()
            FieldName = DataField.Split(":")(1).Trim()
            Select Case KeyTableName.ToUpper()
                Case "PROCDATA", "ACTDATA", "PROC"
                    Return (Me.SelectedItem.Value)
                Case "PROCXML", "ACTXML"
                    ' The selected value is written at DataXPath into the shared slot, and the
                    ' whole document is returned. For example, two controls bound to
                    ' "ActXml:Order" share one slot, so the second call returns a document that
                    ' holds both values.
                    MyPage.XMLDocuments(XMLIndex) = CommonFunctions.SetSingleValueToXML(MyPage.XMLDocuments(XMLIndex), DataXPath, XmlTargetNamespace, Me.SelectedItem.Value)
                    Return (MyPage.XMLDocuments(XMLIndex))
            End Select
        End If
        Return (ReturnVal)
    End Function

End Class
