' Binds a check box to one process value and writes it back: a process or activity data field, a
' single element in a process or activity XML field, or the process folio. Bind finds the
' instances in the passed collection, reads the value as text and checks the box only for 'true'
' in any letter case. XML fields are shared with other controls through the page's XMLDocIndex and
' XMLDocuments lists, keyed by DataField. GetData returns the state as 'True' or 'False'; for XML
' fields it first stores it in the shared document at XMLIndex, which Bind must have set.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.ComponentModel
Imports System.Drawing.Design
Imports SourceCode.K2ROM


<DefaultProperty("DataField"), ToolboxData("<K2:K2Checkbox runat=server></K2:K2Checkbox>")> _
Public Class K2Checkbox
    Inherits CheckBox

#Region "Private Variables"
    ''' <summary>
    ''' These fields only cache values; each getter reloads from ViewState.
    ''' </summary>
    Private _dataField As String
    Private _dataXpath As String
    Private _xmlTargetNamespace As String
    Private _xmlIndex As Integer

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Expected form is 'TYPE:FieldName' with TYPE one of PROCDATA, ACTDATA, PROCXML, ACTXML or
    ''' PROC, for example 'Proc:Folio'.
    ''' </summary>
    <Category("K2"), Editor(GetType(SourceCode.K2SmartForms.Design.K2DataFieldTypeEditor), GetType(System.Drawing.Design.UITypeEditor)), _
     DefaultValue(""), Bindable(False), DesignOnly(True)> _
    Public Property DataField() As String
        Get
            _dataField = ViewState.Item("DataField")
            If _dataField Is Nothing Then
                _dataField = ""
            End If
            Return _dataField
        End Get
        Set(ByVal Value As String)
            _dataField = Value
            ViewState.Item("DataField") = _dataField
        End Set
    End Property

    <Category("K2"), Editor(GetType(SourceCode.K2SmartForms.Design.K2SchemaBrowserTypeEditor), GetType(System.Drawing.Design.UITypeEditor)), _
     DefaultValue(""), Bindable(False)> _
    Public Property DataXPath() As String
        Get
            _dataXpath = ViewState.Item("DataXPath")
            Return _dataXpath
        End Get
        Set(ByVal Value As String)
            _dataXpath = Value
            ViewState.Item("DataXPath") = _dataXpath
        End Set
    End Property

    <Bindable(False), Category("K2"), DefaultValue(""), Browsable(False)> _
    Public Property XmlTargetNamespace() As String
        Get
            _xmlTargetNamespace = ViewState.Item("XmlTargetNamespace")
            Return _xmlTargetNamespace
        End Get
        Set(ByVal Value As String)
            _xmlTargetNamespace = Value
            ViewState.Item("XmlTargetNamespace") = _xmlTargetNamespace
        End Set
    End Property

    <Browsable(False), Bindable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Category("K2"), _
    DefaultValue("")> _
    Public Property XMLIndex() As Integer
        Get
            ' A missing entry converts to 0.
            _xmlIndex = CType(ViewState.Item("XMLIndex"), Integer)
            Return _xmlIndex
        End Get
        Set(ByVal Value As Integer)
            _xmlIndex = Value
            ViewState.Item("XMLIndex") = _xmlIndex
        End Set
    End Property

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Any result other than 'true' after trimming clears the box, including an empty DataField, a
    ''' missing instance, an unknown type or a PROC field other than Folio. A non-empty DataField
    ''' must contain a colon.
    ''' </summary>
    Public Sub Bind(ByVal Data As Collection)
        Dim Val As String = ""

        Dim DataType, FieldName As String
        Dim Aid As ActivityInstanceDestination
        Dim Pg As K2SmartForm
        Pg = CType(Me.Page, K2SmartForm)
        Dim pid As ProcessInstance

        For Each o As Object In Data
            If TypeOf o Is ProcessInstance Then
                pid = CType(o, ProcessInstance)
            ElseIf TypeOf o Is ActivityInstanceDestination Then
                Aid = CType(o, ActivityInstanceDestination)
            End If
        Next

        If DataField.Trim.Length > 0 Then
            DataType = DataField.Split(":")(0).Trim
            FieldName = DataField.Split(":")(1).Trim

            Select Case DataType.ToUpper
                Case "PROCDATA"
                    If Not pid Is Nothing Then
                        ' The value is converted to text; a Boolean True becomes 'True' and checks
                        ' the box.
                        Val = CType(pid.DataFields(FieldName).Value, String)
                    End If
                Case "ACTDATA"
                    If Not Aid Is Nothing Then
                        Val = CType(Aid.DataFields(FieldName).Value, String)
                    End If
                Case "PROCXML"
                    If Not pid Is Nothing Then
                        Dim Values As String
                        Values = pid.XmlFields(FieldName).Value
                        If Values Is Nothing Then
                            Values = ""
                        End If
                        ' The first control for a DataField appends its key and XML together so
                        ' Add's return value is the document's index; others reuse that index.
                        If Pg.XMLDocIndex.Contains(DataField.Trim) Then
                            XMLIndex = Pg.XMLDocIndex.IndexOf(DataField.Trim)
                        Else
                            XMLIndex = Pg.XMLDocIndex.Add(DataField.Trim)
                            Pg.XMLDocuments.Add(Values)
                        End If

                        Dim sSchema As String = pid.XmlFields(FieldName).Schema
                        Dim MT As String = pid.XmlFields(FieldName).MetaData
                        Dim MetaType As String = CommonFunctions.CheckMetaType(MT)
                        ' An empty value is replaced by the metadata text, or by an empty document
                        ' built from the schema when there is no metadata.
                        If Values = "" Then
                            If MT.Trim.Length = 0 Then
                                Pg.XMLDocuments(XMLIndex) = CommonFunctions.BuildEmptyXML(sSchema)
                            Else
                                Pg.XMLDocuments(XMLIndex) = MT
                            End If
                        End If
                        ' The namespace passed here is whatever XmlTargetNamespace holds in
                        ' ViewState; this method does not set it.
                        Val = CommonFunctions.GetSingleValueFromXML(Pg.XMLDocuments(XMLIndex), DataXPath, XmlTargetNamespace)
                    End If
                Case "ACTXML"
                    If Not Aid Is Nothing Then
                        Dim Values As String
                        Values = Aid.XmlFields(FieldName).Value
                        If Values Is Nothing Then
                            Values = ""
                        End If
                        If Pg.XMLDocIndex.Contains(DataField.Trim) Then
                            XMLIndex = Pg.XMLDocIndex.IndexOf(DataField.Trim)
                        Else
                            XMLIndex = Pg.XMLDocIndex.Add(DataField.Trim)
                            Pg.XMLDocuments.Add(Values)
                        End If

                        Dim sSchema As String = Aid.XmlFields(FieldName).Schema
                        Dim MT As String = Aid.XmlFields(FieldName).MetaData
                        Dim MetaType As String = CommonFunctions.CheckMetaType(MT)
                        If Values = "" Then
                            If MT.Trim.Length = 0 Then
                                Pg.XMLDocuments(XMLIndex) = CommonFunctions.BuildEmptyXML(sSchema)
                            Else
                                Pg.XMLDocuments(XMLIndex) = MT
                            End If
                        End If
                        Val = CommonFunctions.GetSingleValueFromXML(Pg.XMLDocuments(XMLIndex), DataXPath, XmlTargetNamespace)
                    End If
                Case "PROC"
                    Select Case FieldName
                        Case "Folio"
                            If Not pid Is Nothing Then
                                Val = pid.Folio
                            End If
                    End Select
            End Select
        End If

        ' A disabled box is enabled only around the assignment and disabled again, so Enabled ends
        ' as it started.
        Select Case Val.Trim.ToUpper
            Case "TRUE"
                If Me.Enabled Then
                    Me.Checked = True
                Else
                    Me.Enabled = True
                    Me.Checked = True
                    Me.Enabled = False
                End If
            Case Else
                If Me.Enabled Then
                    Me.Checked = False
                Else
                    Me.Enabled = True
                    Me.Checked = False
                    Me.Enabled = False
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Unlike the list's GetData, this runs whether or not the control is enabled. An empty
    ''' DataField or an unknown type reaches the end without a Return and yields Nothing.
    ''' </summary>
    Public Function GetData() As String
        Dim FieldName, DataType As String
        Dim Pg As K2SmartForm
        Pg = CType(Me.Page, K2SmartForm)

        If DataField.Trim.Length > 0 Then
            DataType = DataField.Split(":")(0).Trim
            FieldName = DataField.Split(":")(1).Trim

            Select Case DataType.ToUpper
                Case "PROCDATA", "ACTDATA", "PROC"
                    Return Me.Checked.ToString
                Case "PROCXML", "ACTXML"
                    ' The shared document is changed in place, so other controls bound to the same
                    ' field see this value; the whole document is returned.
                    Pg.XMLDocuments.Item(XMLIndex) = CommonFunctions.SetSingleValueToXML(Pg.XMLDocuments.Item(XMLIndex), DataXPath, XmlTargetNamespace, Me.Checked.ToString)
                    Return CType(Pg.XMLDocuments.Item(XMLIndex), String)
            End Select
        End If
    End Function


#End Region
End Class
