''' <summary>
''' Lets the user choose the property templates of an event, of its CodeItem and of its Exception
''' code item. Execute reads the application's template groups and the two code items, and puts
''' three labels in the combo box. For each label it stores the available template names and the
''' current name in the form's collections. After the form returns OK, the three Save steps look up
''' the chosen name by label and assign the matching template. The labels are keys shared by the
''' combo box, both form collections and m_SaveCollection, so they must stay identical.
''' </summary>
Public Class EventPropertyTemplates
    Dim frm As New frmTemplateSelection
    Dim m_Event As K2Studio.Event
    Dim m_CodeItem, m_Exception As K2Studio.CodeItem
    Dim templates As K2Studio.ApplicationPropertyTemplates
    Public Function Execute(ByVal Ev As K2Studio.Event)
        m_Event = Ev
        ' This is not wrapped in a Try, so a failure here exits Execute before the form is filled
        ' or shown.
        templates = m_Event.Application.PropertyTemplates
        m_CodeItem = m_Event.CodeItem
        m_Exception = m_Event.Exception

        frm.cmbObjName.Items.Clear()
        frm.cmbObjName.Items.Add("Event General")
        frm.cmbObjName.Items.Add("Event Code Item")
        frm.cmbObjName.Items.Add("Exceptions")

        AddTemplatesForEvent()
        AddTemplatesForCodeItem()
        AddTemplatesForExceptions()

        ' Each save step is independent, so a missing choice under one label does not stop the
        ' others.
        If frm.ShowDialog = DialogResult.OK Then
            SaveEventTemplate()
            SaveCITemplale()
            SaveExcTemplate()
        End If
    End Function
    Private Sub AddTemplatesForEvent()
        Dim Eve As New Collection

        Dim EveTemplate As K2Studio.PropertyTemplate

        ' The current template is read after the list. If it can't be read, no preselection is
        ' stored, but the list is kept.
        Try
            Dim name As String
            Dim i As Integer
            For i = 0 To CType(templates.Event, K2Studio.IPropertyTemplates).Count - 1
                EveTemplate = CType(templates.Event, K2Studio.IPropertyTemplates).Item(i)
                Eve.Add(CType(EveTemplate, K2Studio.IPropertyTemplate).Name)
            Next
            name = m_Event.PropertyTemplate.Name
            frm.m_SelectedTemplateColl.Add(name, "Event General")
        Catch
        End Try

        frm.m_ObjTemplateCollection.Add(Eve, "Event General")
    End Sub

    ''' <summary>
    ''' Builds the code item options from templates.EventCodeItem and preselects the current
    ''' template's name. A failure partway through the loop still registers the names gathered so
    ''' far.
    ''' </summary>
    Private Sub AddTemplatesForCodeItem()
        Dim CodeItem As New Collection
        Dim CiTemplate As K2Studio.PropertyTemplate

        Try
            Dim name As String
            Dim i As Integer
            For i = 0 To CType(templates.EventCodeItem, K2Studio.IPropertyTemplates).Count - 1
                CiTemplate = CType(templates.EventCodeItem, K2Studio.IPropertyTemplates).Item(i)
                CodeItem.Add(CType(CiTemplate, K2Studio.IPropertyTemplate).Name)
            Next
            name = m_CodeItem.PropertyTemplate.Name
            frm.m_SelectedTemplateColl.Add(name, "Event Code Item")
        Catch
        End Try

        frm.m_ObjTemplateCollection.Add(CodeItem, "Event Code Item")
    End Sub

    Private Sub AddTemplatesForExceptions()
        Dim ExcItem As New Collection
        Dim ExTemplate As K2Studio.PropertyTemplate

        Try
            Dim name As String
            Dim i As Integer
            For i = 0 To CType(templates.Exception, K2Studio.IPropertyTemplates).Count - 1
                ExTemplate = CType(templates.Exception, K2Studio.IPropertyTemplates).Item(i)
                ExcItem.Add(CType(ExTemplate, K2Studio.IPropertyTemplate).Name)
            Next
            name = m_Exception.PropertyTemplate.Name
            frm.m_SelectedTemplateColl.Add(name, "Exceptions")
        Catch
        End Try

        frm.m_ObjTemplateCollection.Add(ExcItem, "Exceptions")
    End Sub

    Private Sub SaveEventTemplate()
        Dim o_eve As K2Studio.PropertyTemplate
        Dim i As Integer
        Dim name As String

        Try
            ' The lookup throws when no choice was saved under this label, and the sub then
            ' returns without touching the event.
            name = frm.m_SaveCollection.Item("Event General")
        Catch
            Exit Sub
        End Try

        ' Every template is compared and none ends the loop. For templates named X, Y and Y at
        ' indexes 0 to 2 with "Y" chosen, index 1 is assigned and then overwritten by index 2.
        For i = 0 To CType(templates.Event, K2Studio.IPropertyTemplates).Count - 1
            o_eve = CType(templates.Event, K2Studio.IPropertyTemplates).Item(i)
            If CType(o_eve, K2Studio.IPropertyTemplate).Name = name Then
                m_Event.PropertyTemplate = o_eve
            End If
        Next
    End Sub

    Private Sub SaveExcTemplate()
        Dim o_exc As K2Studio.PropertyTemplate
        Dim i As Integer
        Dim name As String
        Try
            name = frm.m_SaveCollection.Item("Exceptions")
        Catch
            Exit Sub
        End Try

        For i = 0 To CType(templates.Exception, K2Studio.IPropertyTemplates).Count - 1
            o_exc = CType(templates.Exception, K2Studio.IPropertyTemplates).Item(i)
            If CType(o_exc, K2Studio.IPropertyTemplate).Name = name Then
                m_Exception.PropertyTemplate = o_exc
            End If
        Next
    End Sub

    Private Sub SaveCITemplale()
        Dim o_ci As K2Studio.PropertyTemplate
        Dim i As Integer
        Dim name As String
        Try
            name = frm.m_SaveCollection.Item("Event Code Item")
        Catch
            Exit Sub
        End Try
        ' This writes to m_CodeItem, the object captured in Execute, not to a new read of the
        ' event's CodeItem.
        For i = 0 To CType(templates.EventCodeItem, K2Studio.IPropertyTemplates).Count - 1
            o_ci = CType(templates.EventCodeItem, K2Studio.IPropertyTemplates).Item(i)
            If CType(o_ci, K2Studio.IPropertyTemplate).Name = name Then
                m_CodeItem.PropertyTemplate = o_ci
            End If
        Next

    End Sub

End Class
