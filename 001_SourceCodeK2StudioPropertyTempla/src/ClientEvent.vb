' Hosts a ClientEventCodeItem control as a property-template event item for a K2Studio code item.
' Initialize must run first, because it stores the code item that GetControl and Save use and
' passes it, with the parent, to the control. Validate and Save then branch on the control's GUI
' and script options before writing code and XML back to the code item.
Imports SourceCode.K2StudioPropertyTemplates.Templates.K2NETTasks
Imports SourceCode.HostEnvironment.Studio.PropertyTemplates
Imports System.Windows.Forms

Public Class ClientEvent
    Implements SourceCode.K2PTI.IPTEventItem
    Public m_GenTemplate As K2Studio.Event
    Public m_control As New ClientEventCodeItem
    Private oCodeItem As K2Studio.CodeItem

    ''' <summary>
    ''' Any exception during setup is shown in a message box and reported to the host as False
    ''' rather than thrown.
    ''' </summary>
    Public Function Initialize(ByVal K2CodeItem As K2Studio.CodeItem, ByVal K2Parent As SourceCode.K2PTI.IPTParent) As Boolean Implements SourceCode.K2PTI.IPTEventItem.Initialize

        Try
            oCodeItem = K2CodeItem
            m_control.oK2CodeItem = oCodeItem
            m_control.oParent = K2Parent
            m_control.InitializeControl()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
            Return False
        End Try

        Return True

    End Function

    Public Function GetControl() As System.Windows.Forms.UserControl Implements SourceCode.K2PTI.IPTEventItem.GetControl
        m_control.oK2CodeItem = oCodeItem
        Return m_control
    End Function

    ''' <summary>
    ''' Returns False when there is no control (ret keeps its Boolean default), True without
    ''' checking when the GUI option is off, and otherwise the control's own validation result.
    ''' </summary>
    Public Function Validate() As Boolean Implements SourceCode.K2PTI.IPTEventItem.Validate

        Dim ret As Boolean
        If m_control Is Nothing Then
            Return ret

        ElseIf m_control.optGUI.Checked = False Then
            Return True

        Else
            Return m_control.ValidateData()

        End If


    End Function

    Public Sub Save() Implements SourceCode.K2PTI.IPTEventItem.Save
        Try
            ' Saving the control's data comes first, so the event object holds the user's edits
            ' before code and XML are taken from it.
            m_control.SaveCodeItemData()

            If m_control.optGUI.Checked = True Then
                If m_control.chkScript.Checked = False Then
                    ' Code is regenerated only in GUI mode with the script option cleared;
                    ' otherwise the existing Code is left as it was.
                    oCodeItem.Code = m_control.oClientEventObject.GenerateEventCode(oCodeItem.Parent.Project)
                End If
            End If

            ' Template XML is written in every mode, after any code regeneration; errors are shown
            ' but not rethrown, so Save returns normally to the host.
            oCodeItem.PropertyTemplate.Data = m_control.oClientEventObject.XML()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try

    End Sub

    Public Sub Refresh(ByVal K2CodeItem As K2Studio.CodeItem) Implements SourceCode.K2PTI.IPTEventItem.Refresh

    End Sub
End Class
