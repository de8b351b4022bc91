' Connects a mail event's code item to the ServerMailCodeItem editing control. Initialize loads
' the property template's XML into a ServerMailObject and flags escalation mail. It then gives the
' code item, parent and mail object to the control and fills the control's fields. Save reads the
' fields back, stores the XML in the template and regenerates the item's code unless code mode is
' chosen. Validate skips the form checks in code mode.
Imports SourceCode.K2PTI

Public Class ServerMailEvent
    Implements IPTEventItem

    Public m_control As New ServerMailCodeItem
    Private oCodeItem As K2Studio.CodeItem
    Private oServerMail As ServerMailObject

    Public Function Initialize(ByVal K2CodeItem As K2Studio.CodeItem, ByVal K2Parent As SourceCode.K2PTI.IPTParent) As Boolean Implements SourceCode.K2PTI.IPTEventItem.Initialize

        Try

            Me.oCodeItem = K2CodeItem
            ' The mail object is built from the process that owns this item's activity, and its
            ' activity is set before the template XML is loaded.
            Me.oServerMail = New ServerMailObject(Me.oCodeItem.Parent.Activity.Process)
            Me.oServerMail.oActivity = K2CodeItem.Parent.Activity

            Me.oServerMail.XML = CType(K2CodeItem.PropertyTemplate, K2Studio.IPropertyTemplate).Data

            ' The template type name is compared as text, so every other template type leaves
            ' EscalationMail False.
            If CType(K2CodeItem.PropertyTemplate, K2Studio.IPropertyTemplate).Type.ToString = "SourceCode.K2StudioPropertyTemplates.EscalationMail" Then
                Me.oServerMail.EscalationMail = True
            Else
                Me.oServerMail.EscalationMail = False
            End If

            m_control.oK2CodeItem = Me.oCodeItem
            m_control.oParent = K2Parent
            m_control.oServerMailObj = Me.oServerMail

            ' This call comes after the control has been given the code item, parent and mail
            ' object.
            m_control.PopulateFields()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
            Return False
        End Try

        ' Returns False when loading failed, after the error is shown in a message box.
        Return True

    End Function

    Public Function GetControl() As System.Windows.Forms.UserControl Implements SourceCode.K2PTI.IPTEventItem.GetControl
        Return m_control
    End Function

    Public Function Validate() As Boolean Implements SourceCode.K2PTI.IPTEventItem.Validate

        ' With no control there is nothing to check, and code mode also passes without checking
        ' the form.
        If m_control Is Nothing Then
            Return True
        ElseIf m_control.optCode.Checked Then
            Return True
        Else
            Dim bReturn As Boolean = m_control.ValidateForm
            Return bReturn
        End If

    End Function

    Public Sub Save() Implements SourceCode.K2PTI.IPTEventItem.Save

        Try

            m_control.SaveForm()
            ' The field is read again from the control before its XML is stored, because SaveForm
            ' may hand back a different object.
            Me.oServerMail = m_control.oServerMailObj

            CType(Me.oCodeItem.PropertyTemplate, K2Studio.IPropertyTemplate).Data = Me.oServerMail.XML
            ' In code mode the user's own code is kept, and only the template XML is saved.
            If m_control.optCode.Checked = False Then
                Me.oCodeItem.Code = Me.oServerMail.GenerateCode(Me.oCodeItem.Parent.Project)
            End If
            Me.oCodeItem.SaveCodeWindow()

        Catch ex As Exception
            ' Errors are shown but not rethrown, so Save returns normally even when saving failed.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try

    End Sub

    Public Sub Refresh(ByVal K2CodeItem As K2Studio.CodeItem) Implements SourceCode.K2PTI.IPTEventItem.Refresh

    End Sub

End Class
