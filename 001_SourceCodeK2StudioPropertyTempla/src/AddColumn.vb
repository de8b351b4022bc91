' Dialog for defining a named XML data grid field as an ordered list of columns, each with a name
' and a data type, and for turning that list into an XSD string. In edit mode (Add False), the
' Load handler fills lstColumns from the Schema property through LoadXSDTree and ReadXSDElement;
' in add mode the list starts empty. The add, delete, up and down buttons edit lstColumns, and the
' selection handler enables only the moves that fit the selected row. On OK, SaveData checks the
' name against the caller's oListView, then writes the name, the BuildXSDSchema output and Y/N
' flags into oListViewItem (add) or oListViewEditItem (edit). The caller must therefore set those
' fields and the properties before showing the form.
Imports System
Imports System.Text
Imports System.Xml
Imports System.Xml.Schema
Imports System.IO
Imports System.Data
Imports System.Xml.XPath
Imports System.Windows.Forms
Imports SourceCode.K2Utilities
Partial Public Class AddColumn
	Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

#Region "Declarations"
	Private _dataName As String
	Private _Schema As String
	Private _item As ListViewItem = New ListViewItem
	''' <summary>
	''' True when creating a new field, False when editing. It decides whether Schema is loaded on
	''' open and which list item SaveData fills.
	''' </summary>
	Private _add As Boolean
	Dim oXMLObject As XMLObject = New XMLObject
	Const TABCOUNT As Integer = Nothing
#End Region
#Region "Properties"
	Public Property DataName() As String
		Get
			Return _dataName
		End Get
		Set(ByVal Value As String)
			_dataName = Value
		End Set
	End Property
	Public Property Schema() As String
		Get
			Return _Schema
		End Get
		Set(ByVal Value As String)
			_Schema = Value
		End Set
	End Property
	Public Property Item() As ListViewItem
		Get
			Return _item
		End Get
		Set(ByVal Value As ListViewItem)
			_item = Value
		End Set
	End Property
	Public Property Add() As Boolean
		Get
			Return _add
		End Get
		Set(ByVal Value As Boolean)
			_add = Value
		End Set
	End Property
#End Region
#Region "Command Events"
	Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
		' CheckDuplicates must pass first; after that a blank entry is silently ignored, while a
		' duplicate name shows a message instead.
		If CheckDuplicates() Then
			' Nothing compares as zero for an Integer, so this only checks that the trimmed text
			' is not empty.
			If txtItem.Text.Trim.Length > Nothing Then
				Dim NewColumn As New AddColumn
				oListItem = lstColumns.Items.Add(txtItem.Text.Trim)
				' The type comes from the combo's current selection, which relies on the Load
				' handler having set SelectedIndex.
				oListItem.SubItems.Add(cboType.Items(cboType.SelectedIndex).ToString)
				txtItem.Text = ""
			End If
		Else
			MsgBox("A Columns with the the selected name already exists in the list. Please select another name.", MsgBoxStyle.Information, "K2.net Studio")
		End If
		' Focus and selection return to the entry box after either outcome, so the next name can
		' be typed over the old one.
		txtItem.Select()
		txtItem.SelectAll()
	End Sub
	Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
		If lstColumns.SelectedIndices.Count > Nothing Then
			' The index is kept so a neighbour can be reselected after removal. With three rows,
			' deleting index 2 selects index 1, and deleting index 0 selects the new index 0.
			Dim iOldIndex As Integer = lstColumns.SelectedIndices(Nothing)
			oListItem = lstColumns.Items(lstColumns.SelectedIndices(Nothing))
			lstColumns.Items.Remove(oListItem)
			lstColumns.Refresh()
			If lstColumns.Items.Count > Nothing Then
				If iOldIndex <= (lstColumns.Items.Count - 1) Then
					lstColumns.Items(iOldIndex).Selected = True
					lstColumns.Focus()
				Else
					lstColumns.Items(iOldIndex - 1).Selected = True
					lstColumns.Focus()
				End If
			End If
		End If
	End Sub
	Private Sub cmdUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUp.Click
		Try
			' SelectedIndices(Nothing) reads the first selected index, and the Catch reports the
			' exception thrown when nothing is selected. The row is moved by removing it and
			' reinserting it one place earlier.
			Dim iIndex As Integer = lstColumns.SelectedIndices(Nothing)
			Dim oObject As Object
			If iIndex >= Nothing Then
				oObject = lstColumns.Items(iIndex)
				lstColumns.Items.RemoveAt(iIndex)
				iIndex -= 1
				lstColumns.Items.Insert(iIndex, oObject)
				lstColumns.Items(iIndex).Selected = True
				lstColumns.Focus()
			End If
		Catch cpError As Exception
			MsgBox(cpError.Message, MsgBoxStyle.Information, "K2.net Studio")
		End Try
	End Sub
	Private Sub cmdDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDown.Click
		Try
			' Mirrors the Up handler, reinserting one place later. Inserting past the end throws,
			' and the Catch reports it.
			Dim iIndex As Integer = lstColumns.SelectedIndices(Nothing)
			If iIndex >= Nothing Then
				oListItem = lstColumns.Items(iIndex)
				lstColumns.Items.RemoveAt(iIndex)
				iIndex += 1
				lstColumns.Items.Insert(iIndex, oListItem)
				lstColumns.Items(iIndex).Selected = True
				lstColumns.Focus()
			End If
		Catch cpError As Exception
			MsgBox(cpError.Message, MsgBoxStyle.Information, "K2.net Studio")
		End Try
	End Sub
	Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
		DialogResult = System.Windows.Forms.DialogResult.Cancel
		Close()
	End Sub
	Private Sub AddColumn_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Headers are added before any rows are loaded, so each row's type subitem shows under
		' Data Type.
		lstColumns.Columns.Add("Column Name", 220, HorizontalAlignment.Left)
		lstColumns.Columns.Add("Data Type", 100, HorizontalAlignment.Left)
		' Only in edit mode are the existing name and columns restored from the passed-in values.
		If Add = False Then
			Try
				txtName.Text = DataName
				LoadXSDTree(Schema)
			Catch cpError As Exception
				MsgBox(cpError.Message, MsgBoxStyle.Information, "K2.net Studio")
			End Try
		End If
		' This runs after loading, so cmdAdd always has a type to read. Index 6 needs the combo to
		' hold at least seven entries.
		cboType.SelectedIndex = 6
	End Sub
	Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
		Dim retVal As Boolean
		retVal = SaveData()
		If retVal Then
			DialogResult = System.Windows.Forms.DialogResult.OK
			Close()
		End If
	End Sub
