''' <summary>
''' Template dialog for a code module, which has a single section keyed "Module General".
''' </summary>
Public Class CodeModulePropertyTemplates

    Dim templates As K2Studio.ApplicationPropertyTemplates
    Dim m_Mod As K2Studio.CodeModule
    ''' <summary>
    ''' Created once per instance and nothing here clears its collections, so a second Execute adds
    ''' the same keys again.
    ''' </summary>
    Dim frm As New frmTemplateSelection

    ''' <summary>
    ''' Declared as a Function but returns no value, so callers get Nothing.
    ''' </summary>
    Public Function Execute(ByVal K2Mod As K2Studio.CodeModule)
        m_Mod = K2Mod


        frm.cmbObjName.Items.Clear()
        frm.cmbObjName.Items.Add("Module General")


        ' Must be set before AddTemplatesForModuleGen, which reads it.
        templates = m_Mod.Application.PropertyTemplates
        AddTemplatesForModuleGen()

        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            SaveModGeneralTemplate()
        End If
    End Function

#Region "Add Templates to Form"

    Private Sub AddTemplatesForModuleGen()

        Dim col As New Collection
        Dim i As Integer
        Dim strModTemplateName As String
        Dim PropTemplate As K2Studio.PropertyTemplate

        Try
            'loop through the templates collection for codemodules and add 
            'the names of the template to the frm collection that should show in the form combo
            For i = 0 To templates.CodeModule.Count - 1
                ' Names go in without keys, so duplicate template names are all kept, in list
                ' order.
                PropTemplate = templates.CodeModule.Item(i)
                col.Add(PropTemplate.Name)
            Next

            'add the origianlly set 
            'if no template was set for this module this expression will fail
            'and nothing will be added to the selectedtemplatecollectoin
            'which in turn sets everything to template
            'get the template that is currently set as the default property template
            strModTemplateName = m_Mod.PropertyTemplate.Name
            frm.m_SelectedTemplateColl.Add(strModTemplateName, "Module General")

        Catch ex As Exception

        End Try

        'Add whatever was selected to the selected template collection in the form and add the collection of templates to the
        'object template collection
        frm.m_ObjTemplateCollection.Add(col, "Module General")

    End Sub

#End Region

#Region "Save Each Template"

    'Save the selected template for Module General
    Private Sub SaveModGeneralTemplate()

        Dim i As Integer
        Dim selectedTemplateName As String
        Dim PropTemplate As K2Studio.PropertyTemplate

        Try
            ' If reading this entry fails, the module keeps its current template.
            selectedTemplateName = frm.m_SaveCollection("Module General")

        Catch ex As Exception
            Exit Sub

        End Try

        'Loop through the templates and once you've found a match
        'set the activity template to the template matching the selected template name.
        For i = 0 To templates.CodeModule.Count - 1
            PropTemplate = templates.CodeModule.Item(i)
            ' There is no Exit For: when names repeat, the last match wins, and with no match
            ' nothing is assigned.
            If PropTemplate.Name = selectedTemplateName Then
                m_Mod.PropertyTemplate = PropTemplate
            End If
        Next


    End Sub


#End Region
End Class
