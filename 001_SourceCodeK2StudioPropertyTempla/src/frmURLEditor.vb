''' <summary>
''' Lets the user type or browse for a URL and writes it to a text box on the calling
''' ClientEventCodeItem form, making sure the URL carries the serial-number query parameter. The
''' caller sets CallingForm, CallingControl and strURL before showing the form. Load fills the box
''' from strURL, and OK picks txtInternet or txtMobile by the name of the opening control.
''' </summary>
Public Class frmURLEditor

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public CallingControl As System.Windows.Forms.Control
    Public CallingForm As ClientEventCodeItem
    Public strURL As String
    Private bDirty As Boolean

    Private Const SERIALNOSTRING As String = "sn={SERIALNO}"


    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If (txtURL.Text.Length = 0) Then
            MsgBox("Please enter the URL", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "K2.net Studio")
            Exit Sub
        End If
        ' Only callers named "cmdURL" or "cmdMobile" get a value; any other name closes the form
        ' without writing anything.
        If (CallingControl.Name = "cmdURL") Then
            If (InStr(txtURL.Text, SERIALNOSTRING) <> 0) Then
                CallingForm.txtInternet.Text = txtURL.Text
            ElseIf (InStr(txtURL.Text, "?") <> 0) Then
                CallingForm.txtInternet.Text = txtURL.Text & "&" & SERIALNOSTRING
            Else
                CallingForm.txtInternet.Text = txtURL.Text & "?" & SERIALNOSTRING
            End If
        ElseIf (CallingControl.Name = "cmdMobile") Then
            If (InStr(txtURL.Text, SERIALNOSTRING) <> 0) Then
                CallingForm.txtMobile.Text = txtURL.Text
            ElseIf (InStr(txtURL.Text, "?") <> 0) Then
                CallingForm.txtMobile.Text = txtURL.Text & "&" & SERIALNOSTRING
            Else
                CallingForm.txtMobile.Text = txtURL.Text & "?" & SERIALNOSTRING
            End If
        End If
        Me.Close()
    End Sub

    Private Sub frmURLEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' strURL must be set before the form loads, even to an empty string.
        If strURL.Length > 0 Then
            bDirty = True
            txtURL.Text = Trim(strURL)
        Else
            bDirty = False
        End If
    End Sub

    Private Sub cmdDataBrowser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDataBrowser.Click
        ' The data browser works on the activity that owns the calling form's code item.
        Dim oActivity As K2Studio.Activity = CallingForm.oK2CodeItem.Parent.Activity
        Dim oK2DB As New SourceCode.K2Utilities.DataBrowser(oActivity)
        If oK2DB.ShowDialog = DialogResult.OK Then
            SourceCode.K2Utilities.GeneralMod.SetDataInControl(oK2DB.oReturnDataField, txtURL)
        End If
        ' The dialog is disposed whether or not the user chose OK.
        oK2DB.Dispose()
    End Sub

End Class
