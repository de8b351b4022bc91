' Provides a dialog that adds or edits one data field belonging to a K2Studio activity or process.
' A constructor takes the owner's DataFields collection and, when editing, looks up the field by
' name; then PopulateForm copies its settings into the controls. Choosing a type in cmbData runs
' SetInitialValue, which shows the one group of value controls that matches the type. On OK, the
' value is read from that group as a string and the name and value are checked by ValidateData.
' The field is then created if adding, its properties are written back, and the dialog closes with
' DialogResult.OK. The handlers share oDataFields, oDataField, CurrentName and bAdd.
Imports SourceCode.K2Utilities

Public Class DataFieldDetails

    ''' <summary>
    ''' The field being edited. When adding, it stays Nothing until OK, then holds the newly added
    ''' field, so the caller can read it after the dialog returns OK.
    ''' </summary>
    Public oDataField As K2Studio.DataField
    ''' <summary>
    ''' The owner's collection, used for the name lookup, for Add, and for the duplicate-name scan
    ''' in ValidateData.
    ''' </summary>
    Dim oDataFields As K2Studio.DataFields
    ''' <summary>
    ''' The field's name when the dialog opened, so that keeping or re-casing its own name is not
    ''' reported as a duplicate. It stays empty when adding, so no name is exempt.
    ''' </summary>
    Dim CurrentName As String = ""

    ''' <summary>
    ''' True makes OK create a new field; False makes OK update the field looked up by FieldName.
    ''' </summary>
    Public bAdd As Boolean

#Region " Code copied in from MigrateForm to modify "
    ''' <summary>
    ''' Builds the dialog for a field of an activity. Any failure in the lookup or in filling the
    ''' form is shown in a message box instead of being thrown to the caller.
    ''' </summary>
    Public Sub New(ByVal oActivity As K2Studio.Activity, ByVal bAdd As Boolean, Optional ByVal FieldName As String = "")

        MyBase.New()

        InitializeComponent()
        Try

            Me.bAdd = bAdd
            Me.oDataFields = oActivity.DataFields
            If Not bAdd Then
                ' If no field has this name, oDataField stays Nothing, and both PopulateForm and
                ' cmdOK_Click skip their field-specific work because each checks IsNothing first.
                oDataField = Me.oDataFields.Item(FieldName)
                CurrentName = FieldName
            End If
            Call PopulateForm()
        Catch e As Exception
            MsgBox(e.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as the activity constructor but for a process, and without a Try, so an exception
    ''' here reaches the code that creates the dialog.
    ''' </summary>
    Public Sub New(ByVal oProcess As K2Studio.Process, ByVal bAdd As Boolean, Optional ByVal FieldName As String = "")

        MyBase.New()

        InitializeComponent()
        Me.bAdd = bAdd
        Me.oDataFields = oProcess.DataFields
        If Not bAdd Then
            oDataField = Me.oDataFields.Item(FieldName)
            CurrentName = FieldName
        End If
        Call PopulateForm()

    End Sub

#End Region


#Region " Form Code "

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Copies the field's settings into the controls when editing, or sets defaults for a new
    ''' field.
    ''' </summary>
    Public Sub PopulateForm()
        Dim strDate As String
        Try

            If Not bAdd Then
                If Not IsNothing(oDataField) Then
                    Me.txtName.Text = oDataField.Name
                    ' Setting the type text can select a different combo item, which runs
                    ' SetInitialValue and resets the value controls to defaults. The typed value
                    ' below must therefore be written after this line, or it would be overwritten.
                    Me.cmbData.Text = GetK2DataTypeString(oDataField.Type)

                    Select Case oDataField.Type
                        Case K2Studio.EnumDataType.dtBoolean
                            cboBoolean.SelectedIndex = cboBoolean.FindStringExact(CStr(oDataField.Value))
                        Case K2Studio.EnumDataType.dtDate
                            ' The date is rebuilt as unpadded month/day/year, and the time is
                            ' ignored. Only the value that cmdOK_Click stores for an empty date
                            ' matches the string below and is shown with the empty box checked.
                            strDate = "#" & CDate(oDataField.Value).Month & "/" & CDate(oDataField.Value).Day & "/" & CDate(oDataField.Value).Year & "#"
                            If strDate = "#12/30/1899#" Then
                                chkEmptyDate.Checked = True
                                DateTimePicker.Enabled = False
                            Else
                                chkEmptyDate.Checked = False
                                DateTimePicker.Enabled = True
                                TimePicker.Enabled = True
                                DateTimePicker.Value = CDate(oDataField.Value)
                                TimePicker.Value = CDate(oDataField.Value)
                            End If
                        Case K2Studio.EnumDataType.dtDecimal
                            txtNumeric.Text = CStr(oDataField.Value)
                        Case K2Studio.EnumDataType.dtDouble
                            txtNumeric.Text = CStr(oDataField.Value)
                        Case K2Studio.EnumDataType.dtInteger
                            txtNumeric.Text = CStr(oDataField.Value)
                        Case K2Studio.EnumDataType.dtLong
                            txtNumeric.Text = CStr(oDataField.Value)
                        Case K2Studio.EnumDataType.dtString
                            txtInitialValue.Text = CStr(oDataField.Value)
                        Case K2Studio.EnumDataType.dtBinary
                            txtInitialValue.Text = ""
                    End Select

                    chkAuditTrail.Checked = oDataField.Audit
                    chkHiddenField.Checked = oDataField.Hidden
                    chkDataOnDemand.Checked = oDataField.OnDemand

                    ' The trimmed metadata is shown; cmdOK_Click writes back whatever text the box
                    ' then holds, untrimmed.
                    Me.txtMetadata.Text = oDataField.MetaData.Trim

                End If
            Else
                ' New fields default to audited and to the String type. Selecting String also runs
                ' SetInitialValue, so the string group is the one shown.
                Me.chkAuditTrail.Checked = True
                Me.cmbData.SelectedIndex = Me.cmbData.FindStringExact("String")
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try

    End Sub

#Region " Taken from AddVariable.vb "

    ''' <summary>
    ''' Reads every value before validating. A field is created or changed only when ValidateData
    ''' passes, and the dialog closes with OK only then.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim strName As String = Me.txtName.Text
        Dim strData As String = Me.cmbData.Text
        Dim strInitialValue As String
        Dim blnHidden As Boolean
        Dim blnAudit As Boolean
        Dim blnOnDemand As Boolean
        Dim strMetadata As String

        ' Turns the visible value control into a string; the typed conversion happens later, by
        ' the field's Type.
        Select Case Me.cmbData.Text
            Case "Boolean"
                strInitialValue = Me.cboBoolean.Items(Me.cboBoolean.SelectedIndex).ToString
            Case "Date"
                If chkEmptyDate.Checked Then
                    strInitialValue = ""
                Else
                    Dim dDate As Date = CDate(Me.DateTimePicker.Value)
                    ' Joins the date part of DateTimePicker with the time part of TimePicker. The
                    ' result is a day, an abbreviated month name and a four-digit year, followed
                    ' by a 12-hour time with seconds and an AM/PM marker.
                    strInitialValue = Format(dDate.Date, "dd MMM yyyy") & " " & Format(Me.TimePicker.Value, "hh:mm:ss tt")
                End If
            Case "Decimal", "Double", "Integer", "Long"

                ' An empty numeric box is saved as "0", matching ValidateData, which lets an empty
                ' box pass.
                If Me.txtNumeric.Text.Length = 0 Then
                    strInitialValue = CStr(0)
                Else
                    strInitialValue = Me.txtNumeric.Text
                End If

            Case "String"
                strInitialValue = Me.txtInitialValue.Text.Trim
            Case "Binary"
        End Select

        blnHidden = Me.chkHiddenField.Checked

        blnAudit = Me.chkAuditTrail.Checked
        blnOnDemand = Me.chkDataOnDemand.Checked
        Try
            If ValidateData(strName, strData) Then
                strMetadata = Me.txtMetadata.Text
                If bAdd Then
                    ' Add already receives the name; the Name assignment below is needed for the
                    ' edit case, where a rename takes effect.
                    oDataField = oDataFields.Add(strName)
                End If

                If Not IsNothing(oDataField) Then
                    oDataField.Name = strName
                    oDataField.Type = GetK2DataType(strData)
                    ' The switch is on the newly set Type, so the string from above is converted
                    ' to that type. A value that cannot be converted throws, and the Catch shows
                    ' the message while the dialog stays open.
                    Select Case oDataField.Type
                        Case K2Studio.EnumDataType.dtDate
                            If strInitialValue.Length = 0 Then
                                ' An empty date is stored as this fixed date, which PopulateForm
                                ' later recognises as empty.
                                oDataField.Value = CDate("#12/30/1899#")
                            Else
                                oDataField.Value = CStr(strInitialValue)
                            End If
                        Case K2Studio.EnumDataType.dtBoolean
                            oDataField.Value = CBool(strInitialValue)
                        Case K2Studio.EnumDataType.dtDecimal
                            oDataField.Value = CDec(strInitialValue)
                        Case K2Studio.EnumDataType.dtDouble
                            oDataField.Value = CDbl(strInitialValue)
                        Case K2Studio.EnumDataType.dtInteger
                            oDataField.Value = CInt(strInitialValue)
                        Case K2Studio.EnumDataType.dtLong
                            oDataField.Value = CLng(strInitialValue)
                        Case K2Studio.EnumDataType.dtString
                            oDataField.Value = CStr(strInitialValue)
                        Case K2Studio.EnumDataType.dtBinary
                        Case Else
                            oDataField.Value = strInitialValue
                    End Select

                    oDataField.MetaData = strMetadata

                    oDataField.Hidden = blnHidden
                    oDataField.Audit = blnAudit
                    oDataField.OnDemand = blnOnDemand

                End If
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' Checks, in order: a name is present, it has no invalid characters, no other field has it, a
    ''' type is chosen, and the numeric text parses. On the first failure it shows a message,
    ''' usually moves focus to the offending box, and returns False.
    ''' </summary>
    Private Function ValidateData(ByVal strName As String, ByVal dataType As String) As Boolean
        Dim c As Integer
        Dim dblNum As Double
        Dim intNum As Integer
        Dim longNum As Long

        If strName = "" Then
            MsgBox("Please enter a name", MsgBoxStyle.Information, "K2.net Studio")
            Me.txtName.Focus()
            Return False
        Else
            Dim strWarning As String = ""
            ' CheckForK2InvalidChar returns True when the name is rejected and fills strWarning
            ' with the text to show.
            If CheckForK2InvalidChar(Me.txtName.Text, strWarning) Then
                MsgBox(strWarning, MsgBoxStyle.Information, "K2.net Studio")
                Return False
            End If

            For c = 0 To oDataFields.Count - 1
                ' Names are compared trimmed and in upper case. For example, editing "Total" and
                ' renaming it "total " matches the field's own name but is exempt through
                ' CurrentName, while renaming it "Amount" when "amount" exists fails.
                If oDataFields.Item(c).Name.Trim.ToUpper = strName.Trim.ToUpper And Not strName.Trim.ToUpper = CurrentName.Trim.ToUpper Then
                    MsgBox("A DataField with this name already exists. Please select a new name", MsgBoxStyle.Information, "K2.net Studio")
                    Return False
                End If
            Next
        End If

        If dataType = "" Then
            MsgBox("Please select data type", MsgBoxStyle.Information, "K2.net Studio")
            Me.cmbData.Focus()
            Return False
        Else
            ' An empty numeric box passes and is saved as 0.
            If Me.txtNumeric.Text.Length = 0 Then Return True
            ' Each parse is only a test; the parsed number is discarded. For Boolean, Date, String
            ' and Binary nothing matches here, so validation passes.
            Select Case cmbData.Text
                Case "Decimal"
                    Try
                        dblNum = CDec(Me.txtNumeric.Text)
                    Catch
                        MsgBox("The initial value for the decimal data type is not valid, please re-enter", MsgBoxStyle.Information, "K2.net Studio")
                        Me.txtNumeric.Focus()
                        Return False
                    End Try
                Case "Double"
                    Try
                        dblNum = CDbl(Me.txtNumeric.Text)
                    Catch
                        MsgBox("The initial value for the double data type is not valid, please re-enter", MsgBoxStyle.Information, "K2.net Studio")
                        Me.txtNumeric.Focus()
                        Return False
                    End Try
                Case "Integer"
                    Try
                        intNum = CInt(Me.txtNumeric.Text)
                    Catch
                        MsgBox("The initial value for the integer data type is not valid, please re-enter", MsgBoxStyle.Information, "K2.net Studio")
                        Me.txtNumeric.Focus()
                        Return False
                    End Try
                Case "Long"
                    Try
                        longNum = CLng(Me.txtNumeric.Text)
                    Catch
                        MsgBox("The initial value for the long data type is not valid, please re-enter", MsgBoxStyle.Information, "K2.net Studio")
                        Me.txtNumeric.Focus()
                        Return False
                    End Try
            End Select
        End If

        Return True
    End Function

#End Region

    ''' <summary>
    ''' Makes sure the data group is shown when the form opens.
    ''' </summary>
    Private Sub frmVariable_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        grpData.Visible = True
    End Sub

    Private Sub txtMetadata_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMetadata.Enter
        ' While focus is in the metadata box, Enter does not press OK; leaving the box restores
        ' cmdOK as the accept button.
        Me.AcceptButton = Nothing
    End Sub

    Private Sub txtMetadata_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMetadata.Leave
        Me.AcceptButton = Me.cmdOK
    End Sub

    ''' <summary>
    ''' Shows only the value group for the selected type and resets its value. Because this runs on
    ''' every type change, switching type discards any value entered for the previous type.
    ''' </summary>
    Public Sub SetInitialValue()


        Select Case Me.cmbData.Text
            Case "Boolean"
                Me.grpBoolean.BringToFront()
                Me.grpBoolean.Visible = True
                Me.grpNumeric.Visible = False
                Me.grpDateTime.Visible = False
                Me.grpString.Visible = False
                Me.cboBoolean.SelectedIndex = 0
            Case "Date"
                Me.grpDateTime.BringToFront()
                Me.grpBoolean.Visible = False

                Me.grpNumeric.Visible = False

                Me.grpDateTime.Visible = True
                Me.grpString.Visible = False
                ' A new date starts empty: the pickers hold the current time but stay disabled
                ' until the empty box is unchecked.
                Me.DateTimePicker.Value = Now

                Me.DateTimePicker.Enabled = False
                Me.TimePicker.Enabled = False
                Me.chkEmptyDate.Checked = True

            Case "Decimal", "Double", "Integer", "Long"
                Me.grpNumeric.BringToFront()
                Me.grpBoolean.Visible = False
                Me.grpNumeric.Visible = True
                Me.grpDateTime.Visible = False
                Me.grpString.Visible = False
                Me.txtNumeric.Text = CStr(0)
            Case "String"
                Me.txtInitialValue.Enabled = True
                Me.grpString.BringToFront()
                Me.grpBoolean.Visible = False
                Me.grpNumeric.Visible = False
                Me.grpDateTime.Visible = False
                Me.grpString.Visible = True
                Me.txtNumeric.Text = ""
            Case "Binary"
                Me.grpString.BringToFront()
                Me.txtInitialValue.Text = ""
                ' Binary reuses the string group but empties and disables the text box, and
                ' cmdOK_Click writes no value for it.
                Me.txtInitialValue.Enabled = False
                Me.grpBoolean.Visible = False
                Me.grpNumeric.Visible = False
                Me.grpDateTime.Visible = False
                Me.grpString.Visible = True
                Me.txtNumeric.Text = ""
        End Select
    End Sub

    Private Sub cmbData_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbData.SelectedIndexChanged
        SetInitialValue()
    End Sub

    ''' <summary>
    ''' Filters keys typed into the numeric box. Digits pass, backspace (8) always passes, and '-'
    ''' (45) and '.' (46) are limited; every other key is swallowed.
    ''' </summary>
    Private Sub txtNumeric_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumeric.KeyPress

        If Not IsNumeric(e.KeyChar) Then
            With e
                Select Case AscW(e.KeyChar)
                    Case 8
                    Case 45
                        ' A minus is allowed only at the start and only once. For example, with
                        ' "12" typed and the caret at position 2, '-' is rejected.
                        If txtNumeric.SelectionStart > 0 Or InStr(txtNumeric.Text, "-") > 0 Then
                            .Handled = True
                        End If
                    Case 46
                        Select Case Me.cmbData.Text
                            Case "Decimal", "Double"
                                ' Decimal and Double accept one decimal point; Integer and Long
                                ' accept none.
                                If InStr(txtNumeric.Text, ".") > 0 Then
                                    .Handled = True
                                End If
                            Case "Integer", "Long"
                                .Handled = True
                        End Select
                    Case Else
                        .Handled = True
                End Select

            End With
        End If
    End Sub

    ''' <summary>
    ''' Keeps both pickers disabled while the date is marked empty, matching what cmdOK_Click saves.
    ''' </summary>
    Private Sub chkEmptyDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEmptyDate.Click
        If chkEmptyDate.Checked Then
            DateTimePicker.Enabled = False
            TimePicker.Enabled = False
        Else
            DateTimePicker.Enabled = True
            TimePicker.Enabled = True
        End If
    End Sub

    Private Sub txtInitialValue_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInitialValue.Enter
        ' Same as the metadata box: Enter stays inside the initial-value box instead of pressing
        ' OK, and OK is restored as the accept button when focus leaves.
        Me.AcceptButton = Nothing
    End Sub

    Private Sub txtInitialValue_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInitialValue.Leave
        Me.AcceptButton = Me.cmdOK
    End Sub
#End Region

End Class
