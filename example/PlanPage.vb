' Code-behind of Plan.aspx: a plan page that starts the sample process (SmartFormsDemo\Order).
Public Class PlanPage
    Inherits K2SmartForm

    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        InitializeComponent()
        MyBase.OnInit(e)
    End Sub

    Private Sub InitializeComponent()
        Me.PageType = K2Enum.K2PageType.PlanPage
        Me.AuthenticationType = K2Enum.K2AuthenticationType.ConfigAuthentication
        Me.Solution = "SmartFormsDemo"
        Me.Project = "SmartFormsDemo"
        Me.Process = "Order"
        Me.HandleLoadErrors = True
    End Sub

End Class
