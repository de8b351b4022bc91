' Code-behind of Client.aspx: the client page of the sample process's activities, opened with ?sn=.
Public Class ClientPage
    Inherits K2SmartForm

    Protected docAttachments As K2DocAttachment

    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        InitializeComponent()
        ' The document library (stubs/DocumentLibrary, _vti_bin/K2SpsList.asmx) is this site.
        docAttachments.SharePointServer = Request.Url.GetLeftPart(UriPartial.Authority) & Request.ApplicationPath
        MyBase.OnInit(e)
    End Sub

    Private Sub InitializeComponent()
        Me.PageType = K2Enum.K2PageType.ClientPage
        Me.AuthenticationType = K2Enum.K2AuthenticationType.ConfigAuthentication
        Me.Solution = "SmartFormsDemo"
        Me.Project = "SmartFormsDemo"
        Me.Process = "Order"
        Me.Activity = "Approve"
        Me.HandleLoadErrors = True
    End Sub

End Class
