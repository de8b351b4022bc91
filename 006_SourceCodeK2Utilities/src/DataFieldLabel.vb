' Provides a dialog for viewing and editing the label attached to a K2String within a process. The
' constructor stores the process and string, then PopulateForm shows the string and the current
' label fetched by GetFieldLabel. On OK, ValidateForm checks the label, and SetFieldLabel writes
' it back. Errors appear in a message box instead of propagating to the caller.
Imports SourceCode.GeneralMod
Imports System.IO.File
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Public Class DataFieldLabel
    Inherits System.Windows.Forms.Form

    Public Sub New(ByVal oProcess As K2Studio.Process, ByVal K2String As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Try
            ' Both fields must be assigned before PopulateForm, which reads them.
            Me.oProcess = oProcess
            Me.K2String = K2String
            PopulateForm()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try

    End Sub

    Private CurrentName As String = ""
    Private bAdd As Boolean = False
    Private oProcess As K2Studio.Process
    Private K2String As String
    Public Sub PopulateForm()

        Try
            txtK2String.Text = Me.K2String
            txtLabel.Text = GetFieldLabel(Me.oProcess, Me.K2String, True)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        Finally

        End Try
    End Sub
    Public Function ValidateForm() As Boolean

        ' Trimming means a label made only of spaces is rejected as empty.
        If txtLabel.Text.Trim.Length = 0 Then
            MsgBox("Please enter a Label for this K2String", MsgBoxStyle.Information, "K2.net Studio")
            txtLabel.Focus()
            Return False
        End If

        ' Any brace or square bracket anywhere in the trimmed label fails, so "Name[1]" is
        ' refused.
        If InStr(txtLabel.Text.Trim, "{") > 0 Or InStr(txtLabel.Text.Trim, "}") > 0 Or _
            InStr(txtLabel.Text.Trim, "[") > 0 Or InStr(txtLabel.Text.Trim, "]") > 0 Then
            MsgBox("The following characters are not allowed for a K2String: { [ ] } ", MsgBoxStyle.Information, "K2.net Studio")
            txtLabel.Focus()
            Return False
        End If
        Return True

    End Function

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Setting Cancel lets a ShowDialog caller tell this path apart.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            If ValidateForm() Then
                ' The trimmed label is saved, and the form stays open when SetFieldLabel returns
                ' False, so the user can retry.
                If SetFieldLabel(oProcess, K2String, txtLabel.Text.Trim) Then
                    Me.Close()
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try

    End Sub

End Class
