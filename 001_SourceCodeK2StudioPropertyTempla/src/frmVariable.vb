' Implements a modal dialog that adds or edits one data-field row in a caller-owned ListView.
' Before showing it, the caller sets bAdd, oListViewItemList and either oListViewItem for add mode
' or oListEditViewItem for edit mode. Choosing a type in cmbData runs SetInitialValue, which shows
' the matching input group and resets its default. On OK, cmdOK_Click reads the initial value for
' the chosen type and turns the three check boxes into Y/N flags. After ValidateData passes, it
' writes seven columns (name, type, initial value, metadata, hidden, audit, on-demand) and closes
' with DialogResult.OK.
Imports SourceCode.K2Utilities
Imports SourceCode.K2Utilities.GeneralMod
Partial Public Class frmVariable

    Public m_dataField As New DataFieldControl
    Public oListViewItem As New System.Windows.Forms.ListViewItem
    ''' <summary>
    ''' Row being edited when bAdd is False; its seven existing subitems are overwritten in place,
    ''' in the same column order that add mode appends.
    ''' </summary>
    Public oListEditViewItem As System.Windows.Forms.ListViewItem
    ''' <summary>
    ''' List used to find the current name in edit mode (from its selection) and to check every
    ''' existing name for duplicates.
    ''' </summary>
    Public oListViewItemList As System.Windows.Forms.ListView
    ''' <summary>
    ''' True selects add mode (append subitems to oListViewItem); False selects edit mode (overwrite
    ''' oListEditViewItem).
    ''' </summary>
    Public bAdd As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Reports Cancel so the caller can tell that no row was changed.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reads every input before validating, so a failed validation leaves the form open with
    ''' nothing written to either list item.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim strData As String = cmbData.Text
        Dim strMetadata As String
        Dim strName As String = Me.txtName.Text.Trim
        Dim strInitValue As String
        Dim strAudit As String
        Dim strDataDemand As String
        Dim strHidden As String

        Select Case cmbData.Text
            Case "Boolean"
                strInitValue = cboBoolean.Items(cboBoolean.SelectedIndex).ToString
            Case "Binary"
                ' This is not support or editable in K2, just for upgrading old project
            Case "Date"
                If chkEmptyDate.Checked = True Then
                    strInitValue = ""
                Else
                    Dim dtDate As Date = DateTimePicker.Value
                    ' Joins the date part of DateTimePicker with the time part of TimePicker as
                    ' "dd MMM yyyy hh:mm:ss tt": a 12-hour clock with an AM/PM marker and an
                    ' abbreviated month name.
                    strInitValue = Format(dtDate.Date, "dd MMM yyyy") & " " & Format(TimePicker.Value, "hh:mm:ss tt")
                End If
            Case "Decimal"
                If txtNumeric.Text.Length = 0 Then
                    ' An empty numeric box is stored as 0, which VB converts to the string "0".
                    strInitValue = 0
                Else
                    strInitValue = txtNumeric.Text
                End If
            Case "Double"
                If txtNumeric.Text.Length = 0 Then
                    strInitValue = 0
                Else
                    strInitValue = txtNumeric.Text
                End If
            Case "Integer"
                If txtNumeric.Text.Length = 0 Then
                    strInitValue = 0
                Else
                    strInitValue = txtNumeric.Text
                End If
            Case "Long"
                If txtNumeric.Text.Length = 0 Then
                    strInitValue = 0
                Else
                    strInitValue = txtNumeric.Text
                End If
            Case "String"
                strInitValue = txtInitialValue.Text.Trim
        End Select

        If Me.chkHiddenField.Checked = True Then
            strHidden = "Y"
        Else
            strHidden = "N"
        End If

        If Me.chkAuditTrail.Checked = True Then
            strAudit = "Y"
        Else
            strAudit = "N"
        End If

        If Me.chkDataOnDemand.Checked = True Then
            strDataDemand = "Y"
        Else
            strDataDemand = "N"
        End If

        'validate name and date type
        Try
            ' DialogResult is set only inside this branch, so any validation failure keeps the
            ' dialog open for correction.
            If ValidateData(strName, strData) = True Then
                strMetadata = Me.txtMetadata.Text

                If Me.bAdd = True Then
                    oListViewItem.Text = strName
                    ' In add mode the item's Text is column 0, so the six appended subitems land
                    ' in columns 1–6, matching the indexes used in edit mode.
                    oListViewItem.SubItems.Add(strData)
                    oListViewItem.SubItems.Add(strInitValue)
                    oListViewItem.SubItems.Add(strMetadata)
                    oListViewItem.SubItems.Add(strHidden)
                    oListViewItem.SubItems.Add(strAudit)
                    oListViewItem.SubItems.Add(strDataDemand)
                Else
                    'modify existing data item
                    oListEditViewItem.SubItems(0).Text = strName
                    oListEditViewItem.SubItems(1).Text = strData
                    oListEditViewItem.SubItems(2).Text = strInitValue
                    oListEditViewItem.SubItems(3).Text = strMetadata
                    oListEditViewItem.SubItems(4).Text = strHidden
                    oListEditViewItem.SubItems(5).Text = strAudit
                    oListEditViewItem.SubItems(6).Text = strDataDemand
                End If

                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            ' Any exception raised while filling the row is shown as a message instead of closing
            ' the dialog.
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub
    ''' <summary>
    ''' Returns False after showing a message, and usually focusing the offending control, at the
    ''' first failed check. The checks run in order: empty name, invalid characters, duplicate name,
    ''' missing type, then numeric parsing.
    ''' </summary>
    Private Function ValidateData(ByVal strName As String, ByVal dataType As String) As Boolean

        'validate for empty data name and data type
        'get current data name for Edit mode
        Dim sCurrDataName As String
        If Me.bAdd = False Then
            ' If several rows are selected, the last one's text wins; this name is exempt from the
            ' duplicate check, so renaming a row to its own name is allowed.
            For Each oListItem As System.Windows.Forms.ListViewItem In Me.oListViewItemList.SelectedItems
                sCurrDataName = oListItem.Text
            Next
        Else
            'initialize to empty string because no selected data, add mode now
            sCurrDataName = ""
        End If

        If strName = "" Then
            MsgBox("Please enter a Name.", MsgBoxStyle.Information, "K2.net Studio")
            Me.txtName.Focus()
            Return False
        End If
        Dim strError As String = ""
        ' Checks the raw txtName text rather than the trimmed strName; strError receives the
        ' message to display.
        If GeneralMod.CheckForK2InvalidChar(txtName.Text, strError) = True Then
            MsgBox(strError, MsgBoxStyle.Information, "K2.net Studio")
            Return False
        End If
        'check against existing data
        For Each oListItem As System.Windows.Forms.ListViewItem In Me.oListViewItemList.Items

            'add existing data name (trim) and data name to be inserted (Name of the item) (trim) to validate together
            If oListItem.Text.Trim.ToUpper = strName.Trim.ToUpper And strName.Trim.ToUpper <> sCurrDataName.Trim.ToUpper Then
                MsgBox("Data with this Name already exists. Please enter another Name.", MsgBoxStyle.Information, "K2.net Studio")
                Return False
            End If
        Next

        If dataType = "" Then
            MsgBox("Please select data type.", MsgBoxStyle.Information, "K2.net Studio")
            Me.cmbData.Focus()
            Return False
        End If

        'validate initial value if not empty
        Dim dec As Decimal
        Dim dbl As Double
        Dim intg As Integer
        Dim lng As Long
        ' An empty numeric box means 0 was substituted, so nothing is left to parse; String and
        ' Binary also clear this box, so they return here.
        If txtNumeric.Text.Length = 0 Then Return True
        Select Case dataType
            Case "Decimal"
                Try
                    ' Catches text that the key filter lets through but that cannot be parsed,
                    ' such as a lone "-".
                    dec = CDec(txtNumeric.Text)
                Catch ex As Exception
                    MsgBox("The initial value for the decimal data type is not valid, please re-enter.", MsgBoxStyle.Information, "K2.net Studio")
                    Me.txtNumeric.Focus()
                    Return False
                End Try
            Case "Double"
                Try
                    dbl = CDbl(txtNumeric.Text)
                Catch ex As Exception
                    MsgBox("The initial value for the double data type is not valid, please re-enter.", MsgBoxStyle.Information, "K2.net Studio")
                    Me.txtNumeric.Focus()
                    Return False
                End Try
            Case "Integer"
                Try
                    ' CInt also fails on overflow, e.g. "3000000000" exceeds the Integer range and
                    ' shows this message.
                    intg = CInt(txtNumeric.Text)
                Catch ex As Exception
                    MsgBox("The initial value for the integer data type is not valid, please re-enter.", MsgBoxStyle.Information, "K2.net Studio")
                    Me.txtNumeric.Focus()
                    Return False
                End Try
            Case "Long"
                Try
                    lng = CLng(txtNumeric.Text)
                Catch ex As Exception
                    MsgBox("The initial value for the long data type is not valid, please re-enter.", MsgBoxStyle.Information, "K2.net Studio")
                    Me.txtNumeric.Focus()
                    Return False
                End Try
        End Select
        Return True
    End Function


    Private Sub frmVariable_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.grpData.Visible = True
    End Sub

    Private Sub txtMetadata_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMetadata.Enter
        ' Clearing AcceptButton while this box has focus stops Enter from triggering OK;
        ' txtMetadata_Leave restores it.
        Me.AcceptButton = Nothing
    End Sub

    Private Sub txtMetadata_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMetadata.Leave
        Me.AcceptButton = Me.cmdOK
    End Sub

    ''' <summary>
    ''' Each case shows only the group for the selected type and resets its default, so switching
    ''' types discards what was typed before. Public, so the caller can run it after setting
    ''' cmbData.
    ''' </summary>
    Public Sub SetInitialValue()
        Select Case cmbData.Text
            Case "Boolean"
                grpBoolean.BringToFront()
                grpBoolean.Visible = True
                grpNumeric.Visible = False
                grpDateTime.Visible = False
                grpString.Visible = False
                ' Selects the first Boolean entry so cmdOK_Click has a valid SelectedIndex to
                ' read.
                cboBoolean.SelectedIndex = 0
            Case "Date"
                grpDateTime.BringToFront()
                grpBoolean.Visible = False
                grpNumeric.Visible = False
                grpDateTime.Visible = True
                grpString.Visible = False
                DateTimePicker.Value = Now()
                DateTimePicker.Enabled = False
                TimePicker.Enabled = False
                ' A new Date starts as empty, with both pickers disabled to match
                ' chkEmptyDate_Click.
                chkEmptyDate.Checked = True
            Case "Decimal", "Double", "Integer", "Long"
                grpNumeric.BringToFront()
                grpBoolean.Visible = False
                grpNumeric.Visible = True
                grpDateTime.Visible = False
                grpString.Visible = False
                ' Starts numeric types at "0", so ValidateData always parses something until the
                ' user clears the box.
                txtNumeric.Text = 0
            Case "String"
                txtInitialValue.Enabled = True
                grpString.BringToFront()
                grpBoolean.Visible = False
                grpNumeric.Visible = False
                grpDateTime.Visible = False
                grpString.Visible = True
                ' Clearing the numeric box makes ValidateData skip numeric parsing for this type.
                txtNumeric.Text = ""
            Case "Binary"
                grpString.BringToFront()
                txtInitialValue.Text = ""
                ' Binary keeps the string group visible but empty and locked, since no initial
                ' value is taken for it.
                txtInitialValue.Enabled = False
                grpBoolean.Visible = False
                grpNumeric.Visible = False
                grpDateTime.Visible = False
                grpString.Visible = True
                txtNumeric.Text = ""
        End Select
    End Sub

    Private Sub cmbData_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbData.SelectedIndexChanged
        SetInitialValue()

    End Sub

    Private Sub txtNumeric_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumeric.KeyPress
        ' Digits always pass; every other key is rejected unless a case below leaves Handled
        ' False.
        If IsNumeric(e.KeyChar) = True Then Exit Sub
        Select Case e.KeyChar
            Case "-"
                ' Allows one minus sign, only at the start, e.g. typing "-" after "12" is rejected
                ' because SelectionStart is 2.
                If (Me.txtNumeric.SelectionStart > 0) Or (InStr(Me.txtNumeric.Text, "-") > 0) Then e.Handled = True
            ' Backspace falls through with Handled still False, so editing keys keep working.
            Case Microsoft.VisualBasic.Chr(Keys.Back)
            Case "."
                Select Case GeneralMod.GetK2DataType(Me.cmbData.Text)
                    Case K2Studio.EnumDataType.dtDouble, K2Studio.EnumDataType.dtDecimal
                        ' Double and Decimal take a single decimal point; Integer and Long take
                        ' none.
                        If InStr(Me.txtNumeric.Text, ".") > 0 Then e.Handled = True
                    Case K2Studio.EnumDataType.dtInteger, K2Studio.EnumDataType.dtLong
                        e.Handled = True
                End Select
            Case Else
                e.Handled = True
        End Select

    End Sub

    Private Sub chkEmptyDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEmptyDate.Click
        ' Uses Click rather than CheckedChanged, so SetInitialValue's own Checked = True does not
        ' reach this handler; it disables the pickers directly.
        If chkEmptyDate.Checked = True Then
            DateTimePicker.Enabled = False
            TimePicker.Enabled = False
        Else
            DateTimePicker.Enabled = True
            TimePicker.Enabled = True
        End If
    End Sub

    Private Sub txtInitialValue_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInitialValue.Enter
        ' Same Enter-key handling as the metadata box, restored when focus leaves.
        Me.AcceptButton = Nothing
    End Sub

    Private Sub txtInitialValue_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInitialValue.Leave
        Me.AcceptButton = Me.cmdOK
    End Sub
End Class
