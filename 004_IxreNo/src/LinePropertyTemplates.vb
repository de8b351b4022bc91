Public Class LinePropertyTemplates

    Private frm As New frmTemplateSelection
    Private m_Line As K2Studio.Line
    Private m_Rule As K2Studio.CodeItem
    Private templates As K2Studio.ApplicationPropertyTemplates

    ''' <summary>
    ''' Call only once per instance. The keys added to frm's collections are never removed, and a
    ''' repeated Add of the same key throws.
    ''' </summary>
    Public Function Execute(ByVal K2Line As K2Studio.Line)
        'the public method that excutes this property sheet

        m_Line = K2Line
        ' This is outside any Try. If LineRule cannot be converted to CodeItem, Execute fails
        ' before the dialog opens.
        m_Rule = CType(m_Line.LineRule, K2Studio.CodeItem)


        'Insert the object names into the combobox
        frm.cmbObjName.Items.Clear()
        frm.cmbObjName.Items.Add("Line General")
        frm.cmbObjName.Items.Add("Line Rule")

        ' Must be set before the AddTemplatesFor calls and the Save methods, which all iterate
        ' over it.
        templates = m_Line.Application.PropertyTemplates()
        'Add templates for each object to a collection

        AddTemplatesForLine()
        AddTemplatesForLineRules()

        ' Both templates are saved only on OK.
        If frm.ShowDialog = DialogResult.OK Then
            SaveLineTemplate()
            SaveRuleTemplale()
        End If
    End Function


    Private Sub AddTemplatesForLine()
        'Description: Add templates for the line object only

        Dim objtemplatecoll As New Collection
        Dim LineTemplate As K2Studio.PropertyTemplate

        ' If the current template name can't be read, no selected entry is recorded, but the list
        ' is still added.
        Try
            'add templates for the object
            For i As Integer = 0 To templates.Line.Count() - 1
                LineTemplate = templates.Line.Item(i)
                objtemplatecoll.Add(LineTemplate.Name)
            Next
            Dim seltemplate As String = m_Line.PropertyTemplate.Name

            'add the selected template
            frm.m_SelectedTemplateColl.Add(seltemplate, "Line General")
        Catch
        End Try

        'add objtemplatecollection to the main collection
        frm.m_ObjTemplateCollection.Add(objtemplatecoll, "Line General")

    End Sub

    Private Sub AddTemplatesForLineRules()
        'Description: Add templates for the line rule object only

        Dim objtemplatecoll As New Collection
        Dim LineRuleTemplate As K2Studio.PropertyTemplate

        Try
            'add templates for the object
            For i As Integer = 0 To templates.LineRule.Count() - 1
                LineRuleTemplate = templates.LineRule.Item(i)
                objtemplatecoll.Add(LineRuleTemplate.Name)
            Next
            Dim seltemplate As String = m_Rule.PropertyTemplate.Name

            'add the selected template
            frm.m_SelectedTemplateColl.Add(seltemplate, "Line Rule")
        Catch
        End Try

        'add objtemplatecollection to the main collection
        frm.m_ObjTemplateCollection.Add(objtemplatecoll, "Line Rule")

    End Sub

    Private Sub SaveLineTemplate()

        Dim templatename As String
        Dim seltemplate As String
        Try
            ' No entry under this key leaves the line's template unchanged.
            seltemplate = CType(frm.m_SaveCollection.Item("Line General"), String)
        Catch
            Exit Sub
        End Try

        ' Matching is by name. If nothing matches, nothing is assigned, and with duplicate names
        ' the last one wins.
        For i As Integer = 0 To templates.Line.Count() - 1
            Dim keytemplate As K2Studio.PropertyTemplate = templates.Line.Item(i)
            templatename = keytemplate.Name
            If templatename = seltemplate Then
                m_Line.PropertyTemplate = keytemplate
            End If
        Next
    End Sub

    Private Sub SaveRuleTemplale()

        Dim templatename As String
        Dim seltemplate As String
        Try
            ' A missing key leaves the rule's template unchanged.
            seltemplate = CType(frm.m_SaveCollection.Item("Line Rule"), String)
        Catch
            Exit Sub
        End Try

        For i As Integer = 0 To templates.LineRule.Count() - 1
            Dim keytemplate As K2Studio.PropertyTemplate = templates.LineRule.Item(i)
            templatename = keytemplate.Name
            If templatename = seltemplate Then
                m_Rule.PropertyTemplate = keytemplate
            End If
        Next
    End Sub

End Class
