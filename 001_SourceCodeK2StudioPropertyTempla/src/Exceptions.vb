' Adapts an ExceptionCodeItem user control to the IPTExceptions contract. Initialize hands the
' parent to the control and keeps the code item. GetControl passes that item to the control before
' returning it, so Initialize must run first.
Imports K2Studio
Imports System.Windows.Forms
Imports SourceCode.K2PTI
Public Class Exceptions
    Implements IPTExceptions
    Public m_GenTemplate As K2Studio.Event
    Public m_control As New ExceptionCodeItem
    Private oCodeItem As K2Studio.CodeItem
    Public Function Initialize(ByVal K2CodeItem As K2Studio.CodeItem, ByVal K2Parent As SourceCode.K2PTI.IPTParent) As Boolean Implements SourceCode.K2PTI.IPTExceptions.Initialize
        m_control.oParent = K2Parent
        oCodeItem = K2CodeItem
        Return True
    End Function
    Public Function GetControl() As System.Windows.Forms.UserControl Implements SourceCode.K2PTI.IPTExceptions.GetControl
        ' The item is assigned here rather than in Initialize, so the control receives whatever
        ' item the last Initialize stored.
        m_control.oK2CodeItem = oCodeItem
        Return m_control
    End Function
    Public Function Validate() As Boolean Implements SourceCode.K2PTI.IPTExceptions.Validate
        If Not m_control Is Nothing Then

        End If
        Return True
    End Function
    Public Sub Save() Implements SourceCode.K2PTI.IPTExceptions.Save

    End Sub
    Public Sub Refresh(ByVal K2Exeption As K2Studio.CodeItem) Implements SourceCode.K2PTI.IPTExceptions.Refresh

    End Sub
End Class
