Option Strict Off
Option Explicit On 

Public Class frmStrTableEntry

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Set by the caller before ShowDialog: True when a new entry is added, False when
    ''' InitialValue/Replace are edited. oExportServer is the server the entry belongs to.
    ''' </summary>
    Public bAdd As Boolean
    Public oExportServer As ExportServer
    Public InitialValue As String = ""
    Public Replace As String = ""

    Private Sub frmStrTableEntry_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If bAdd Then
            Me.Text = "Add String Table Entry"
        Else
            Me.Text = "Edit String Table Entry"
            txtName.Text = InitialValue
            txtReplace.Text = Replace
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' The name must be given and, unless it is the edited entry's own name, must not be in the
    ''' server's table yet (keys are the trimmed, lowercased name); otherwise the dialog stays open.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim strKey As String = txtName.Text.Trim.ToLower
        If strKey.Length = 0 Then
            MsgBox("Please enter a Name for the String Table Entry", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "K2.net Studio")
            txtName.Focus()
            Exit Sub
        End If
        If (bAdd Or strKey <> InitialValue.Trim.ToLower) And Not IsNothing(oExportServer) Then
            If oExportServer.StringTableEntries.ContainsKey(strKey) Then
                MsgBox("A String Table Entry named '" & txtName.Text.Trim & "' already exists", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "K2.net Studio")
                txtName.Focus()
                Exit Sub
            End If
        End If
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
