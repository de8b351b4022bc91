' Shows one value taken from a K2 process instance or activity instance destination, and writes it
' HTML-encoded. Bind scans the passed collection for those two instance types, then chooses the
' source by the prefix of DataField. XML-backed fields use a document cache on the K2SmartForm
' page, which every control bound to the same DataField shares. XMLIndex remembers this control's
' slot in that cache. All settings are kept in ViewState, so Bind still sees them on a later
' request.
Imports System.Web.UI.WebControls
Imports SourceCode.K2ROM
Imports System.ComponentModel
Imports SourceCode.K2Utilities.XMLFieldMod
Imports SourceCode.K2Utilities
Imports System.Drawing.Design
Imports System.Web.UI

<DefaultProperty("DataField"), ToolboxData("<K2:K2Label runat=server></K2:K2Label>")> _
Public Class K2Label
    Inherits Label
#Region "Events"
    ''' <summary>
    ''' Encoding makes markup inside a bound value appear as literal text, so a value of
    ''' "&lt;b&gt;x&lt;/b&gt;" is written as "&amp;lt;b&amp;gt;x&amp;lt;/b&amp;gt;".
    ''' </summary>
    Protected Overrides Sub RenderContents(ByVal output As System.Web.UI.HtmlTextWriter)
        output.Write(System.Web.HttpUtility.HtmlEncode(Text))
    End Sub
#End Region

#Region "Properties"

    ''' <summary>
    ''' Each getter reloads its backing field from ViewState, so ViewState, not the field, holds the
    ''' value across postbacks.
    ''' </summary>
    Dim _dataField As String
    Private _dataXpath As String
    Private _xmlTargetNamespace As String
    Private _xmlIndex As Integer

    <Category("K2"), DefaultValue(""), Editor(GetType(Design.K2DataFieldTypeEditor), GetType(Drawing.Design.UITypeEditor)), Bindable(False)> _
    Public Property DataField() As String
        Get
            ' An unset DataField reads as an empty string, which lets Bind call Trim without a
            ' null check.
            _dataField = ViewState("DataField")
            If _dataField Is Nothing Then _dataField = ""
            Return _dataField
        End Get
        Set(ByVal Value As String)
            _dataField = Value
            ViewState("DataField") = _dataField
        End Set
    End Property

    <Category("K2"), DefaultValue(""), Editor(GetType(Design.K2SchemaBrowserTypeEditor), GetType(UITypeEditor)), Bindable(False)> _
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

    <Category("K2"), DefaultValue(""), Browsable(False), Bindable(False)> _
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

    <Category("K2"), DefaultValue(""), Browsable(False), Bindable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property XMLIndex() As Integer
        Get
            ' An unset ViewState entry converts to 0 here, so a control that was never bound reads
            ' slot 0.
            _xmlIndex = ViewState("XMLIndex")
            Return _xmlIndex
        End Get
        Set(ByVal Value As Integer)
            _xmlIndex = Value
            ViewState("XMLIndex") = _xmlIndex
        End Set
    End Property

#End Region


