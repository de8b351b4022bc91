Public Class NewFieldName
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        txtNewFieldName.Focus()

    End Sub

#End Region

    ''' <summary>
    ''' Set only when OK passes validation; after Skip Field or Cancel Import it keeps whatever it
    ''' held before.
    ''' </summary>
    Public ReturnName As String
    Public CurrentFields As Hashtable

    Public Function ValidateForm() As Boolean
        If Me.txtNewFieldName.Text.Trim.Length = 0 Then
            MsgBox("Please enter the New Name for the Field to be imported.", MsgBoxStyle.Information, "K2.net Studio")
            Me.txtNewFieldName.Focus()
            Return False
        End If

        ' CurrentFields must be assigned before OK is clicked. Its keys are lower-cased, so a
        ' trimmed name counts as taken in any letter case when its key maps to a non-Nothing value.
        If IsNothing(CurrentFields.Item(Me.txtNewFieldName.Text.Trim.ToLower)) = False Then
            MsgBox("Please enter the New Name for the Field to be imported as the selected name is already in use.", MsgBoxStyle.Information, "K2.net Studio")
            Me.txtNewFieldName.Focus()
            Return False
        End If

        Return True
    End Function

    Private Sub cmdSkipField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSkipField.Click
        Me.DialogResult = Windows.Forms.DialogResult.Ignore
        Me.Close()
    End Sub

    Private Sub cmdCancelImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelImport.Click
        ' Runs after the designer's Cancel result is applied, so callers see Abort instead, also
        ' when Escape triggers this button.
        Me.DialogResult = Windows.Forms.DialogResult.Abort
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If ValidateForm() Then
            Me.ReturnName = txtNewFieldName.Text.Trim
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.txtNewFieldName.Focus()
            Me.Close()
        End If
    End Sub

    Private Sub NewFieldName_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
