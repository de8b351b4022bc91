' Gives a radio button list that selects an item from a workflow value and later writes the
' selection back. Bind finds the process instance and activity instance in the supplied collection
' and resolves a string from DataField, including the shared XML cache on the K2SmartForm page. It
' then selects the matching item. GetData returns the selected value, or for XML fields stores it
' in the cached document at DataXPath and returns the whole document. XMLIndex, kept in ViewState,
' links this control to its cache entry, so Bind must have run for an XML field before GetData.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports SourceCode.K2ROM
Imports System.Drawing.Design
Imports System.ComponentModel

<ToolboxData("<K2:K2RadioButtonList runat=server></K2:K2RadioButtonList>"), DefaultProperty("DataField")> Public Class K2RadioButtonList
    Inherits System.Web.UI.WebControls.RadioButtonList

#Region "property variables"
    Private _dataField As String
    Private _dataXpath As String
    Private _xmlTargetNamespace As String
    Private _xmlIndex As Integer
#End Region

#Region "Properties"

    <Category("K2"), EditorAttribute(GetType(Design.K2DataFieldTypeEditor), GetType(Drawing.Design.UITypeEditor)), DefaultValue(""), Bindable(False), DesignOnly(True)> _
    Public Overloads Property DataField() As String
        Get
            ' An unset ViewState key gives Nothing, which is turned into an empty string so the
            ' Trim calls in Bind and GetData work.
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
            ' An unset key converts to 0, the first cached document.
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
    ''' The last ProcessInstance and the last ActivityInstanceDestination in Data are used; other
    ''' item types are ignored.
    ''' </summary>
    Public Sub Bind(ByVal Data As Collection)

        Dim myPage As K2SmartForm
        myPage = CType(Me.Page, K2SmartForm)

        'Iterate through the collection
        Dim proc As ProcessInstance
        Dim act As ActivityInstanceDestination
        Dim value As String
        Dim dataType As String
        Dim fieldname As String
        Dim typeName As String
        For Each obj As Object In Data
            If TypeOf (obj) Is ProcessInstance Then
                proc = CType(obj, ProcessInstance)
            ElseIf TypeOf (obj) Is ActivityInstanceDestination Then
                act = CType(obj, ActivityInstanceDestination)
            End If
        Next

        'Now bind the data to the controls
        'which one are we binding?
        If (Me.DataField.Trim.Length > 0) Then
            ' DataField must read Type:Field with at least one colon; for example,
            ' ACTDATA:Approved gives dataType ACTDATA and fieldname Approved.
            dataType = Me.DataField.Split(":"c)(0).Trim
            fieldname = Me.DataField.Split(":"c)(1).Trim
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

                        ' The key is shared with every other control on the page bound to the same
                        ' trimmed DataField. A panel and this list both bound to PROCXML:Order
                        ' therefore use one cached document, and only the first Bind appends it.
                        If myPage.XMLDocIndex.Contains(Me.DataField.Trim) Then
                            Me.XMLIndex = myPage.XMLDocIndex.IndexOf(Me.DataField.Trim)
                        Else
                            Me.XMLIndex = myPage.XMLDocIndex.Add(Me.DataField.Trim)
                            myPage.XMLDocuments.Add(xml)
                        End If

                        Dim schema As String = proc.XmlFields(fieldname).Schema
                        Dim meta As String = proc.XmlFields(fieldname).MetaData
                        typeName = CommonFunctions.CheckMetaType(meta)

                        ' With an empty field, the cached document is rebuilt on each Bind: from
                        ' the schema when MetaData is blank, otherwise from MetaData.
                        If xml = "" Then
                            If meta.Trim.Length = 0 Then
                                myPage.XMLDocuments(Me.XMLIndex) = CommonFunctions.BuildEmptyXML(schema)
                            Else
                                myPage.XMLDocuments(Me.XMLIndex) = meta
                            End If
                        End If
                        ' The value comes from the cached document, which may already hold edits
                        ' written by another control's GetData.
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

        ' Index 0 is the fallback, then the first item whose Value equals value wins. With item
        ' values A, B and C, a value of B selects index 1 and Z leaves index 0. VB's = treats
        ' Nothing as an empty string, so an unresolved value selects an item whose Value is empty.
        If Me.Enabled Then
            'check selected index and let first item be selected if databind value is wrong
            Me.SelectedIndex = 0
            Dim item As ListItem
            For Each item In Me.Items
                If item.Value = value Then
                    Me.SelectedIndex = Me.Items.IndexOf(item)
                    Exit For
                End If
            Next
        Else
            ' Same selection as above, with Enabled restored to False afterwards.
            Me.Enabled = True
            Me.SelectedIndex = 0
            For Each item As ListItem In Me.Items
                If item.Value = value Then
                    Me.SelectedIndex = Me.Items.IndexOf(item)
                    Exit For
                End If
            Next
            Me.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' Returns the selected value for PROCDATA, ACTDATA and PROC, or the updated XML document for
    ''' PROCXML and ACTXML. An empty DataField or unknown prefix falls through and returns Nothing.
    ''' SelectedItem is read directly, so an item must be selected.
    ''' </summary>
    Public Function GetData() As String

        Dim myPage As K2SmartForm
        myPage = CType(Me.Page, K2SmartForm)

        If Me.DataField.Trim.Length > 0 Then
            Dim dataType As String
            Dim fieldname As String
            dataType = Me.DataField.Split(":"c)(0).Trim
            fieldname = Me.DataField.Split(":"c)(1).Trim
            Select Case dataType.ToUpper
                Case "PROCDATA", "ACTDATA", "PROC"
                    Return CStr(Me.SelectedItem.Value)
                Case "PROCXML", "ACTXML"
                    ' The cached document is updated in place, so later controls sharing this
                    ' DataField see the change. Two lists bound to ACTXML:Order with different
                    ' DataXPath values each set their own value in the same document.
                    myPage.XMLDocuments(Me.XMLIndex) = CommonFunctions.SetSingleValueToXML(CStr(myPage.XMLDocuments(Me.XMLIndex)), Me.DataXPath, Me.XmlTargetNamespace, Me.SelectedItem.Value)
                    Return CStr(myPage.XMLDocuments(Me.XMLIndex))
            End Select
        End If

    End Function
#End Region

End Class
