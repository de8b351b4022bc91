''' <summary>
''' Lets the user choose the property templates used by an escalation and by its Rule and Action
''' code items. Execute captures the three targets, puts three labels in the form's combo box and
''' fills the form's option and current-selection collections under the same labels. It then shows
''' the form, and the three Save steps run only on OK. Each label string is a key shared by
''' cmbObjName, m_ObjTemplateCollection, m_SelectedTemplateColl and m_SaveCollection, so changing
''' one spelling breaks the link.
''' </summary>
Public Class EscalationPropertyTemplates
    Dim templates As K2Studio.ApplicationPropertyTemplates
    Dim m_ES As K2Studio.Escalation
    Dim m_EsRule, m_EsAct As K2Studio.CodeItem
    Dim frm As New frmTemplateSelection

    Public Function Execute(ByVal K2ES As K2Studio.Escalation)
        m_ES = K2ES
        ' Rule and Action are read once here, and both the list and save steps use these
        ' references, so saving sets the template on the objects read now.
        m_EsRule = m_ES.Rule
        m_EsAct = m_ES.Action

        frm.cmbObjName.Items.Clear()
        frm.cmbObjName.Items.Add("Escalation General")
        frm.cmbObjName.Items.Add("Escalation Rule")
        frm.cmbObjName.Items.Add("Escalation Action")

        ' A failure here is swallowed and leaves templates as Nothing. The list steps then fail
        ' inside their own Try blocks and register empty lists.
        Try
            templates = K2ES.Application.PropertyTemplates
        Catch ex As Exception

        End Try
        AddTemplatesForEsc()
        AddTemplatesForER()
        AddTemplatesForEA()

        If frm.ShowDialog = DialogResult.OK Then
            SaveEscTemplate()
            SaveEscRuleTemplate()
            SaveEscActTemplate()
        End If
    End Function

    ''' <summary>
    ''' Builds the escalation template names in index order, from 0 to Count - 1. A failure partway
    ''' through keeps the names added so far.
    ''' </summary>
    Private Sub AddTemplatesForEsc()
        Dim Esc As New Collection
        Dim EsTemplate As K2Studio.PropertyTemplate

        Try
            Dim name As String
            Dim i As Integer
            For i = 0 To CType(templates.Escalation, K2Studio.IPropertyTemplates).Count - 1
                EsTemplate = CType(templates.Escalation, K2Studio.IPropertyTemplates).Item(i)
                Esc.Add(CType(EsTemplate, K2Studio.IPropertyTemplate).Name)
            Next
            name = m_ES.PropertyTemplate.Name
            frm.m_SelectedTemplateColl.Add(name, "Escalation General")
        Catch
        End Try

        frm.m_ObjTemplateCollection.Add(Esc, "Escalation General")
    End Sub

    Private Sub AddTemplatesForER()
        Dim Esrule As New Collection
        Dim EsRuleTemplate As K2Studio.PropertyTemplate

        Try
            Dim name As String
            Dim i As Integer
            For i = 0 To CType(templates.EscRule, K2Studio.IPropertyTemplates).Count - 1
                EsRuleTemplate = CType(templates.EscRule, K2Studio.IPropertyTemplates).Item(i)
                Esrule.Add(CType(EsRuleTemplate, K2Studio.IPropertyTemplate).Name)
            Next
            name = m_EsRule.PropertyTemplate.Name
            frm.m_SelectedTemplateColl.Add(name, "Escalation Rule")
        Catch
        End Try

        frm.m_ObjTemplateCollection.Add(Esrule, "Escalation Rule")
    End Sub

    Private Sub AddTemplatesForEA()
        Dim EsAct As New Collection
        Dim EsActTemplate As K2Studio.PropertyTemplate

        Try
            Dim name As String
            Dim i As Integer
            For i = 0 To CType(templates.EscAction, K2Studio.IPropertyTemplates).Count - 1
                EsActTemplate = CType(templates.EscAction, K2Studio.IPropertyTemplates).Item(i)
                EsAct.Add(CType(EsActTemplate, K2Studio.IPropertyTemplate).Name)
            Next
            name = m_EsAct.PropertyTemplate.Name
            frm.m_SelectedTemplateColl.Add(name, "Escalation Action")
        Catch
        End Try

        frm.m_ObjTemplateCollection.Add(EsAct, "Escalation Action")
    End Sub

    Private Sub SaveEscTemplate()
        Dim o_esc As K2Studio.PropertyTemplate
        Dim i As Integer
        Dim name As String
        Try
            ' If the form put nothing under this label in m_SaveCollection, the keyed lookup
            ' throws, and that is treated as no change.
            name = frm.m_SaveCollection.Item("Escalation General")
        Catch
            Exit Sub
        End Try

        ' Matching is by name across every template with no early exit. With templates named A, B
        ' and B at indexes 0 to 2 and "B" chosen, index 1 is assigned and then replaced by index
        ' 2.
        For i = 0 To CType(templates.Escalation, K2Studio.IPropertyTemplates).Count - 1
            o_esc = CType(templates.Escalation, K2Studio.IPropertyTemplates).Item(i)
            If CType(o_esc, K2Studio.IPropertyTemplate).Name = name Then
                m_ES.PropertyTemplate = o_esc
            End If
        Next
    End Sub

    Private Sub SaveEscRuleTemplate()
        Dim o_esc As K2Studio.PropertyTemplate
        Dim i As Integer
        Dim name As String
        Try
            name = frm.m_SaveCollection.Item("Escalation Rule")
        Catch
            Exit Sub
        End Try
        ' This is the same lookup as for the escalation, run against the EscRule group and applied
        ' to the rule code item.
        For i = 0 To CType(templates.EscRule, K2Studio.IPropertyTemplates).Count - 1
            o_esc = CType(templates.EscRule, K2Studio.IPropertyTemplates).Item(i)
            If CType(o_esc, K2Studio.IPropertyTemplate).Name = name Then
                m_EsRule.PropertyTemplate = o_esc
            End If
        Next
    End Sub

    Private Sub SaveEscActTemplate()
        Dim o_esc As K2Studio.PropertyTemplate
        Dim i As Integer
        Dim name As String
        Try
            name = frm.m_SaveCollection.Item("Escalation Action")
        Catch
            Exit Sub
        End Try
        For i = 0 To CType(templates.EscAction, K2Studio.IPropertyTemplates).Count - 1
            o_esc = CType(templates.EscAction, K2Studio.IPropertyTemplates).Item(i)
            If CType(o_esc, K2Studio.IPropertyTemplate).Name = name Then
                m_EsAct.PropertyTemplate = o_esc
            End If
        Next
    End Sub

End Class
