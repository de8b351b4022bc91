''' <summary>
''' Lets the user pick the property template that a destination queue uses. Execute fills the
''' selection form with every destination-queue template name and the current name, both keyed by
''' the label "Dest. Queue General", and shows the form. On OK, SaveDQTemplate applies the chosen
''' name. That label string must match in the combo box, in both form collections and in the save
''' lookup.
''' </summary>
Public Class DestQueuePropertyTemplates
    Dim templates As K2Studio.ApplicationPropertyTemplates
    Dim m_DQ As K2Studio.DestinationQueue
    Dim frm As New frmTemplateSelection

    Public Function Execute(ByVal K2DQ As K2Studio.DestinationQueue)
        Dim i As Integer
        Dim name As String
        m_DQ = K2DQ
        frm.cmbObjName.Items.Clear()
        frm.cmbObjName.Items.Add("Dest. Queue General")

        templates = K2DQ.Application.PropertyTemplates

        AddTemplatesForDQGen()

        If frm.ShowDialog = DialogResult.OK Then
            SaveDQTemplate()
        End If
    End Function

    Private Sub AddTemplatesForDQGen()
        Dim DQ As New Collection
        Dim name As String
        Dim DQTemplate As K2Studio.PropertyTemplate

        Try
            Dim i As Integer
            For i = 0 To CType(templates.DestinationQueue, K2Studio.IPropertyTemplates).Count - 1
                DQTemplate = CType(templates.DestinationQueue, K2Studio.IPropertyTemplates).Item(i)
                DQ.Add(CType(DQTemplate, K2Studio.IPropertyTemplate).Name)
            Next
            name = m_DQ.PropertyTemplate.Name
            frm.m_SelectedTemplateColl.Add(name, "Dest. Queue General")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' This runs outside the Try, so the form gets an entry under this label even when the loop
        ' failed, possibly an empty one.
        frm.m_ObjTemplateCollection.Add(DQ, "Dest. Queue General")
    End Sub

    Private Sub SaveDQTemplate()
        Dim o_Dq As K2Studio.PropertyTemplate
        Dim i As Integer
        Dim name As String
        Try
            name = frm.m_SaveCollection.Item("Dest. Queue General")
        Catch
            Exit Sub
        End Try
        ' Every template is compared and the loop never exits early, so when two templates share
        ' the chosen name the later one ends up assigned. With no match, the queue keeps its
        ' template.
        For i = 0 To CType(templates.DestinationQueue, K2Studio.IPropertyTemplates).Count - 1
            o_Dq = CType(templates.DestinationQueue, K2Studio.IPropertyTemplates).Item(i)
            If CType(o_Dq, K2Studio.IPropertyTemplate).Name = name Then
                m_DQ.PropertyTemplate = o_Dq
            End If
        Next
    End Sub

End Class
