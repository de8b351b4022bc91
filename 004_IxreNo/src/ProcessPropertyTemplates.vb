''' <summary>
''' Lets the user choose, in frmTemplateSelection, which property template each of five process
''' parts uses, and applies the choice. Execute caches the process and its working hours, data
''' fields, XML fields and exception item, and fills the combobox with five part names. Each
''' AddTemplatesFor method then puts a collection of available template names into
''' frm.m_ObjTemplateCollection and the current name into frm.m_SelectedTemplateColl under a part
''' key. Only when the dialog returns OK does each Save method read the chosen name from
''' frm.m_SaveCollection under the same key and assign the matching template object, so the Add and
''' Save keys must stay identical.
''' </summary>
Public Class ProcessPropertyTemplates

    ''' <summary>
    ''' Created once with the class and reused by Execute. The form's collections carry data between
    ''' the Add and Save methods.
    ''' </summary>
    Private frm As New frmTemplateSelection
    Private m_Proc As K2Studio.Process
    Private m_WH As K2Studio.WorkingHours
    Private m_DF As K2Studio.DataFields
    Private m_Exception As K2Studio.CodeItem
    Private m_XMLFields As K2Studio.XmlFields
    ''' <summary>
    ''' Application-wide template lists, loaded in Execute and read by both the Add and the Save
    ''' steps.
    ''' </summary>
    Private templates As K2Studio.ApplicationPropertyTemplates

    Public Function Execute(ByVal Proc As K2Studio.Process)
        'the public method that excutes this property sheet

        'Get Current process
        m_Proc = Proc
        ' Cached here so the Save methods assign to the same objects whose current templates the
        ' Add methods read.
        m_WH = Proc.WorkingHours
        m_DF = Proc.DataFields
        m_Exception = Proc.Exception
        m_XMLFields = Proc.XmlFields

        'Insert the object names into the combobox
        frm.cmbObjName.Items.Clear()
        frm.cmbObjName.Items.Add("Process General")
        frm.cmbObjName.Items.Add("Working Hours")
        frm.cmbObjName.Items.Add("Data Fields")
        ' Collection keys ignore case, so the key "XML Fields" used below also matches this text.
        frm.cmbObjName.Items.Add("Xml Fields")
        frm.cmbObjName.Items.Add("Exceptions")

        templates = m_Proc.Application.PropertyTemplates
        'Add templates for each object to a collection

        AddTemplatesForProcess()
        AddTemplatesForWorkingHours()
        AddTemplatesForDataFields()
        AddTemplatesForXMLFields()
        AddTemplatesForExceptions()

        ' Cancel, or any result other than OK, skips every Save call and leaves all five templates
        ' as they were.
        If frm.ShowDialog = DialogResult.OK Then
            SaveProcTemplate()
            SaveWHTemplale()
            SaveDFTemplate()
            SaveXMLTemplate()
            SaveExcTemplate()
        End If
    End Function

    Private Sub AddTemplatesForProcess()
        'Description: Add templates for the process object only

        Dim objtemplatecoll As New Collection
        Dim procTemplate As K2Studio.PropertyTemplate

        ' Any exception, such as a process with no current template, drops only the selected-name
        ' entry. The name collection is still added below because that Add sits outside the Try.
        ' Here the loop runs first, so the names are filled before the current name is read.
        Try
            'add templates for the object
            For i As Integer = 0 To templates.Process.Count() - 1
                procTemplate = templates.Process.Item(i)
                ' Added without a key, so duplicate template names are kept. The Collection is
                ' 1-based, while templates.Process is walked from index 0 to Count - 1; for
                ' example, Count 3 gives i = 0, 1, 2.
                objtemplatecoll.Add(procTemplate.Name)
            Next

            Dim seltemplate As String = m_Proc.PropertyTemplate.Name
            'add the selected template
            frm.m_SelectedTemplateColl.Add(seltemplate, "Process General")
        Catch ex As Exception
        End Try

        'add objtemplatecollection to the main collection
        frm.m_ObjTemplateCollection.Add(objtemplatecoll, "Process General")

    End Sub

    Private Sub AddTemplatesForWorkingHours()
        'Description: Add templates for the working hours object only

        Dim objtemplatecoll As New Collection
        Dim WHTemplate As K2Studio.PropertyTemplate

        Try
            ' Unlike the process case, the current name is read before the loop, so if that read
            ' throws, the working-hours list is added empty.
            Dim seltemplate As String = m_WH.PropertyTemplate.Name
            'add templates for the object
            For i As Integer = 0 To templates.WorkingHours.Count() - 1
                WHTemplate = templates.WorkingHours.Item(i)
                objtemplatecoll.Add(WHTemplate.Name)
            Next

            'add the selected template
            frm.m_SelectedTemplateColl.Add(seltemplate, "Working Hours")
        Catch
        End Try

        'add objtemplatecollection to the main collection
        frm.m_ObjTemplateCollection.Add(objtemplatecoll, "Working Hours")

    End Sub

    Private Sub AddTemplatesForDataFields()
        'Description: Add templates for the data fields object only


        Dim objtemplatecoll As New Collection
        Dim DFTemplate As K2Studio.PropertyTemplate

        Try
            ' Same order as for working hours: a failing current-template read leaves the
            ' data-fields list empty.
            Dim seltemplate As String = m_DF.PropertyTemplate.Name
            'add templates for the object
            For i As Integer = 0 To templates.DataFields.Count() - 1
                DFTemplate = templates.DataFields.Item(i)
                objtemplatecoll.Add(DFTemplate.Name)
            Next

            'add the selected template
            frm.m_SelectedTemplateColl.Add(seltemplate, "Data Fields")
        Catch
        End Try

        'add objtemplatecollection to the main collection
        frm.m_ObjTemplateCollection.Add(objtemplatecoll, "Data Fields")

    End Sub

    Private Sub AddTemplatesForXMLFields()
        'Description: Add templates for the XML fields object only


        Dim objtemplatecoll As New Collection
        Dim XMLTemplate As K2Studio.PropertyTemplate

        Try
            ' Read before the loop again, so a missing current template yields an empty XML-fields
            ' list.
            Dim seltemplate As String = m_XMLFields.PropertyTemplate.Name
            'add templates for the object
            For i As Integer = 0 To templates.XmlFields.Count() - 1
                XMLTemplate = templates.XmlFields.Item(i)
                objtemplatecoll.Add(XMLTemplate.Name)
            Next

            'add the selected template
            frm.m_SelectedTemplateColl.Add(seltemplate, "XML Fields")
        Catch
        End Try

        'add objtemplatecollection to the main collection
        frm.m_ObjTemplateCollection.Add(objtemplatecoll, "XML Fields")

    End Sub

    Private Sub AddTemplatesForExceptions()
        'Description: Add templates for the exception object only


        Dim objtemplatecoll As New Collection
        Dim ExcTemplate As K2Studio.PropertyTemplate

        Try
            ' Read before the loop as well, so a missing current template yields an empty
            ' exceptions list.
            Dim seltemplate As String = m_Exception.PropertyTemplate.Name
            'add templates for the object
            For i As Integer = 0 To templates.Exception.Count() - 1
                ExcTemplate = templates.Exception.Item(i)
                objtemplatecoll.Add(ExcTemplate.Name)
            Next

            'add the selected template
            frm.m_SelectedTemplateColl.Add(seltemplate, "Exceptions")
        Catch
        End Try

        'add objtemplatecollection to the main collection
        frm.m_ObjTemplateCollection.Add(objtemplatecoll, "Exceptions")

    End Sub

    Private Sub SaveProcTemplate()

        Dim templatename As String
        Dim seltemplate As String
        ' Collection.Item throws for a missing key, so Exit Sub leaves the process template
        ' unchanged when the form saved nothing under "Process General".
        Try
            seltemplate = CType(frm.m_SaveCollection.Item("Process General"), String)
        Catch
            Exit Sub
        End Try

        ' Linear search by name with no Exit For. If two templates share the chosen name the last
        ' one wins, and if none matches, the property is not touched.
        For i As Integer = 0 To templates.Process.Count() - 1
            Dim keytemplate As K2Studio.PropertyTemplate = templates.Process.Item(i)
            templatename = keytemplate.Name
            If templatename = seltemplate Then
                m_Proc.PropertyTemplate = keytemplate
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same lookup as SaveProcTemplate under the "Working Hours" key, writing to the m_WH cached in
    ''' Execute.
    ''' </summary>
    Private Sub SaveWHTemplale()

        Dim templatename As String
        Dim seltemplate As String
        Try
            seltemplate = CType(frm.m_SaveCollection.Item("Working Hours"), String)
        Catch
            Exit Sub
        End Try

        For i As Integer = 0 To templates.WorkingHours.Count() - 1
            Dim keytemplate As K2Studio.PropertyTemplate = templates.WorkingHours.Item(i)
            templatename = keytemplate.Name
            If templatename = seltemplate Then
                m_WH.PropertyTemplate = keytemplate
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same lookup under the "Data Fields" key, writing to m_DF.
    ''' </summary>
    Private Sub SaveDFTemplate()

        Dim templatename As String
        Dim seltemplate As String
        Try
            seltemplate = CType(frm.m_SaveCollection.Item("Data Fields"), String)
        Catch
            Exit Sub
        End Try

        For i As Integer = 0 To templates.DataFields.Count() - 1
            Dim keytemplate As K2Studio.PropertyTemplate = templates.DataFields.Item(i)
            templatename = keytemplate.Name
            If templatename = seltemplate Then
                m_DF.PropertyTemplate = keytemplate
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same lookup under the "XML Fields" key, writing to m_XMLFields.
    ''' </summary>
    Private Sub SaveXMLTemplate()

        Dim templatename As String
        Dim seltemplate As String
        Try
            seltemplate = CType(frm.m_SaveCollection.Item("XML Fields"), String)
        Catch
            Exit Sub
        End Try

        For i As Integer = 0 To templates.XmlFields.Count() - 1
            Dim keytemplate As K2Studio.PropertyTemplate = templates.XmlFields.Item(i)
            templatename = keytemplate.Name
            If templatename = seltemplate Then
                m_XMLFields.PropertyTemplate = keytemplate
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same lookup under the "Exceptions" key, writing to m_Exception.
    ''' </summary>
    Private Sub SaveExcTemplate()

        Dim templatename As String
        Dim seltemplate As String
        Try
            seltemplate = CType(frm.m_SaveCollection.Item("Exceptions"), String)
        Catch
            Exit Sub
        End Try

        For i As Integer = 0 To templates.Exception.Count() - 1
            Dim keytemplate As K2Studio.PropertyTemplate = templates.Exception.Item(i)
            templatename = keytemplate.Name
            If templatename = seltemplate Then
                m_Exception.PropertyTemplate = keytemplate
            End If
        Next
    End Sub

End Class
