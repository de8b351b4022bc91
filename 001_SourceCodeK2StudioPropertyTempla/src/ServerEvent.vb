''' <summary>
''' Property page of a server code event: its control opens the event's code in the code window.
''' The code is written by hand, so there are no settings to validate or save.
''' </summary>
Public Class ServerEvent
    Implements SourceCode.K2PTI.IPTEventItem

    Public m_control As New ServerEventCodeItem
    Private oCodeItem As K2Studio.CodeItem

    Public Function Initialize(ByVal K2CodeItem As K2Studio.CodeItem, ByVal K2Parent As SourceCode.K2PTI.IPTParent) As Boolean Implements SourceCode.K2PTI.IPTEventItem.Initialize
        oCodeItem = K2CodeItem
        m_control.oParent = K2Parent
        Return True
    End Function

    Public Function GetControl() As System.Windows.Forms.UserControl Implements SourceCode.K2PTI.IPTEventItem.GetControl
        ' Points the control at the code item last given to Initialize.
        m_control.oK2CodeItem = oCodeItem
        Return m_control
    End Function

    Public Function Validate() As Boolean Implements SourceCode.K2PTI.IPTEventItem.Validate
        Return True
    End Function

    Public Sub Save() Implements SourceCode.K2PTI.IPTEventItem.Save

    End Sub

    Public Sub Refresh(ByVal K2CodeItem As K2Studio.CodeItem) Implements SourceCode.K2PTI.IPTEventItem.Refresh

    End Sub
End Class
