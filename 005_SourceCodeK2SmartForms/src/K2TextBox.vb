' Binds a text box to one workflow data field: Bind reads a value from the process or activity
' data into Text, and GetData reads Text back out for saving. DataField holds "Prefix:Field",
' where the prefix picks plain process data, activity data, an XML field or the folio. XML fields
' are shared through two parallel lists on the hosting K2SmartForm page, XMLDocIndex and
' XMLDocuments, so controls bound to the same XML field read and write one document. XMLIndex is
' kept in ViewState, so a later GetData call finds the slot that Bind chose.
Imports System
Imports System.ComponentModel
Imports System.Web.HttpContext
Imports System.Web.HttpUtility
Imports System.Windows.Forms
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports System.Drawing.Design
Imports SourceCode.K2SmartForms.Design

<ToolboxData("<K2:K2TextBox runat=server></K2:K2TextBox>"), DefaultProperty("DataField")> <Serializable()> Public Class K2TextBox
    Inherits System.Web.UI.WebControls.TextBox
#Region " Class Level Declarations "
    ''' <summary>
    ''' Each backing field only caches the last value read or written; ViewState is the real store,
    ''' so values survive postbacks.
    ''' </summary>
    Dim _dataField As String
    Dim _dataXpath As String
    Dim _xmlTargetNamespace As String
    Dim _initialized As Boolean
    Dim _xmlIndex As Integer
#End Region

#Region " Asp.Net Property Template "

    <Bindable(False), Editor(GetType(K2DataFieldTypeEditor), GetType(UITypeEditor)), Category("K2"), DefaultValue(""), RefreshProperties(RefreshProperties.All)> _
    Public Property DataField() As String
        Get
            ' A missing ViewState entry reads as Nothing and is returned as "", so callers never
            ' see Nothing from DataField.
            _dataField = CType(Me.ViewState("DataField"), String)
            If _dataField Is Nothing Then
                _dataField = ""
            End If
            Return _dataField
        End Get
        Set(ByVal Value As String)
            _dataField = Value
            Me.ViewState("DataField") = _dataField
        End Set
    End Property

    <Bindable(False), Editor(GetType(K2SchemaBrowserTypeEditor), GetType(UITypeEditor)), Category("K2"), DefaultValue("")> _
    Public Property DataXPath() As String
        Get
            _dataXpath = CType(Me.ViewState("DataXPath"), String)
            If _dataXpath Is Nothing Then
                _dataXpath = ""
            End If
            Return _dataXpath
        End Get
        Set(ByVal Value As String)
            _dataXpath = Value
            Me.ViewState("DataXPath") = _dataXpath
        End Set
    End Property

    <DefaultValue(""), Bindable(False), Category("K2"), Browsable(False)> _
    Public Property XmlTargetNamespace() As String
        Get
            _xmlTargetNamespace = CType(Me.ViewState("XmlTargetNamespace"), String)
            If _xmlTargetNamespace Is Nothing Then
                _xmlTargetNamespace = ""
            End If
            Return _xmlTargetNamespace
        End Get
        Set(ByVal Value As String)
            _xmlTargetNamespace = Value
            Me.ViewState("XmlTargetNamespace") = _xmlTargetNamespace
        End Set
    End Property

    <DefaultValue(GetType(Boolean), "False"), Category("K2")> _
    Private Property Initialized() As Boolean
        Get
            ' A missing entry converts to False, and XMLIndex below likewise reads as 0.
            _initialized = CType(Me.ViewState("Initialized"), Boolean)
            Return _initialized
        End Get
        Set(ByVal Value As Boolean)
            _initialized = Value
            Me.ViewState("Initialized") = _initialized
        End Set
    End Property

    <DefaultValue(""), Bindable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Category("K2"), Browsable(False)> _
    Public Property XMLIndex() As Integer
        Get
            _xmlIndex = CType(Me.ViewState("XMLIndex"), Integer)
            Return _xmlIndex
        End Get
        Set(ByVal Value As Integer)
            _xmlIndex = Value
            Me.ViewState("XMLIndex") = _xmlIndex
        End Set
    End Property

