' Lets the user pick the source process whose fields will be imported. The browse button lists the
' solution of the process passed to the constructor. On OK it has oDataImport.GetImportProcess
' load the choice and shows its path in txtProcess. IsValid only checks that this text is not
' blank.
Imports System.DirectoryServices
Imports System.Drawing.Design
Imports K2Studio

Public Class DataFieldImportSelectProcAct
	Inherits System.Windows.Forms.UserControl
    Implements SourceCode.K2Utilities.TemplateController.ITemplateItem

    Dim cControl As TextBox
    ''' <summary>
    ''' Set by a confirmed browse or a checkbox toggle and never cleared here.
    ''' </summary>
    Public SomethingChanged As Boolean = False
    Public oDataImport As DataFieldImportObject
    Public oCurrentProcess As Process

    Public Sub New(ByVal K2Process As Process)
        InitializeComponent()

        oCurrentProcess = K2Process
    End Sub
    Private oSelectedProcess As Process
    Private oSelectedActivity As Activity

    Public Overloads Property SkipMe() As Boolean Implements SourceCode.K2Utilities.TemplateController.ITemplateItem.SkipMe
        Get
            ' This page is never skipped, and values assigned to SkipMe are discarded.
            Return False
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    Public Overloads Function PopulateFields() As Object
    End Function

    Public Function IsValid(ByRef ErrorMessage As String) As Boolean Implements SourceCode.K2Utilities.TemplateController.ITemplateItem.IsValid
        ' Whitespace-only text counts as no selection.
        If txtProcess.Text.Trim.Length = 0 Then
            ErrorMessage = "Please select the Process to continue."
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub cmdBrowseProc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseProc.Click
        Dim ofrm As frmBrowseProcesses
        Dim oNode As TreeNodeData
        Try
            ofrm = New frmBrowseProcesses
            ofrm.Execute(oCurrentProcess.Application.Solution)
            If ofrm.DialogResult = Windows.Forms.DialogResult.OK Then
                oNode = ofrm.SelectedNode
                ' The text and flag are updated only after this load returns, so a failure goes to
                ' the message box and leaves the previous selection shown.
                oDataImport.GetImportProcess(oNode.Project, oNode.ProcessFolder, oNode.Process)
                txtProcess.Text = oNode.Project + "\" + oNode.ProcessFolder + oNode.Process
                SomethingChanged = True
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "K2.net Studio")
        Finally
            ' ofrm stays Nothing if construction fails, hence the check before Dispose.
            If Not ofrm Is Nothing Then ofrm.Dispose()
        End Try
    End Sub

    Private Sub chkUseActData_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseActData.CheckedChanged
        SomethingChanged = True
    End Sub
End Class