#Region "Control Specific"

    ''' <summary>
    ''' If the needed instance is missing or the prefix is not recognised, Text ends up as an empty
    ''' string.
    ''' </summary>
    Public Sub Bind(ByVal Data As Collection)
        Dim sValue As String = ""
        Dim sFieldType As String
        Dim sFieldName As String
        Dim sFieldSubType As String
        Dim oDataField As Object
        Dim oActivityInstanceDestination As ActivityInstanceDestination
        ' Page is assigned to a K2SmartForm variable, so this conversion fails on any other page
        ' type.
        Dim oCurrentObject As K2SmartForm = Page
        Dim oProcessInstance As ProcessInstance
        Dim sDoc As String
        Dim sMetaData As String
        Dim sSchema As String
        Dim sXMLType As String

        ' If the collection holds several instances of one type, the last one found is used.
        For Each oDataField In Data
            If TypeOf (oDataField) Is SourceCode.K2ROM.ProcessInstance Then
                oProcessInstance = oDataField
            ElseIf TypeOf (oDataField) Is SourceCode.K2ROM.ActivityInstanceDestination Then
                oActivityInstanceDestination = oDataField
            End If
        Next

        If DataField.Trim.Length > 0 Then

            ' DataField must have the form "Prefix:Name". For "ProcData:Amount" the type is
            ' "ProcData", the name is "Amount", and the case match uses "PROCDATA". A value with
            ' no colon makes the index 1 lookup throw.
            sFieldType = DataField.Split(":")(0).Trim
            sFieldName = DataField.Split(":")(1).Trim
            sFieldSubType = sFieldType.ToUpper

            Select Case sFieldSubType
                Case "PROCDATA"
                    If Not oProcessInstance Is Nothing Then sValue = oProcessInstance.DataFields.Item(sFieldName).Value
                Case "ACTDATA"
                    If Not oActivityInstanceDestination Is Nothing Then sValue = oActivityInstanceDestination.DataFields.Item(sFieldName).Value
                Case "PROCXML"
                    If Not oProcessInstance Is Nothing Then
                        sDoc = oProcessInstance.XmlFields.Item(sFieldName).Value
                        If sDoc Is Nothing Then sDoc = ""

                        ' XMLDocIndex and XMLDocuments are parallel lists keyed by the trimmed
                        ' DataField. The first control to bind a field appends to both lists
                        ' together so their positions line up, and later controls reuse that slot.
                        If oCurrentObject.XMLDocIndex.Contains(DataField.Trim) Then
                            XMLIndex = oCurrentObject.XMLDocIndex.IndexOf(DataField.Trim)
                        Else
                            XMLIndex = oCurrentObject.XMLDocIndex.Add(DataField.Trim)
                            oCurrentObject.XMLDocuments.Add(sDoc)
                        End If

                        sSchema = oProcessInstance.XmlFields.Item(sFieldName).Schema
                        sMetaData = oProcessInstance.XmlFields.Item(sFieldName).MetaData
                        sXMLType = CheckMetaType(sMetaData)

                        ' When the stored document is empty, the shared slot gets the field's
                        ' metadata instead, or an empty document built from the schema if the
                        ' metadata is blank.
                        If sDoc = "" Then
                            If sMetaData.Trim.Length = 0 Then
                                oCurrentObject.XMLDocuments(XMLIndex) = BuildEmptyXML(sSchema)
                            Else
                                oCurrentObject.XMLDocuments(XMLIndex) = sMetaData
                            End If
                        End If

                        sValue = GetSingleValueFromXML(oCurrentObject.XMLDocuments(XMLIndex), DataXPath, XmlTargetNamespace)
                    End If
                Case "ACTXML"
                    If Not oActivityInstanceDestination Is Nothing Then
                        sDoc = oActivityInstanceDestination.XmlFields.Item(sFieldName).Value
                        If sDoc Is Nothing Then sDoc = ""

                        If oCurrentObject.XMLDocIndex.Contains(DataField.Trim) Then
                            XMLIndex = oCurrentObject.XMLDocIndex.IndexOf(DataField.Trim)
                        Else
                            XMLIndex = oCurrentObject.XMLDocIndex.Add(DataField.Trim)
                            oCurrentObject.XMLDocuments.Add(sDoc)
                        End If

                        sSchema = oActivityInstanceDestination.XmlFields.Item(sFieldName).Schema
                        sMetaData = oActivityInstanceDestination.XmlFields.Item(sFieldName).MetaData
                        sXMLType = CheckMetaType(sMetaData)

                        If sDoc = "" Then
                            ' The activity case uses the metadata only when CheckMetaType returns
                            ' "INFOPATH"; otherwise it uses the document built from the schema.
                            If sXMLType = "INFOPATH" Then
                                oCurrentObject.XMLDocuments(XMLIndex) = sMetaData
                            Else
                                oCurrentObject.XMLDocuments(XMLIndex) = BuildEmptyXML(sSchema)
                            End If
                        End If

                        ' The schema's namespace is saved to ViewState and passed to the lookup
                        ' below.
                        XmlTargetNamespace = GetTargetNameSpace(sSchema)

                        sValue = GetSingleValueFromXML(oCurrentObject.XMLDocuments(XMLIndex), DataXPath, XmlTargetNamespace)
                    End If
                Case "PROC"
                    Select Case sFieldName
                        ' Folio is the only process property handled; any other name leaves the
                        ' value empty.
                        Case "Folio"
                            If Not oProcessInstance Is Nothing Then sValue = oProcessInstance.Folio
                    End Select
            End Select
        End If
        ' A disabled control is enabled only while Text is set, then disabled again, so it ends in
        ' its original state.
        If Enabled Then
            Text = sValue
        Else
            Enabled = True
            Text = sValue
            Enabled = False
        End If
    End Sub
#End Region
End Class
