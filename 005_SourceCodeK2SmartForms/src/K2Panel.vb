' Gives a panel whose visibility is driven by one workflow value. Bind finds the process instance
' and activity instance in the supplied collection, reads the value named by DataField, and shows
' the panel only when that value is the text TRUE in any letter case. The properties live in
' ViewState so they survive postbacks, and the private fields only mirror the last value read or
' written. For XML fields the control shares a cache on its K2SmartForm page: XMLDocIndex holds
' DataField keys and XMLDocuments holds documents at the same positions, so every control bound to
' one XML field reads a single copy.
Imports System.ComponentModel
Imports SourceCode.K2ROM
Imports System.Drawing.Design

<DefaultProperty("DataField"), ToolboxData("<K2:K2Panel runat=server></K2:K2Panel>")> Public Class K2Panel
    Inherits System.Web.UI.WebControls.Panel

#Region "property variables"
    Private _dataField As String
    Private _dataXpath As String
    Private _xmlTargetNamespace As String
    Private _xmlIndex As Integer

#End Region

#Region "Properties"

    <Category("K2"), EditorAttribute(GetType(Design.K2DataFieldTypeEditor), GetType(Drawing.Design.UITypeEditor)), DefaultValue(""), Bindable(False)> _
    Public Overloads Property DataField() As String
        Get
            ' ViewState gives Nothing for an unset key, so it is turned into an empty string and
            ' callers can Trim it without a null check.
            Me._dataField = CStr(Me.ViewState("DataField"))

            If Me._dataField Is Nothing Then

                Me._dataField = ""

            End If

            Return Me._dataField
        End Get

        Set(ByVal Value As String)
            Me._dataField = Value
            Me.ViewState("DataField") = Me._dataField
        End Set
    End Property

    <Category("K2"), EditorAttribute(GetType(Design.K2SchemaBrowserTypeEditor), GetType(Drawing.Design.UITypeEditor)), DefaultValue(""), Bindable(False)> _
    Public Overloads Property DataXPath() As String
        Get
            ' Unlike DataField, an unset value stays Nothing and is passed as-is to the XML lookup
            ' in Bind.
            Me._dataXpath = CStr(Me.ViewState("DataXPath"))

            Return Me._dataXpath
        End Get
        Set(ByVal Value As String)
            Me._dataXpath = Value
            Me.ViewState("DataXPath") = Me._dataXpath
        End Set

    End Property

    <CategoryAttribute("K2"), DefaultValue(""), Bindable(False), Browsable(False)> _
    Public Property XmlTargetNamespace() As String
        Get
            _xmlTargetNamespace = CStr(Me.ViewState("XmlTargetNamespace"))

            Return Me._xmlTargetNamespace
        End Get

        Set(ByVal Value As String)
            Me._xmlTargetNamespace = Value
            Me.ViewState("XmlTargetNamespace") = Me._xmlTargetNamespace
        End Set
    End Property

    <CategoryAttribute("K2"), DefaultValue(""), Bindable(False), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property XMLIndex() As Integer

        Get
            ' An unset key converts to 0, so a control never bound to an XML field points at the
            ' first cached document.
            Me._xmlIndex = CType(Me.ViewState("XMLIndex"), Integer)

            Return Me._xmlIndex
        End Get

        Set(ByVal Value As Integer)
            Me._xmlIndex = Value
            Me.ViewState("XMLIndex") = Me._xmlIndex
        End Set
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' If Data holds several items of one type, the last one wins, and items of other types are
    ''' ignored. The page is cast to K2SmartForm, so Bind fails on any other page type.
    ''' </summary>
    Public Sub Bind(ByVal Data As Collection)
        Dim value As String
        Dim proc As ProcessInstance
        Dim act As ActivityInstanceDestination
        Dim myPage As K2SmartForm
        myPage = CType(Me.Page, K2SmartForm)

        'Iterate through the collection
        For Each obj As Object In Data

            If TypeOf (obj) Is ProcessInstance Then
                proc = CType(obj, ProcessInstance)
            ElseIf TypeOf (obj) Is ActivityInstanceDestination Then
                act = CType(obj, ActivityInstanceDestination)
            End If
        Next obj

        Dim dataType As String
        Dim fieldname As String
        Dim typeName As String

        'Now bind the data to the controls
        'which one are we binding?
        If (Me.DataField.Trim.Length > 0) Then
            ' DataField must have the form Type:Field and contain at least one colon. For example,
            ' PROCXML:Order gives dataType PROCXML and fieldname Order, and any text after a
            ' second colon is dropped.
            dataType = Me.DataField.Split(":"c)(0).Trim
            fieldname = Me.DataField.Split(":"c)(1).Trim
            ' The prefix is compared in upper case, so ProcData and PROCDATA take the same branch.
            ' An unknown prefix leaves value as Nothing.
            Select Case dataType.ToUpper
                Case "PROCDATA"
                    If Not proc Is Nothing Then
                        value = CStr(proc.DataFields(fieldname).Value)
                    End If
                Case "ACTDATA"
                    If Not act Is Nothing Then
                        value = CStr(act.DataFields(fieldname).Value)
                    End If
                Case "PROCXML"
                    If Not proc Is Nothing Then
                        Dim xml As String = proc.XmlFields(fieldname).Value
                        If xml Is Nothing Then
                            xml = ""
                        End If

                        ' The trimmed DataField is the cache key, and both lists grow together so
                        ' a key and its document share a position. If the key already sits at
                        ' position 2, XMLIndex becomes 2 and the raw field XML is not re-read.
                        If myPage.XMLDocIndex.Contains(Me.DataField.Trim) Then
                            Me.XMLIndex = myPage.XMLDocIndex.IndexOf(Me.DataField.Trim)
                        Else
                            Me.XMLIndex = myPage.XMLDocIndex.Add(Me.DataField.Trim)
                            myPage.XMLDocuments.Add(xml)
                        End If

                        Dim schema As String = proc.XmlFields(fieldname).Schema
                        Dim meta As String = proc.XmlFields(fieldname).MetaData
                        typeName = CommonFunctions.CheckMetaType(meta)

                        ' When the field holds no XML, the cached entry is replaced on every Bind.
                        ' It becomes an empty document built from the schema when MetaData is
                        ' blank, and MetaData itself otherwise.
                        If xml = "" Then
                            If meta.Trim.Length = 0 Then
                                myPage.XMLDocuments(Me.XMLIndex) = CommonFunctions.BuildEmptyXML(schema)
                            Else
                                myPage.XMLDocuments(Me.XMLIndex) = meta
                            End If
                        End If
                        value = CommonFunctions.GetSingleValueFromXML(CStr(myPage.XMLDocuments(Me.XMLIndex)), Me.DataXPath, Me.XmlTargetNamespace)
                    End If
                Case "ACTXML"
                    If Not act Is Nothing Then
                        Dim xml As String = act.XmlFields(fieldname).Value
                        If xml Is Nothing Then
                            xml = ""
                        End If

                        If myPage.XMLDocIndex.Contains(Me.DataField.Trim) Then
                            Me.XMLIndex = myPage.XMLDocIndex.IndexOf(Me.DataField.Trim)
                        Else
                            Me.XMLIndex = myPage.XMLDocIndex.Add(Me.DataField.Trim)
                            myPage.XMLDocuments.Add(xml)
                        End If

                        Dim schema As String = act.XmlFields(fieldname).Schema
                        Dim meta As String = act.XmlFields(fieldname).MetaData
                        typeName = CommonFunctions.CheckMetaType(meta)

                        If xml = "" Then
                            If meta.Trim.Length = 0 Then
                                myPage.XMLDocuments(Me.XMLIndex) = CommonFunctions.BuildEmptyXML(schema)
                            Else
                                myPage.XMLDocuments(Me.XMLIndex) = meta
                            End If
                        End If
                        value = CommonFunctions.GetSingleValueFromXML(CStr(myPage.XMLDocuments(Me.XMLIndex)), Me.DataXPath, Me.XmlTargetNamespace)
                    End If

                ' Only Folio is handled for the PROC prefix; any other field name leaves value as
                ' Nothing.
                Case "PROC"
                    'folio
                    Select Case fieldname
                        Case "Folio"
                            If Not proc Is Nothing Then
                                value = proc.Folio
                            End If
                    End Select
            End Select
        End If

        ' Nothing means no value was resolved, and the current visibility is kept.
        If value Is Nothing Then Exit Sub

        ' Values such as 1 or Yes hide the panel. Both branches set Visible the same way, and a
        ' disabled panel ends up disabled again.
        If Me.Enabled Then
            Select Case value.ToUpper
                Case "TRUE"
                    Me.Visible = True
                Case Else
                    Me.Visible = False
            End Select
        Else
            Me.Enabled = True
            Select Case value.ToUpper
                Case "TRUE"
                    Me.Visible = True
                Case Else
                    Me.Visible = False
            End Select
            Me.Enabled = False
        End If

    End Sub

#End Region

End Class
