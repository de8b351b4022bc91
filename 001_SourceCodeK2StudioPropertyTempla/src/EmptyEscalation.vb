''' <summary>
''' Escalation action page of an empty escalation. The action is the Main stub the wizard wrote,
''' edited by hand in the code window, so there are no settings to validate or save.
''' </summary>
Public Class EmptyEscalation
    Implements SourceCode.K2PTI.IPTEscalationAction

    Public m_control As New ServerEventCodeItem
    Private oEscalationAction As K2Studio.CodeItem

    Public Function Initialize(ByVal K2EscAction As K2Studio.CodeItem, ByVal K2Parent As SourceCode.K2PTI.IPTParent) As Boolean Implements SourceCode.K2PTI.IPTEscalationAction.Initialize
        oEscalationAction = K2EscAction
        m_control.oParent = K2Parent
        m_control.Label5.Text = "Escalation Action Item "
        Return True
    End Function

    Public Function GetControl() As System.Windows.Forms.UserControl Implements SourceCode.K2PTI.IPTEscalationAction.GetControl
        m_control.oK2CodeItem = oEscalationAction
        Return m_control
    End Function

    Public Function Validate() As Boolean Implements SourceCode.K2PTI.IPTEscalationAction.Validate
        Return True
    End Function

    Public Sub Save() Implements SourceCode.K2PTI.IPTEscalationAction.Save

    End Sub

    Public Sub Refresh(ByVal K2EscAction As K2Studio.CodeItem) Implements SourceCode.K2PTI.IPTEscalationAction.Refresh

    End Sub
End Class
