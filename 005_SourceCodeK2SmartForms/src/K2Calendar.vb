' Implements a Calendar that shows a date taken from K2 workflow data and gives the chosen date
' back. Bind picks the process instance and activity destination out of a collection. It then
' reads the value named by DataField (a data field, a node of an XML field, or the folio) and
' selects that value when it is a date. XML fields live in the page's shared XMLDocIndex and
' XMLDocuments lists, keyed by DataField, so controls bound to the same field edit one document.
' GetData relies on the XMLIndex that Bind stored, so Bind must run for the field first.
Imports System.Web
Imports System.web.ui
Imports System.Web.ui.Webcontrols
Imports System.ComponentModel

<ToolboxData("<K2:K2Calendar runat=server></K2:K2Calendar>"), _
DefaultProperty("DataField")> _
Public Class K2Calendar
    Inherits Calendar

    Public Sub New()
    End Sub

    Private _dataField As String
    ''' <summary>
    ''' Same Prefix:Key form as on the button; returns an empty string when never set, so the checks
    ''' in Bind and GetData need no Nothing test.
    ''' </summary>
    <Category("K2")> _
    <DefaultValue("")> _
    <DesignOnly(True)> _
    <BindableAttribute(False)> _
    <Editor(GetType(Design.K2DataFieldTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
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
    <BindableAttribute(False)> _
    <Editor(GetType(Design.K2SchemaBrowserTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <Category("K2")> _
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
    <BindableAttribute(False)> _
    <Browsable(False)> _
    <Category("K2")> _
    <DefaultValue("")> _
    Public Property XmlTargetNamespace() As String
        Get
            _xmlTargetNamespace = ViewState("XmlTargetNamespace")
            If _xmlTargetNamespace Is Nothing Then _xmlTargetNamespace = ""
            Return _xmlTargetNamespace
        End Get
        Set(ByVal Value As String)
            _xmlTargetNamespace = Value
            ViewState("XmlTargetNamespace") = _xmlTargetNamespace
        End Set
    End Property

    Private _xmlIndex As Integer
    ''' <summary>
    ''' Set by Bind for XML fields and read by GetData; view state carries it across the postback
    ''' between the two.
    ''' </summary>
    <BindableAttribute(False)> _
    <Category("K2")> _
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <DefaultValue("")> _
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

    ''' <summary>
    ''' Only ProcessInstance and ActivityInstanceDestination items in Data are used, and when
    ''' several of one kind are present the last one wins. When the needed source object is missing,
    ''' oValue stays Nothing, which clears the selection below.
    ''' </summary>
    Public Sub Bind(ByVal Data As Collection)
        Dim PI As SourceCode.K2ROM.ProcessInstance
        Dim AD As SourceCode.K2ROM.ActivityInstanceDestination
        Dim obj As Object
        Dim FieldName, InfoType, KeyField As String

        Dim oValue As Object

        ' CType throws if the page is not a K2SmartForm.
        Dim WebPage As K2SmartForm = CType(Page, K2SmartForm)

        For Each obj In Data
            If TypeOf obj Is SourceCode.K2ROM.ProcessInstance Then
                PI = obj
            ElseIf TypeOf obj Is SourceCode.K2ROM.ActivityInstanceDestination Then
                AD = obj
            End If
        Next

        If DataField.Trim.Length > 0 Then
            ' ActData:DueDate gives FieldName ActData and KeyField DueDate; the key names the
            ' field read from the process or activity.
            FieldName = DataField.Split(":")(0).Trim
            KeyField = DataField.Split(":")(1).Trim
            Dim FieldNameType As String
            FieldNameType = FieldName.ToUpper

            Select Case FieldNameType

                Case "PROCDATA"
                    If PI IsNot Nothing Then
                        oValue = PI.DataFields(KeyField).Value
                    End If

                Case "ACTDATA"
                    If AD IsNot Nothing Then
                        oValue = AD.DataFields(KeyField).Value
                    End If

                Case "PROCXML"

                    If PI IsNot Nothing Then
                        Dim XmlVal As String = PI.XmlFields(KeyField).Value
                        Dim XmlSchema As String
                        Dim MetaData, MetaType As String

                        If XmlVal Is Nothing Then
                            XmlVal = ""
                        End If

                        ' Documents are keyed by the whole trimmed DataField, so two calendars
                        ' bound to ProcXml:Order share one entry. Add returns the new key's
                        ' position, which matches where the document is appended to XMLDocuments
                        ' as long as both lists grow together.
                        If WebPage.XMLDocIndex.Contains(DataField.Trim) = True Then
                            XMLIndex = WebPage.XMLDocIndex.IndexOf(DataField.Trim)
                        Else
                            XMLIndex = WebPage.XMLDocIndex.Add(DataField.Trim)
                            WebPage.XMLDocuments.Add(XmlVal)
                        End If

                        XmlSchema = PI.XmlFields(KeyField).Schema
                        MetaData = PI.XmlFields(KeyField).MetaData
                        MetaType = CheckMetaType(MetaData)

                        ' An empty field value is replaced by the metadata, or by a document built
                        ' from the schema when the metadata is blank; this overwrites even a
                        ' document already registered under the key.
                        If XmlVal = "" Then
                            If MetaData.Trim.Length = 0 Then
                                WebPage.XMLDocuments(XMLIndex) = BuildEmptyXML(XmlSchema)
                            Else
                                WebPage.XMLDocuments(XMLIndex) = MetaData
                            End If
                        End If

                        ' Reads from the shared document rather than XmlVal, so values written
                        ' there earlier by other controls in the same request are seen.
                        oValue = GetSingleValueFromXML(WebPage.XMLDocuments(XMLIndex), DataXPath, XmlTargetNamespace)

                    End If

                Case "ACTXML"

                    ' Same steps as ProcXml, using the activity destination's XML field instead of
                    ' the process's.
                    If AD IsNot Nothing Then

                        Dim XmlVal As String = AD.XmlFields(KeyField).Value
                        Dim XmlSchema As String
                        Dim MetaData, MetaType As String

                        If XmlVal Is Nothing Then
                            XmlVal = ""
                        End If

                        If WebPage.XMLDocIndex.Contains(DataField.Trim) = True Then
                            XMLIndex = WebPage.XMLDocIndex.IndexOf(DataField.Trim)
                        Else
                            XMLIndex = WebPage.XMLDocIndex.Add(DataField.Trim)
                            WebPage.XMLDocuments.Add(XmlVal)
                        End If

                        XmlSchema = AD.XmlFields(KeyField).Schema
                        MetaData = AD.XmlFields(KeyField).MetaData
                        MetaType = CheckMetaType(MetaData)

                        If XmlVal = "" Then
                            If MetaData.Trim.Length = 0 Then
                                WebPage.XMLDocuments(XMLIndex) = BuildEmptyXML(XmlSchema)
                            Else
                                WebPage.XMLDocuments(XMLIndex) = MetaData
                            End If
                        End If

                        oValue = GetSingleValueFromXML(WebPage.XMLDocuments(XMLIndex), DataXPath, XmlTargetNamespace)

                    End If

                Case "PROC"

                    InfoType = KeyField.ToUpper
                    ' Only the FOLIO key is handled; any other Proc key leaves oValue as Nothing.
                    If InfoType = "FOLIO" Then
                        If PI IsNot Nothing Then
                            oValue = PI.Folio
                        End If
                    End If
            End Select
        End If


        ' IsDate accepts Date values and strings that parse as dates. A date is selected and its
        ' month shown; anything else clears the selection, setting SelectedDate to
        ' DateTime.MinValue, and shows the current month.
        If IsDate(oValue) Then
            If Enabled = True Then
                SelectedDate = oValue
                VisibleDate = SelectedDate
            Else
                Enabled = True
                SelectedDate = oValue
                VisibleDate = SelectedDate
                Enabled = False
            End If
        Else
            If Enabled = True Then
                SelectedDate = Nothing
                VisibleDate = Now
            Else
                Enabled = True
                SelectedDate = Nothing
                VisibleDate = Now
                Enabled = False
            End If
        End If


    End Sub

    ''' <summary>
    ''' Data and Proc fields come back as the selected date's short form in the current culture;
    ''' with no selection that is DateTime.MinValue's short form. Returns Nothing when DataField is
    ''' empty or its prefix is not listed.
    ''' </summary>
    Public Function GetData(Optional ByVal Type As K2Enum.K2GetDataType = K2Enum.K2GetDataType.All, Optional ByVal ExcludeItem As Integer = -1) As String
        Dim WebPage As K2SmartForm = Page
        Dim FieldName, KeyField As String


        If DataField.Trim.Length > 0 Then
            FieldName = DataField.Split(":")(0).Trim
            KeyField = DataField.Split(":")(1).Trim

            Select Case FieldName.ToUpper

                Case "PROCDATA", "ACTDATA", "PROC"
                    Return SelectedDate.ToShortDateString

                Case "PROCXML", "ACTXML"
                    ' Needs XMLIndex from an earlier Bind. Writes the XML date form (yyyy-MM-dd)
                    ' into the shared document and returns the whole document, which includes
                    ' values written by other controls bound to it.
                    WebPage.XMLDocuments(XMLIndex) = SetSingleValueToXML(WebPage.XMLDocuments(XMLIndex), DataXPath, XmlTargetNamespace, System.Xml.XmlConvert.ToString(SelectedDate, "yyyy-MM-dd"))
                    Return WebPage.XMLDocuments(XMLIndex)

            End Select
        End If
    End Function

End Class