#End Region
#Region "Functions"
	Public oListViewItem As New ListViewItem
	Public oListViewEditItem As ListViewItem
#Region "Schema Load/Save Routines"
	''' <summary>
	''' Walks the top-level elements of the parsed schema to find K2DataGridRoot, the root that
	''' BuildXSDSchema writes. Each element in that root's sequence is handed to ReadXSDElement,
	''' which adds the actual column rows.
	''' </summary>
	Public Function LoadXSDTree(ByVal XSDString As String)
		Dim oXSDElement, oXSDParentElement As XmlSchemaElement
		Dim oXSDSequence As XmlSchemaSequence
		Dim oSchema As XmlSchema
		Dim theBuilder As StringBuilder = New StringBuilder
		Dim XSDRoot As String = ""
		Dim SchemaReader As StringReader = New StringReader(XSDString)
		' Parsing sits outside the Try, so malformed XSD is reported by the Load handler's catch
		' instead. With no validation handler, schema errors are raised as exceptions.
		oSchema = XmlSchema.Read(SchemaReader, Nothing)
		Try
			Dim oXSDObjectEnumerator As XmlSchemaObjectEnumerator = oSchema.Items.GetEnumerator
			While oXSDObjectEnumerator.MoveNext
				' Every top-level item is cast to an element, so any other kind of schema item
				' throws and ends the scan with a message.
				oXSDParentElement = CType(oXSDObjectEnumerator.Current, XmlSchemaElement)
				If oXSDParentElement.Name.Trim = "K2DataGridRoot" Then
					Dim oComplexType As XmlSchemaComplexType = CType(oXSDParentElement.SchemaType, XmlSchemaComplexType)
					If TypeOf oComplexType.Particle Is XmlSchemaSequence Then
						oXSDSequence = CType(oComplexType.Particle, XmlSchemaSequence)
						Dim oXSDSequenceEnumerator As XmlSchemaObjectEnumerator = oXSDSequence.Items.GetEnumerator
						While oXSDSequenceEnumerator.MoveNext
							oXSDElement = CType(oXSDSequenceEnumerator.Current, XmlSchemaElement)
							ReadXSDElement(oXSDElement)
						End While
					End If
				End If
			End While
		Catch cpError As Exception
			MsgBox(cpError.Message, MsgBoxStyle.Information, "K2.net Studio")
		End Try
	End Function
	''' <summary>
	''' Adds one list row for each element in this element's inner sequence, using the element name
	''' and the local part of its type name. So xs:decimal loads back as decimal, and Unit_Price
	''' keeps its underscore. An element without a complex type holding a sequence adds nothing.
	''' </summary>
	Public Function ReadXSDElement(ByVal oElement As XmlSchemaElement) As String
		If TypeOf oElement.SchemaType Is XmlSchemaComplexType Then
			Dim oComplexType As XmlSchemaComplexType = CType(oElement.SchemaType, XmlSchemaComplexType)
			If TypeOf oComplexType.Particle Is XmlSchemaSequence Then
				Dim oXSDSequence As XmlSchemaSequence = CType(oComplexType.Particle, XmlSchemaSequence)
				Dim oObject As XmlSchemaObject
				Dim oColumn As XmlSchemaElement
				Dim oXSDSequenceEnumerator As XmlSchemaObjectEnumerator = oXSDSequence.Items.GetEnumerator
				While oXSDSequenceEnumerator.MoveNext
					oObject = oXSDSequenceEnumerator.Current
					oColumn = CType(oObject, XmlSchemaElement)
					oListItem = lstColumns.Items.Add(oColumn.Name)
					oListItem.SubItems.Add(oColumn.SchemaTypeName.Name)
				End While
			End If
		End If
	End Function