#End Region

#Region " Class Level Methods "
    Protected Overrides Sub RenderContents(ByVal output As HtmlTextWriter)
        ' Text is HTML-encoded before it is written, so a value such as "<b>" appears as the
        ' literal characters "&lt;b&gt;" in the output.
        output.Write(HttpUtility.HtmlEncode(Text))
    End Sub

    ''' <summary>
    ''' Requires the control to sit on a K2SmartForm page, because the cast below fails on any other
    ''' page type.
    ''' </summary>
    Public Sub Bind(ByVal Data As Collection)
        Dim oData As Object
        Dim DataName As String = ""
        Dim FieldName As String = ""
        Dim procinst As SourceCode.K2ROM.ProcessInstance
        Dim actinst As SourceCode.K2ROM.ActivityInstanceDestination
        Dim Value As String = ""
        Dim k2form As K2SmartForm

        k2form = CType(Me.Page, K2SmartForm)

        'Locate and validate data Ojbects
        For Each oData In Data
            If TypeOf oData Is SourceCode.K2ROM.ProcessInstance Then
                procinst = CType(oData, SourceCode.K2ROM.ProcessInstance)
            ElseIf TypeOf oData Is SourceCode.K2ROM.ActivityInstanceDestination Then
                actinst = CType(oData, SourceCode.K2ROM.ActivityInstanceDestination)
            End If
        Next

        'Get Value from Data Objects
        If Me.DataField.Trim.Length > 0 Then

            ' DataField must contain a colon, since element (1) of the split is read. For example,
            ' "ProcXML : Order" gives DataName "ProcXML", matched case-insensitively as PROCXML,
            ' and FieldName "Order".
            DataName = Me.DataField.Split(CChar(":"))(0).Trim
            FieldName = Me.DataField.Split(CChar(":"))(1).Trim
            Select Case DataName.ToUpper
                Case "PROCDATA"
                    If Not procinst Is Nothing Then Value = CType(procinst.DataFields(FieldName).Value, String)
                Case "ACTDATA"
                    If Not actinst Is Nothing Then Value = CType(actinst.DataFields(FieldName).Value, String)
                Case "PROCXML"
                    If Not procinst Is Nothing Then
                        Dim xmlDoc, xmlSchema, MetaData, MethodData As String

                        xmlDoc = procinst.XmlFields(FieldName).Value
                        If xmlDoc Is Nothing Then xmlDoc = ""


                        ' The trimmed DataField is the key. The first control bound to a field
                        ' appends both the key and its document at the same time, which keeps the
                        ' two lists aligned by position; later controls reuse that slot.
                        If k2form.XMLDocIndex.Contains(Me.DataField.Trim()) Then
                            Me.XMLIndex = k2form.XMLDocIndex.IndexOf(Me.DataField.Trim())

                        Else
                            Me.XMLIndex = k2form.XMLDocIndex.Add(Me.DataField.Trim())
                            k2form.XMLDocuments.Add(xmlDoc)
                        End If

                        xmlSchema = procinst.XmlFields(FieldName).Schema
                        MetaData = procinst.XmlFields(FieldName).MetaData
                        MethodData = CheckMetaType(MetaData)


                        ' An empty document is replaced by the field's metadata text, or, when
                        ' there is none, by a document built from the schema, so the XPath lookup
                        ' always has XML to read.
                        If xmlDoc = "" Then
                            If MetaData.Trim.Length = 0 Then
                                k2form.XMLDocuments(XMLIndex) = BuildEmptyXML(xmlSchema)
                            Else
                                k2form.XMLDocuments(Me.XMLIndex) = MetaData
                            End If
                        End If
                        ' Reads the single node at DataXPath, resolved against XmlTargetNamespace,
                        ' from the shared document.
                        Value = GetSingleValueFromXML(CType(k2form.XMLDocuments(XMLIndex), String), Me.DataXPath, Me.XmlTargetNamespace)
                    End If
                Case "ACTXML"
                    If Not actinst Is Nothing Then
                        Dim xmlDoc, xmlSchema, MetaData, MethodData As String

                        ' Same steps as the PROCXML branch, but reading from the activity
                        ' instance's XML fields.
                        xmlDoc = actinst.XmlFields(FieldName).Value
                        If xmlDoc Is Nothing Then xmlDoc = ""


                        If k2form.XMLDocIndex.Contains(Me.DataField.Trim()) Then
                            Me.XMLIndex = k2form.XMLDocIndex.IndexOf(Me.DataField.Trim())

                        Else
                            Me.XMLIndex = k2form.XMLDocIndex.Add(Me.DataField.Trim())
                            k2form.XMLDocuments.Add(xmlDoc)
                        End If

                        xmlSchema = actinst.XmlFields(FieldName).Schema
                        MetaData = actinst.XmlFields(FieldName).MetaData
                        MethodData = CheckMetaType(MetaData)



                        If xmlDoc = "" Then
                            If MetaData.Trim.Length = 0 Then
                                k2form.XMLDocuments(XMLIndex) = BuildEmptyXML(xmlSchema)
                            Else
                                k2form.XMLDocuments(Me.XMLIndex) = MetaData
                            End If
                        End If
                        Value = GetSingleValueFromXML(CType(k2form.XMLDocuments(XMLIndex), String), Me.DataXPath, Me.XmlTargetNamespace)
                    End If
                Case "PROC"
                    ' Folio is the only field read for the PROC prefix; any other name leaves the
                    ' value as "".
                    Select Case FieldName
                        Case "Folio"
                            If Not procinst Is Nothing Then Value = procinst.Folio
                    End Select
            End Select
        End If
        ' When the control is disabled, Text is assigned while it is briefly enabled, and then
        ' Enabled is set back to False.
        If Me.Enabled = True Then
            Me.Text = Value
        Else
            Me.Enabled = True
            Me.Text = Value
            Me.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Returns Text for scalar fields. For XML fields it writes Text into the shared document at
    ''' DataXPath, stores the updated document back so other controls on the same field build on it,
    ''' and returns the whole document.
    ''' </summary>
    Public Function GetData() As String
        Dim DataName, DataField As String
        Dim k2form As K2SmartForm

        k2form = CType(Me.Page, K2SmartForm)

        ' With an empty DataField or an unrecognised prefix, no branch assigns GetData, and the
        ' function returns Nothing.
        If Me.DataField.Trim.Length > 0 Then
            DataName = Me.DataField.Split(CChar(":"))(0).Trim
            DataField = Me.DataField.Split(CChar(":"))(1).Trim
            Select Case DataName.ToUpper
                Case "PROCDATA"
                    GetData = Me.Text
                Case "ACTDATA"
                    GetData = Me.Text
                Case "PROCXML"
                    ' Uses the XMLIndex that Bind stored in ViewState, so Bind must have run for
                    ' this control on an earlier request or on this one.
                    k2form.XMLDocuments(XMLIndex) = SetSingleValueToXML(CType(k2form.XMLDocuments(XMLIndex), String), Me.DataXPath, Me.XmlTargetNamespace, Me.Text)
                    GetData = CType(k2form.XMLDocuments(XMLIndex), String)
                Case "ACTXML"
                    k2form.XMLDocuments(XMLIndex) = SetSingleValueToXML(CType(k2form.XMLDocuments(XMLIndex), String), Me.DataXPath, Me.XmlTargetNamespace, Me.Text)
                    GetData = CType(k2form.XMLDocuments(XMLIndex), String)
                Case "PROC"
                    GetData = Me.Text
            End Select
        End If
        Return GetData
    End Function

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        ' Initialized is False while the base class initialises and True afterwards, and the flag
        ' is persisted through ViewState.
        Me.Initialized = False
        MyBase.OnInit(e)
        Me.Initialized = True
    End Sub
#End Region

End Class
