' Copies K2 data fields and XML fields that a user has checked in a tree view into a target
' process or activity, or appends them as rows to a list view. A constructor records the target
' and loads its existing fields into hashtables keyed by lowercase name. ValidateSelectedFields
' then walks the checked tree nodes into temporary tables. ValidateFieldsToBeImported resolves
' name clashes with the target, asking the user for new names, and fills the final import tables.
' AddFields writes only what is in those final tables, so validation has to run before it.
' GetImportProcess finds a source process by project, folder and name, and GetProcessActivies
' lists the activities of that process.
Imports System.Collections
Imports K2Studio
Imports System.Windows.Forms
Imports System.xml
Imports System.Data

Public Class DataFieldImportObject
    ''' <summary>
    ''' When True, imported fields are written into the K2 process or activity objects; when False,
    ''' they are appended as rows of pListView.
    ''' </summary>
    Private pFromDataBrowser As Boolean = False
    Private pListView As ListView
    ''' <summary>
    ''' Loop counter shared by both constructors.
    ''' </summary>
    Private i As Integer
    ''' <summary>
    ''' Fields that already exist at the target, keyed by lowercase name so that clash checks ignore
    ''' case. Values are K2 field objects when read from the data browser, or
    ''' DataFieldObject/XMLFieldObject when read back from list view rows.
    ''' </summary>
    Private CurrentDataFields As New Hashtable
    Private CurrentXMLFields As New Hashtable
    ''' <summary>
    ''' Final set written by AddFields, keyed by lowercase name. It is filled only by
    ''' ValidateFieldsToBeImported, after any renames.
    ''' </summary>
    Private DataFieldsToBeImported As New Hashtable
    Private XMLFieldsToBeImported As New Hashtable
    ''' <summary>
    ''' Checked tree fields gathered by PopulateTempHashTable, held here before any clash with the
    ''' target's names is resolved.
    ''' </summary>
    Private TempDataFieldstoBeImported As New Hashtable
    Private TempXMLFieldstoBeImported As New Hashtable

    ''' <summary>
    ''' Chooses which field kinds the constructors load and AddFields writes. XMLFieldControl equals
    ''' XMLFields (2), so every Select Case here takes the XML branch for it.
    ''' </summary>
    Public Enum DataImportType
        DataFields = 1
        XMLFields = 2
        BothFields = 3
        XMLFieldControl = XMLFields
    End Enum

    Public ImportType As DataImportType
    Public CopyInitialValues As Boolean = False
    Public K2CurrentProcess As Process
    Public K2CurrentActivity As Activity
    Public ImportProcess As Process
    Public ImportActivity As Process
    Public UseActivityFields As Boolean = False

    ''' <summary>
    ''' Targets a process. From the data browser, existing names come from the process collections.
    ''' Otherwise they are parsed from list view rows, and BothFields then loads nothing.
    ''' Hashtable.Add throws if two existing fields share a lowercase name, for example "Amount" and
    ''' "amount".
    ''' </summary>
    Sub New(ByVal Process As K2Studio.Process, ByVal ImportType As DataImportType, ByVal FromDataBrowser As Boolean, Optional ByVal oListView As ListView = Nothing)
        Me.K2CurrentProcess = Process
        Me.ImportType = ImportType
        pFromDataBrowser = FromDataBrowser
        pListView = oListView
        If FromDataBrowser = True Then
            Select Case ImportType
                Case DataImportType.DataFields
                    For i = 0 To Me.K2CurrentProcess.DataFields.Count - 1
                        CurrentDataFields.Add(Me.K2CurrentProcess.DataFields(i).Name.ToString.ToLower, Me.K2CurrentProcess.DataFields.Item(i))
                    Next
                Case DataImportType.XMLFields
                    For i = 0 To Me.K2CurrentProcess.XmlFields.Count - 1
                        CurrentXMLFields.Add(Me.K2CurrentProcess.XmlFields(i).Name.ToString.ToLower, Me.K2CurrentProcess.XmlFields.Item(i))
                    Next
                Case DataImportType.BothFields
                    For i = 0 To Me.K2CurrentProcess.DataFields.Count - 1
                        CurrentDataFields.Add(Me.K2CurrentProcess.DataFields(i).Name.ToString.ToLower, Me.K2CurrentProcess.DataFields.Item(i))
                    Next
                    For i = 0 To Me.K2CurrentProcess.XmlFields.Count - 1
                        CurrentXMLFields.Add(Me.K2CurrentProcess.XmlFields(i).Name.ToString.ToLower, Me.K2CurrentProcess.XmlFields.Item(i))
                    Next
            End Select
        Else
            Select Case ImportType
                Case DataImportType.DataFields
                    CurrentDataFields = PopulateCurrentDataFields(oListView)
                Case DataImportType.XMLFields
                    CurrentXMLFields = PopulateCurrentXMLFields(oListView)
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Targets an activity. K2CurrentProcess is still set from Activity.Process so GetImportProcess
    ''' can reach the solution. A non-Nothing K2CurrentActivity is what later sends writes and clash
    ''' messages to the activity instead of the process.
    ''' </summary>
    Sub New(ByVal Activity As K2Studio.Activity, ByVal ImportType As DataImportType, ByVal FromDataBrowser As Boolean, Optional ByVal oListView As ListView = Nothing)
        Me.K2CurrentActivity = Activity
        Me.K2CurrentProcess = Activity.Process
        Me.ImportType = ImportType
        pFromDataBrowser = FromDataBrowser
        pListView = oListView
        If FromDataBrowser = True Then
            Select Case ImportType
                Case DataImportType.DataFields
                    For i = 0 To Me.K2CurrentActivity.DataFields.Count - 1
                        CurrentDataFields.Add(Me.K2CurrentActivity.DataFields(i).Name.ToString.ToLower, Me.K2CurrentActivity.DataFields.Item(i))
                    Next
                Case DataImportType.XMLFields
                    For i = 0 To Me.K2CurrentActivity.XmlFields.Count - 1
                        CurrentXMLFields.Add(Me.K2CurrentActivity.XmlFields(i).Name.ToString.ToLower, Me.K2CurrentActivity.XmlFields.Item(i))
                    Next
                Case DataImportType.BothFields
                    For i = 0 To Me.K2CurrentActivity.DataFields.Count - 1
                        CurrentDataFields.Add(Me.K2CurrentActivity.DataFields(i).Name.ToString.ToLower, Me.K2CurrentActivity.DataFields.Item(i))
                    Next
                    For i = 0 To Me.K2CurrentActivity.XmlFields.Count - 1
                        CurrentXMLFields.Add(Me.K2CurrentActivity.XmlFields(i).Name.ToString.ToLower, Me.K2CurrentActivity.XmlFields.Item(i))
                    Next
            End Select
        Else
            Select Case ImportType
                Case DataImportType.DataFields
                    CurrentDataFields = PopulateCurrentDataFields(oListView)
                Case DataImportType.XMLFields
                    CurrentXMLFields = PopulateCurrentXMLFields(oListView)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' For BothFields, data fields are written first. If that step returns False, XML fields are
    ''' not attempted.
    ''' </summary>
    Public Function AddFields() As Boolean
        Select Case ImportType
            Case DataImportType.DataFields
                Return AddDataFields()
            Case DataImportType.XMLFields
                Return AddXMLFields()
            Case DataImportType.BothFields
                Dim retVal As Boolean
                retVal = AddDataFields()
                If retVal = False Then Return retVal
                Return AddXMLFields()
        End Select
    End Function

    Private Function AddDataFields() As Boolean
        Try
            ' In data-browser mode the write goes to the activity when one was given, otherwise to
            ' the process.
            If pFromDataBrowser = True Then
                If Not IsNothing(K2CurrentActivity) Then
                    Return AddDataFields(Me.K2CurrentActivity)
                Else
                    Return AddDataFields(Me.K2CurrentProcess)
                End If
            Else
                Dim oDataField As DictionaryEntry

                ' Each row's columns are name, type text, value, metadata, then Y/N flags for
                ' hidden, audit and on-demand. This is the same order PopulateCurrentDataFields
                ' reads back.
                For Each oDataField In DataFieldsToBeImported
                    Dim oItem As ListViewItem = Me.pListView.Items.Add(oDataField.Value.Name.ToString.Trim)
                    ' The type text written here is converted back by GetK2DataType when the rows
                    ' are reparsed.
                    oItem.SubItems.Add(GetK2DataTypeString(oDataField.Value.Type))
                    Dim oDataType As EnumDataType = oDataField.Value.Type
                    If Me.CopyInitialValues = True Then
                        Select Case oDataType
                            Case EnumDataType.dtBinary
                                oItem.SubItems.Add("")
                            Case EnumDataType.dtDate
                                ' A value equal to this literal string is shown blank, as is any
                                ' value that IsDate rejects.
                                If oDataField.Value.Value = "#12/30/1899#" Then
                                    oItem.SubItems.Add("")
                                Else
                                    If IsDate(oDataField.Value.Value) Then
                                        Dim oDate As Date = oDataField.Value.Value
                                        ' Date part and 12-hour time with AM/PM, e.g. 5 March 2004
                                        ' 14:07:09 becomes "05 Mar 2004 02:07:09 PM".
                                        oItem.SubItems.Add(Format(oDate.Date, "dd MMM yyyy") & " " & Format(oDate, "hh:mm:ss tt"))
                                    Else
                                        oItem.SubItems.Add("")
                                    End If
                                End If
                            Case Else
                                oItem.SubItems.Add(oDataField.Value.Value)
                        End Select
                    Else
                        ' Without copying, the value column gets a type default: "False" for
                        ' Boolean, "0" for the numeric types, blank for date, string and binary.
                        ' Types not listed add no value sub-item.
                        Select Case oDataType
                            Case EnumDataType.dtBoolean
                                oItem.SubItems.Add("False")
                            Case EnumDataType.dtDate, EnumDataType.dtString, EnumDataType.dtBinary
                                oItem.SubItems.Add("")
                            Case EnumDataType.dtDecimal, EnumDataType.dtDouble, EnumDataType.dtInteger, EnumDataType.dtLong
                                oItem.SubItems.Add(CStr(0))
                        End Select
                    End If
                    oItem.SubItems.Add(oDataField.Value.MetaData)
                    If oDataField.Value.Hidden = True Then
                        oItem.SubItems.Add("Y")
                    Else
                        oItem.SubItems.Add("N")
                    End If
                    If oDataField.Value.Audit = True Then
                        oItem.SubItems.Add("Y")
                    Else
                        oItem.SubItems.Add("N")
                    End If
                    If oDataField.Value.DataOnDemand = True Then
                        oItem.SubItems.Add("Y")
                    Else
                        oItem.SubItems.Add("N")
                    End If
                Next
            End If
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Each entry becomes a new field in the activity under its trimmed name. Value is copied only
    ''' when CopyInitialValues is set. On an exception the message is shown and False returned, and
    ''' fields added before the failure stay in the collection.
    ''' </summary>
    Private Function AddDataFields(ByVal oActivity As K2Studio.Activity) As Boolean
        Try
            Dim oDataField As DictionaryEntry
            For Each oDataField In Me.DataFieldsToBeImported
                Dim dfNew As K2Studio.DataField
                dfNew = oActivity.DataFields.Add(oDataField.Value.Name.ToString.Trim)
                dfNew.Type = oDataField.Value.Type
                dfNew.MetaData = oDataField.Value.MetaData
                If Me.CopyInitialValues = True Then _
                    dfNew.Value = oDataField.Value.Value
                dfNew.Hidden = oDataField.Value.Hidden
                dfNew.Audit = oDataField.Value.Audit
                dfNew.OnDemand = oDataField.Value.DataOnDemand
            Next
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same copy as the activity overload, but into the process's DataFields collection.
    ''' </summary>
    Private Function AddDataFields(ByVal oProcess As K2Studio.Process) As Boolean
        Try
            Dim oDataField As DictionaryEntry
            For Each oDataField In Me.DataFieldsToBeImported
                Dim dfNew As K2Studio.DataField
                dfNew = oProcess.DataFields.Add(oDataField.Value.Name.ToString.Trim)
                dfNew.Type = oDataField.Value.Type
                dfNew.MetaData = oDataField.Value.MetaData
                If Me.CopyInitialValues = True Then _
                    dfNew.Value = oDataField.Value.Value
                dfNew.Hidden = oDataField.Value.Hidden
                dfNew.Audit = oDataField.Value.Audit
                dfNew.OnDemand = oDataField.Value.DataOnDemand
            Next
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' XML counterpart of AddDataFields. XML rows have no value column, so CopyInitialValues has no
    ''' effect here.
    ''' </summary>
    Public Function AddXMLFields() As Boolean
        Try
            If pFromDataBrowser = True Then
                If Not IsNothing(K2CurrentActivity) Then
                    Return AddXMLFields(Me.K2CurrentActivity)
                Else
                    Return AddXMLFields(K2CurrentProcess)
                End If
            Else
                Dim oXMLField As DictionaryEntry
                For Each oXMLField In XMLFieldsToBeImported
                    ' Columns are name, schema, metadata, Y/N hidden, audit, on-demand, then XSL.
                    ' This matches the indexes PopulateCurrentXMLFields reads.
                    Dim oItem As ListViewItem = Me.pListView.Items.Add(oXMLField.Value.Name.ToString.Trim)
                    oItem.SubItems.Add(oXMLField.Value.Schema)
                    oItem.SubItems.Add(oXMLField.Value.MetaData)
                    If oXMLField.Value.Hidden = True Then
                        oItem.SubItems.Add("Y")
                    Else
                        oItem.SubItems.Add("N")
                    End If
                    If oXMLField.Value.Audit = True Then
                        oItem.SubItems.Add("Y")
                    Else
                        oItem.SubItems.Add("N")
                    End If
                    If oXMLField.Value.DataOnDemand = True Then
                        oItem.SubItems.Add("Y")
                    Else
                        oItem.SubItems.Add("N")
                    End If
                    oItem.SubItems.Add(oXMLField.Value.Xsl)
                Next
            End If
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Each selected XML field becomes a new field in the activity with schema, metadata, flags and
    ''' XSL copied across.
    ''' </summary>
    Public Function AddXMLFields(ByVal oActivity As K2Studio.Activity) As Boolean
        Try
            Dim oXMLField As DictionaryEntry
            For Each oXMLField In XMLFieldsToBeImported
                Dim dfNew As XmlField
                dfNew = oActivity.XmlFields.Add(oXMLField.Value.Name.ToString.Trim)
                dfNew.Schema = oXMLField.Value.Schema
                dfNew.MetaData = oXMLField.Value.MetaData
                dfNew.Hidden = oXMLField.Value.Hidden
                dfNew.Audit = oXMLField.Value.Audit
                dfNew.OnDemand = oXMLField.Value.DataOnDemand
                dfNew.Xsl = oXMLField.Value.Xsl
            Next
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same as the activity overload, but into the process's XmlFields collection.
    ''' </summary>
    Public Function AddXMLFields(ByVal oProcess As K2Studio.Process) As Boolean
        Try
            Dim oXMLField As DictionaryEntry
            For Each oXMLField In XMLFieldsToBeImported
                Dim dfNew As XmlField
                dfNew = oProcess.XmlFields.Add(oXMLField.Value.Name.ToString.Trim)
                dfNew.Schema = oXMLField.Value.Schema
                dfNew.MetaData = oXMLField.Value.MetaData
                dfNew.Hidden = oXMLField.Value.Hidden
                dfNew.Audit = oXMLField.Value.Audit
                dfNew.OnDemand = oXMLField.Value.DataOnDemand
                dfNew.Xsl = oXMLField.Value.Xsl
            Next
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds DataFieldObject entries from list view rows, using sub-item indexes 1 to 6 for
    ''' type, value, metadata, hidden, audit and on-demand. A Nothing list view gives an empty
    ''' table. On an exception, such as a missing column or a duplicate lowercase name, the message
    ''' is shown and the function returns Nothing.
    ''' </summary>
    Public Function PopulateCurrentDataFields(ByVal oListView As ListView) As Hashtable
        Try
            Dim oDataFields As New Hashtable
            If Not IsNothing(oListView) Then
                Dim oItem As ListViewItem
                Dim oDataField As DataFieldObject
                For Each oItem In oListView.Items
                    oDataField = New DataFieldObject
                    With oDataField
                        .Name = oItem.Text.Trim
                        .Type = GetK2DataType(oItem.SubItems(1).Text)
                        .Value = oItem.SubItems(2).Text
                        .MetaData = oItem.SubItems(3).Text
                        ' Only "Y", after trimming and ignoring case, counts as True; any other
                        ' text is False.
                        If oItem.SubItems(4).Text.Trim.ToUpper = "Y" Then
                            .Hidden = True
                        Else
                            .Hidden = False
                        End If
                        If oItem.SubItems(5).Text.Trim.ToUpper = "Y" Then
                            .Audit = True
                        Else
                            .Audit = False
                        End If
                        If oItem.SubItems(6).Text.Trim.ToUpper = "Y" Then
                            .DataOnDemand = True
                        Else
                            .DataOnDemand = False
                        End If
                    End With
                    oDataFields.Add(oDataField.Name.ToString.ToLower, oDataField)
                Next
            End If
            Return oDataFields
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Function

    ''' <summary>
    ''' XML version of the row parser. Sub-items 1 to 6 are schema, metadata, hidden, audit,
    ''' on-demand and XSL.
    ''' </summary>
    Public Function PopulateCurrentXMLFields(ByVal oListView As ListView) As Hashtable
        Try
            Dim oXMLFields As New Hashtable
            If Not IsNothing(oListView) Then
                Dim oItem As ListViewItem
                Dim oXMLField As XMLFieldObject
                For Each oItem In oListView.Items
                    oXMLField = New XMLFieldObject
                    With oXMLField
                        .Name = oItem.Text.Trim
                        .Schema = oItem.SubItems(1).Text
                        .MetaData = oItem.SubItems(2).Text
                        If oItem.SubItems(3).Text.Trim.ToUpper = "Y" Then
                            .Hidden = True
                        Else
                            .Hidden = False
                        End If
                        If oItem.SubItems(4).Text.Trim.ToUpper = "Y" Then
                            .Audit = True
                        Else
                            .Audit = False
                        End If
                        If oItem.SubItems(5).Text.Trim.ToUpper = "Y" Then
                            .DataOnDemand = True
                        Else
                            .DataOnDemand = False
                        End If
                        .Xsl = oItem.SubItems(6).Text.Trim
                    End With
                    oXMLFields.Add(oXMLField.Name.Trim.ToLower, oXMLField)
                Next
            End If
            Return oXMLFields
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the selection can NOT be imported, the inverse of
    ''' ValidateFieldsToBeImported. If that call succeeds and returns True, this returns False. Only
    ''' the first root node and its descendants are walked, so the tree needs at least one root
    ''' node. Any exception also yields True.
    ''' </summary>
    Public Function ValidateSelectedFields(ByVal oTreeView As TreeView, ByRef ErrorMessage As String) As Boolean
        Try
            Dim GotError As Boolean = False
            TempDataFieldstoBeImported.Clear()
            TempXMLFieldstoBeImported.Clear()
            PopulateTempHashTable(oTreeView.Nodes(0), GotError, ErrorMessage)
            If GotError = True Then
                Return GotError
            Else
                Return (ValidateFieldsToBeImported(ErrorMessage) = False)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Depth-first walk that copies each checked field node into the temporary tables. GotError and
    ''' ErrorMessage are passed ByRef so every level of the recursion shares them.
    ''' </summary>
    Public Function PopulateTempHashTable(ByVal oParentNode As TreeNode, ByRef GotError As Boolean, ByRef ErrorMessage As String)
        Dim oNode As TreeNode
        ' Once a duplicate has set GotError, every later call returns at once, so the walk ends at
        ' the first clash.
        If GotError = True Then Return False
        ' An unchecked node adds nothing itself, but its children are still visited below.
        If oParentNode.Checked = True Then
            Try
                ' The Tag's type picks the target table; nodes whose Tag is neither field type are
                ' skipped.
                If TypeOf (oParentNode.Tag) Is K2Studio.DataField Then
                    Dim oDataField As New DataFieldObject
                    With oDataField
                        .Name = oParentNode.Tag.Name.ToString.Trim
                        .MetaData = oParentNode.Tag.MetaData
                        .Type = oParentNode.Tag.Type
                        .Value = oParentNode.Tag.Value
                        .Hidden = oParentNode.Tag.Hidden
                        .Audit = oParentNode.Tag.Audit
                        ' The K2 field's OnDemand property is stored as DataOnDemand on the copy.
                        .DataOnDemand = oParentNode.Tag.OnDemand
                    End With
                    TempDataFieldstoBeImported.Add(oDataField.Name.ToString.ToLower, oDataField)
                ElseIf TypeOf (oParentNode.Tag) Is K2Studio.XmlField Then
                    Dim oXMLField As New XMLFieldObject
                    With oXMLField
                        .Name = oParentNode.Tag.Name.ToString.Trim
                        .Schema = oParentNode.Tag.Schema
                        .MetaData = oParentNode.Tag.MetaData
                        .Hidden = oParentNode.Tag.Hidden
                        .Audit = oParentNode.Tag.Audit
                        .DataOnDemand = oParentNode.Tag.OnDemand
                        .Xsl = oParentNode.Tag.Xsl
                    End With
                    TempXMLFieldstoBeImported.Add(oXMLField.Name.ToString.ToLower, oXMLField)
                End If
            Catch ex As Exception
                ' Hashtable.Add throws ArgumentException on a duplicate key, which is spotted by
                ' the start of its message. Two checked fields whose names differ only in case
                ' also clash. The offending node is selected so the user can see it.
                If Left(ex.Message, 28) = "Item has already been added." Then
                    GotError = True
                    ErrorMessage = "The Field at " & oParentNode.FullPath & " has the same name as a previously selected datafield. Please correct to proceed."
                    oParentNode.TreeView.SelectedNode = oParentNode
                Else
                    ' Other errors record the message but leave GotError unset, so sibling nodes
                    ' are still walked. This node's children are skipped because of the Return.
                    ErrorMessage = ex.Message
                End If
                Return False
            End Try
        End If
        ' Children are visited in tree order.
        For Each oNode In oParentNode.Nodes
            PopulateTempHashTable(oNode, GotError, ErrorMessage)
        Next
    End Function

    ''' <summary>
    ''' Moves each temporary field into the final tables. When the target already has a field of
    ''' that name, the NewFieldName dialog asks for a new one. Returns True only if at least one
    ''' field ends up queued. A Cancel or Abort returns False with ErrorMessage left empty.
    ''' </summary>
    Public Function ValidateFieldsToBeImported(ByRef ErrorMessage As String)
        Dim frmFieldName As NewFieldName = Nothing
        Try
            ErrorMessage = ""
            ' Declared Object, so the .value.name accesses below are late-bound.
            Dim DFField, XMLField As Object

            frmFieldName = New NewFieldName
            ' Cleared so a repeated validation starts from the current selection only.
            DataFieldsToBeImported.Clear()
            XMLFieldsToBeImported.Clear()
            If TempDataFieldstoBeImported.Count > 0 Then
                For Each DFField In TempDataFieldstoBeImported
                    If Not IsNothing(CurrentDataFields(DFField.value.name.ToLower)) Then
                        If Not IsNothing(Me.K2CurrentActivity) Then
                            frmFieldName.lblMessageText.Text = "A Data Field you are importing already exists in the Current Activity with the same name. Please specify a new Name for the field to be imported."
                        Else
                            frmFieldName.lblMessageText.Text = "A Data Field you are importing already exists in the Current Process with the same name. Please specify a new Name for the field to be imported."
                        End If
                        frmFieldName.txtNewFieldName.Text = ""
                        frmFieldName.CurrentFields = CurrentDataFields
' Re-entry point after a failed add, so the dialog is shown again for the same field.
L1:                         frmFieldName.lblCurrentName.Text = DFField.value.name
                        frmFieldName.txtNewFieldName.Focus()
                        Select Case frmFieldName.ShowDialog
                            Case DialogResult.OK
                                Try
                                    ' Renaming changes the shared field object itself. Its key in
                                    ' the temporary table stays the old lowercase name.
                                    DFField.Value.Name = frmFieldName.ReturnName
                                    Me.DataFieldsToBeImported.Add(DFField.value.name.ToString.ToLower, DFField.value)
                                Catch ex As Exception
                                    ' The new name collides with a field already accepted for
                                    ' import, not with the target. The user is told, and the
                                    ' dialog reopens.
                                    If InStr(ex.Message(), "Item has already been added.") > 0 Then
                                        MsgBox("A field with the name: """ & frmFieldName.ReturnName & """ has already been added to the imported fields.", MsgBoxStyle.Information, "K2.net Studio")
                                    Else
                                        MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
                                    End If
                                    GoTo L1
                                End Try
                            ' Cancelling one rename abandons the whole validation.
                            Case DialogResult.Abort, DialogResult.Cancel
                                Return False
                            ' The field is left out of the import, and the loop moves on.
                            Case DialogResult.Retry, DialogResult.Ignore
                                ' DO NOTHING
                        End Select
                    Else
                        ' A field with no target clash can still collide with an earlier renamed
                        ' one. Add then throws, and the outer Catch returns False with the
                        ' exception text.
                        Me.DataFieldsToBeImported.Add(DFField.value.name.ToString.ToLower, DFField.value)
                    End If
                Next

            End If
            If TempXMLFieldstoBeImported.Count > 0 Then
                For Each XMLField In TempXMLFieldstoBeImported
                    ' XML version of the clash check. Here any add failure shows the raw exception
                    ' message and reopens the dialog.
                    If Not IsNothing(CurrentXMLFields(XMLField.value.name.ToLower)) Then
                        If Not IsNothing(Me.K2CurrentActivity) Then
                            frmFieldName.lblMessageText.Text = "An XML Field you are importing already exists in the Current Activity with the same name. Please specify a new Name for the field to be imported."
                        Else
                            frmFieldName.lblMessageText.Text = "An XML Field you are importing already exists in the Current Process with the same name. Please specify a new Name for the field to be imported."
                        End If
                        frmFieldName.txtNewFieldName.Text = ""
                        frmFieldName.CurrentFields = CurrentXMLFields
L2:                         frmFieldName.lblCurrentName.Text = XMLField.value.name
                        frmFieldName.txtNewFieldName.Focus()
                        Select Case frmFieldName.ShowDialog
                            Case DialogResult.OK
                                Try
                                    XMLField.Value.Name = frmFieldName.ReturnName
                                    XMLFieldsToBeImported.Add(XMLField.value.name.ToString.ToLower, XMLField.value)
                                Catch ex As Exception
                                    MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
                                    GoTo L2
                                End Try
                            Case DialogResult.Abort, DialogResult.Cancel
                                Return False
                            Case DialogResult.Retry, DialogResult.Ignore
                                ' DO NOTHING
                        End Select
                    Else
                        XMLFieldsToBeImported.Add(XMLField.value.name.ToString.ToLower, XMLField.value)
                    End If
                Next
            End If
            ' If every field was skipped, e.g. two clashing fields both answered with Ignore,
            ' nothing is queued and validation fails with this message.
            If DataFieldsToBeImported.Count = 0 And XMLFieldsToBeImported.Count = 0 Then
                ErrorMessage = "At least one field must be selected to continue."
                Return False
            End If
            Return True
        Catch ex As Exception
            ErrorMessage = ex.Message
            Return False
        Finally
            ' Runs on every exit, including the early Return False branches, so the dialog is
            ' always disposed.
            If Not IsNothing(frmFieldName) Then frmFieldName.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns the activity names of ImportProcess in collection order. The list is empty until
    ''' GetImportProcess has set ImportProcess. On an exception the message is shown and Nothing is
    ''' returned.
    ''' </summary>
    Public Function GetProcessActivies() As ArrayList
        Try
            Dim alNames As New ArrayList
            If Not IsNothing(Me.ImportProcess) Then
                Dim i As Integer
                For i = 0 To Me.ImportProcess.Activities.Count - 1
                    alNames.Add(Me.ImportProcess.Activities(i).Name)
                Next
            End If
            Return alNames
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Function

    ''' <summary>
    ''' Locates the source process through the solution of K2CurrentProcess, so that process must be
    ''' set. The project is taken by name, then the folder path is followed from the project's root
    ''' folder. A process found by name becomes ImportProcess.
    ''' </summary>
    Public Sub GetImportProcess(ByVal ProjectName As String, ByVal ProcessFolderName As String, ByVal ProcessName As String)
        Try
            Dim oProcess As Process
            Dim oProjFolder As ProcessFolder
            Dim oProject As Project = Me.K2CurrentProcess.Application.Solution.Projects(ProjectName)
            If Not IsNothing(oProject) Then
                ' A blank folder name means the process sits directly in the project's root
                ' folder.
                If ProcessFolderName.Trim.Length = 0 Then
                    oProjFolder = oProject.ProcessFolder
                Else
                    oProjFolder = oProject.ProcessFolder
                    ' A folder name without a backslash is not followed, so the root folder is
                    ' searched.
                    If InStr(ProcessFolderName, "\") <> 0 Then
                        Dim arrstring() As String
                        Dim FolderString1 As String
                        Dim i, j As Integer
                        ' Every segment except the last is walked. For example "A\B\" splits into
                        ' "A", "B" and "", upper bound 2, so the loop visits "A" then "B".
                        arrstring = ProcessFolderName.Split("\")
                        FolderString1 = ""
                        For i = 0 To arrstring.GetUpperBound(0) - 1
                            FolderString1 = arrstring.GetValue(i)
                            If FolderString1.Trim.Length > 0 Then
                                ' Matching is trimmed and case-insensitive. If no subfolder
                                ' matches, the current folder is kept and the next segment is
                                ' tried from there.
                                If oProjFolder.ProcessFolders.Count > 0 Then
                                    j = 0
                                    For j = 0 To oProjFolder.ProcessFolders.Count - 1
                                        If oProjFolder.ProcessFolders.Item(j).Name.Trim.ToLower = FolderString1.Trim.ToLower Then
                                            oProjFolder = oProjFolder.ProcessFolders.Item(j)
                                            Exit For
                                        End If
                                    Next
                                End If

                            Else
                                ' An empty segment ends the descent. A leading backslash, as in
                                ' "\A\", stops at the root at once.
                                Exit For
                            End If
                        Next
                    End If
                End If
                If Not IsNothing(oProjFolder) Then
                    ' If the lookup gives Nothing, ImportProcess keeps whatever value it already
                    ' had.
                    oProcess = oProjFolder.Processes.Item(ProcessName)
                    If Not IsNothing(oProcess) Then
                        Me.ImportProcess = oProcess
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub
End Class