#End Region
#Region "Passed In Data"
	''' <summary>
	''' This is the caller's list of existing fields. ValidateData iterates it, so it must be set
	''' before OK is pressed.
	''' </summary>
	Public oListView As ListView
	Private oListItem As ListViewItem
	Private oCollection As New Collection
	''' <summary>
	''' Requires a non-empty name and at least one column, and rejects a name that matches an
	''' existing field after trimming and ignoring case. For example, adding "orders " when "Orders"
	''' exists fails, but editing "Orders" and keeping its name passes.
	''' </summary>
	Private Function ValidateData(ByVal strName As String) As Boolean
		Dim oColumn As ListViewItem
		Dim oEditColumn As ListViewItem
		Dim strText As String = ""
		If Add = False Then
			' In edit mode this is the text of the last selected item in the caller's list, which
			' is the field being edited, so its own name is not treated as a clash.
			For Each oEditColumn In oListView.SelectedItems
				strText = oEditColumn.Text
			Next
		End If
		If txtName.Text.Length = Nothing Then
			MsgBox("Please enter a name.", MsgBoxStyle.OKOnly, "K2.net Studio")
			txtName.Focus()
			Return False
		End If
		If lstColumns.Items.Count = Nothing Then
			MsgBox("Please add columns.", MsgBoxStyle.OKOnly, "K2.net Studio")
			txtItem.Focus()
			Return False
		End If
		For Each oColumn In Me.oListView.Items
			If oColumn.Text.Trim.ToLower = strName.Trim.ToLower And Not strName.Trim.ToLower = strText.Trim.ToLower Then
				MsgBox("XML Field with this name already exists. Please select a new name.", MsgBoxStyle.Information, "K2.net Studio")
				Return False
			End If
		Next
		Return True
	End Function
	''' <summary>
	''' Returns True only after a successful save, which also closes the dialog. A failed validation
	''' falls through and returns the default False, so cmdOK leaves the form open.
	''' </summary>
	Private Function SaveData() As Boolean
		Try
			If ValidateData(txtName.Text) Then
				If Add Then
					oListViewItem.Text = txtName.Text
					Try
						' The subitem order must match the edit branch: 1 schema, 2 empty, 3
						' hidden, 4 audit trail, 5 data on demand, followed by a trailing empty
						' subitem.
						oListViewItem.SubItems.Add(BuildXSDSchema)
						oListViewItem.SubItems.Add("")
						If chkHiddenField.Checked Then
							oListViewItem.SubItems.Add("Y")
						Else
							oListViewItem.SubItems.Add("N")
						End If
						If chkAuditTrail.Checked Then
							oListViewItem.SubItems.Add("Y")
						Else
							oListViewItem.SubItems.Add("N")
						End If
                        If chkDataOnDemand.Checked Then
                            oListViewItem.SubItems.Add("Y")
                        Else
                            oListViewItem.SubItems.Add("N")
                        End If
                        oListViewItem.SubItems.Add("")
					Catch cpError As Exception
						MsgBox(cpError.Message, MsgBoxStyle.Information, "K2.net Studio")
					End Try
				Else
					' SubItems(0) is the item's own text, so these indices line up with the order
					' used in the add branch.
					oListViewEditItem.SubItems(0).Text = txtName.Text
					oListViewEditItem.SubItems(1).Text = Trim(BuildXSDSchema)
					oListViewEditItem.SubItems(2).Text = ""
					If chkHiddenField.Checked Then
						oListViewEditItem.SubItems(3).Text = "Y"
					Else
						oListViewEditItem.SubItems(3).Text = "N"
					End If
					If chkAuditTrail.Checked Then
						oListViewEditItem.SubItems(4).Text = "Y"
					Else
						oListViewEditItem.SubItems(4).Text = "N"
					End If

                    If chkDataOnDemand.Checked Then
                        oListViewEditItem.SubItems(5).Text = "Y"
                    Else
                        oListViewEditItem.SubItems(5).Text = "N"
                    End If
				End If
				DialogResult = System.Windows.Forms.DialogResult.OK
				Close()
				Return True
			End If
		Catch cpError As Exception
			MsgBox(cpError.Message, MsgBoxStyle.Information, "K2.net Studio")
			Return False
		End Try
	End Function
	''' <summary>
	''' Returns False when any row's text equals the trimmed entry, ignoring case. Row texts are not
	''' trimmed here, but cmdAdd only ever stores trimmed names.
	''' </summary>
	Private Function CheckDuplicates() As Boolean
		Dim x As Integer
		Dim cl As New AddColumn
		For x = 0 To lstColumns.Items.Count - 1
			If lstColumns.Items.Item(x).Text.ToUpper = txtItem.Text.Trim.ToUpper Then
				Return False
			End If
		Next
		Return True
	End Function
#End Region
#Region "New Routines"
	''' <summary>
	''' While the entry box has focus, Enter adds a column; once focus leaves, Enter triggers OK
	''' again.
	''' </summary>
	Private Sub txtItem_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtItem.Enter
		AcceptButton = cmdAdd
	End Sub
	Private Sub txtItem_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtItem.Leave
		AcceptButton = cmdOK
	End Sub
	''' <summary>
	''' Emits a fixed K2DataGridRoot/Item wrapper with one optional element per list row. Spaces in
	''' names become underscores and the type is lower-cased with an xs: prefix, so a row "Unit
	''' Price" with type "Decimal" becomes name="Unit_Price" type="xs:decimal" minOccurs="0". This
	''' is the structure LoadXSDTree expects to read back.
	''' </summary>
	Public Function BuildXSDSchema() As String
		Dim mainString As StringBuilder = New StringBuilder
		Dim x As Integer
		mainString.Append("<xs:schema id=""DataGrid"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:msdata=""urn:schemas-microsoft-com:xml-msdata"" attributeFormDefault=""qualified"" elementFormDefault=""qualified"">" & vbCrLf)
		' The leading spaces give each nesting level one more space of indentation; they do not
		' affect parsing.
		mainString.Append(" "c, 1)
		mainString.Append("<xs:element name=""K2DataGridRoot"">" & vbCrLf)
		mainString.Append(" "c, 2)
		mainString.Append("<xs:complexType>" & vbCrLf)
		mainString.Append(" "c, 3)
		mainString.Append("<xs:sequence>" & vbCrLf)
		mainString.Append(" "c, 4)
		mainString.Append("<xs:element name=""Item"">" & vbCrLf)
		mainString.Append(" "c, 5)
		mainString.Append("<xs:complexType>" & vbCrLf)
		mainString.Append(" "c, 6)
		mainString.Append("<xs:sequence>" & vbCrLf)
		For x = 0 To lstColumns.Items.Count - 1
			mainString.Append(" "c, 7)
			mainString.Append("<xs:element name=""" & Replace(lstColumns.Items(x).Text, " ", "_") & """ type=""xs:" & lstColumns.Items(x).SubItems.Item(1).Text.ToLower & """ minOccurs=""0""/>" & vbCrLf)
		Next
		mainString.Append(" "c, 6)
		mainString.Append("</xs:sequence>" & vbCrLf)
		mainString.Append(" "c, 5)
		mainString.Append("</xs:complexType>" & vbCrLf)
		mainString.Append(" "c, 4)
		mainString.Append("</xs:element>" & vbCrLf)
		mainString.Append(" "c, 3)
		mainString.Append("</xs:sequence>" & vbCrLf)
		mainString.Append(" "c, 2)
		mainString.Append("</xs:complexType>" & vbCrLf)
		mainString.Append(" "c, 1)
		mainString.Append("</xs:element>" & vbCrLf)
		mainString.Append("</xs:schema>")
		Return mainString.ToString
	End Function
	''' <summary>
	''' Up is enabled for every row but the first and Down for every row but the last; with a single
	''' row both stay disabled. Clearing the selection leaves the buttons unchanged.
	''' </summary>
	Private Sub lstColumns_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstColumns.SelectedIndexChanged
		If lstColumns.SelectedIndices.Count > Nothing Then
			Dim iIndex As Integer = lstColumns.SelectedIndices(Nothing)
			cmdUp.Enabled = False
			cmdDown.Enabled = False
			cmdDelete.Enabled = True
			If lstColumns.Items.Count > 1 Then
				If iIndex = Nothing Then
					cmdDown.Enabled = True
				ElseIf iIndex = lstColumns.Items.Count - 1 Then
					cmdUp.Enabled = True
				Else
					cmdUp.Enabled = True
					cmdDown.Enabled = True
				End If
			End If
		End If
	End Sub
#End Region
#End Region
End Class
