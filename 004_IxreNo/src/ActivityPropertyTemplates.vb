''' <summary>
''' Lets the user pick a property template for an activity and for each of its eight sub-objects
''' through a selection dialog, then applies the picks. Execute caches the activity, its sub-objects
''' and the application's template lists in fields, then fills the dialog's combobox. It calls one
''' Add routine per section to load two form collections keyed by section name: the available
''' template names and the currently assigned name. Only after the dialog returns OK does one Save
''' routine per section read the chosen name under the same key and assign the matching template
''' object; a cancel writes nothing back.
''' </summary>
Public Class ActivityPropertyTemplates

    ''' <summary>
    ''' Created once with the class and shared by every Add and Save routine, so the collections
    ''' filled before ShowDialog are the same ones read after it.
    ''' </summary>
    Dim frm As New frmTemplateSelection
    ''' <summary>
    ''' Set by Execute; every Add and Save routine depends on this and the other object fields, so
    ''' they must only run after Execute has filled them.
    ''' </summary>
    Dim m_Act As K2Studio.Activity
    Dim m_WH As K2Studio.WorkingHours
    Dim m_DF As K2Studio.DataFields

    ''' <summary>
    ''' The five rule-type sub-objects of the activity; each Save routine assigns a template to one
    ''' of these, not to the activity itself.
    ''' </summary>
    Dim m_SRule As K2Studio.CodeItem
    Dim m_PRule As K2Studio.CodeItem
    Dim m_SucRule As K2Studio.CodeItem
    Dim m_DestRule As K2Studio.CodeItem
    Dim m_Exception As K2Studio.CodeItem

    ''' <summary>
    ''' The application-wide lists of available templates, one list per section, read both when
    ''' filling the form and when resolving the chosen name back to a template object.
    ''' </summary>
    Dim templates As K2Studio.ApplicationPropertyTemplates

    Dim m_XMLFields As K2Studio.XmlFields

    ''' <summary>
    ''' Entry point. The order is fixed: cache fields, fill the form, show it modally, then save.
    ''' </summary>
    Public Function Execute(ByVal Act As K2Studio.Activity)
        'This function is called when the user right clicks on an
        'activity and clicks IxreNo templates.

        'Put the activity object that comes in to a class wide variable
        m_Act = Act

        ' The templates come from the activity's application, so the lists offered are the ones
        ' defined for that application.
        templates = m_Act.Application.PropertyTemplates

        'Put all the neccessary sub-modules into variables
        m_WH = m_Act.WorkingHours
        m_DF = m_Act.DataFields
        m_SRule = m_Act.StartRule
        m_PRule = m_Act.PrecRule
        m_SucRule = m_Act.SucRule
        m_DestRule = m_Act.DestRule
        m_Exception = m_Act.Exception
        m_XMLFields = m_Act.XmlFields

        'Add the objects to the form's combobox
        frm.cmbObjName.Items.Clear()
        ' These nine entries match, one for one, the section keys used by the Add and Save
        ' routines below.
        frm.cmbObjName.Items.Add("Activity General")
        frm.cmbObjName.Items.Add("Working Hours")
        frm.cmbObjName.Items.Add("Data Fields")
        frm.cmbObjName.Items.Add("Xml Fields")
        frm.cmbObjName.Items.Add("Preceding Rule")
        frm.cmbObjName.Items.Add("Start Rule")
        frm.cmbObjName.Items.Add("Destination Rule")
        frm.cmbObjName.Items.Add("Succeeding Rule")
        frm.cmbObjName.Items.Add("Exceptions")

        'Add templates for each section
        AddTemplatesForActivity()
        ' Each Add routine is independent; one failing to read the current template only drops
        ' that section's current selection.
        AddTemplatesForWorkingHours()
        AddTemplatesForDataFields()
        AddTemplatesForXMLFields()
        AddTemplatesForPrecedingRule()
        AddTemplatesForStartRule()
        AddTemplatesForDestRule()
        AddTemplatesForSucRule()
        AddTemplatesForExceptions()

        'IF user clicks okay begin to save the new templates to the objects
        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Each Save routine touches only its own object, so the order of these calls does not
            ' change the result.
            SaveActTemplate()
            SaveWHTemplale()
            SaveDFTemplate()
            SaveXMLTemplate()
            SaveSRuleTemplate()
            SavePrecRuleTemplate()
            SaveDestRuleTemplate()
            SaveSucRuleTemplate()
            SaveExcTemplate()

        End If

    End Function

    'All the below functions do the same thing basically
    'loop through a list of templates and add them to collections
    'the current template is tracked in the collection also

#Region "Add Templates to Form"

    Private Sub AddTemplatesForActivity()

        ' A Microsoft.VisualBasic.Collection of template names, in the order the application's
        ' list holds them.
        Dim col As New Collection
        Dim i As Integer
        Dim strAct As String
        Dim PropTemplate As K2Studio.PropertyTemplate

        Try
            ' The current name is read after the list, so a missing template leaves the list filled.

            For i = 0 To templates.Activity.Count - 1
                PropTemplate = templates.Activity.Item(i)
                col.Add(PropTemplate.Name)
            Next
            ' Throws if the activity has no template assigned, which jumps to the Catch and skips
            ' the next line.
            strAct = m_Act.PropertyTemplate.Name


            ' Keyed by the section name, so a section appears in this collection only when it has
            ' a current template.
            frm.m_SelectedTemplateColl.Add(strAct, "Activity General")

        Catch ex As Exception

        End Try


        ' Runs after the Try in every case, so each section always gets an entry in the list
        ' collection, even an empty one when no templates exist.
        frm.m_ObjTemplateCollection.Add(col, "Activity General")

    End Sub

    Private Sub AddTemplatesForWorkingHours()

        Dim col As New Collection
        Dim i As Integer
        Dim strWH As String
        Dim PropTemplate As K2Studio.PropertyTemplate

        Try

            For i = 0 To templates.WorkingHours.Count - 1
                PropTemplate = templates.WorkingHours.Item(i)
                col.Add(PropTemplate.Name)
            Next
            ' Same pattern as the activity section: a Nothing template on the working hours object
            ' raises here and leaves only the name list registered.
            strWH = m_WH.PropertyTemplate.Name

            frm.m_SelectedTemplateColl.Add(strWH, "Working Hours")

        Catch

        End Try
        ' Registered outside the Try, like every other section, so the form can offer choices even
        ' when no current template could be read.
        frm.m_ObjTemplateCollection.Add(col, "Working Hours")

    End Sub

    Private Sub AddTemplatesForDataFields()

        Dim col As New Collection
        Dim i As Integer
        Dim strDF As String
        Dim PropTemplate As K2Studio.PropertyTemplate

        Try

            For i = 0 To templates.DataFields.Count - 1
                PropTemplate = templates.DataFields.Item(i)
                col.Add(PropTemplate.Name)
            Next
            ' Reading the current data fields template; a failure here is swallowed and the
            ' section simply starts with no current selection.
            strDF = m_DF.PropertyTemplate.Name

            frm.m_SelectedTemplateColl.Add(strDF, "Data Fields")

        Catch

        End Try
        ' The section key must match the one SaveDFTemplate reads from the save collection.
        frm.m_ObjTemplateCollection.Add(col, "Data Fields")

    End Sub

    Private Sub AddTemplatesForXMLFields()

        Dim col As New Collection
        Dim i As Integer
        Dim strXML As String
        Dim PropTemplate As K2Studio.PropertyTemplate

        Try

            For i = 0 To templates.XmlFields.Count - 1
                PropTemplate = templates.XmlFields.Item(i)
                col.Add(PropTemplate.Name)
            Next
            strXML = m_XMLFields.PropertyTemplate.Name

            ' This section's key is spelled "XML Fields" while the combobox text is "Xml Fields";
            ' Collection keys are compared without regard to case.
            frm.m_SelectedTemplateColl.Add(strXML, "XML Fields")

        Catch

        End Try
        ' The key also has to match the one SaveXMLTemplate reads.
        frm.m_ObjTemplateCollection.Add(col, "XML Fields")

    End Sub

    Private Sub AddTemplatesForStartRule()

        Dim col As New Collection
        Dim i As Integer
        Dim strStartRule As String
        Dim PropTemplate As K2Studio.PropertyTemplate

        Try

            For i = 0 To templates.StartRule.Count - 1
                PropTemplate = templates.StartRule.Item(i)
                col.Add(PropTemplate.Name)
            Next
            ' The start rule's current template name; Nothing here leaves the section without a
            ' current selection.
            strStartRule = m_SRule.PropertyTemplate.Name

            frm.m_SelectedTemplateColl.Add(strStartRule, "Start Rule")
        Catch

        End Try
        frm.m_ObjTemplateCollection.Add(col, "Start Rule")

    End Sub

    Private Sub AddTemplatesForPrecedingRule()

        Dim col As New Collection
        Dim i As Integer
        Dim strPrecRule As String
        Dim PropTemplate As K2Studio.PropertyTemplate

        Try

            For i = 0 To templates.PrecRule.Count - 1
                PropTemplate = templates.PrecRule.Item(i)
                col.Add(PropTemplate.Name)
            Next
            strPrecRule = m_PRule.PropertyTemplate.Name

            ' Preceding rule section; same keyed pairing as the others.
            frm.m_SelectedTemplateColl.Add(strPrecRule, "Preceding Rule")

        Catch

        End Try
        frm.m_ObjTemplateCollection.Add(col, "Preceding Rule")
    End Sub

    Private Sub AddTemplatesForDestRule()

        Dim col As New Collection
        Dim i As Integer
        Dim strDestRule As String
        Dim PropTemplate As K2Studio.PropertyTemplate

        Try

            For i = 0 To templates.DestRule.Count - 1
                PropTemplate = templates.DestRule.Item(i)
                col.Add(PropTemplate.Name)
            Next
            strDestRule = m_DestRule.PropertyTemplate.Name

            ' Destination rule key; it must agree with SaveDestRuleTemplate and the combobox
            ' entry.
            frm.m_SelectedTemplateColl.Add(strDestRule, "Destination Rule")

        Catch

        End Try
        frm.m_ObjTemplateCollection.Add(col, "Destination Rule")

    End Sub

    Private Sub AddTemplatesForSucRule()

        Dim col As New Collection
        Dim i As Integer
        Dim strSucRule As String
        Dim PropTemplate As K2Studio.PropertyTemplate

        Try

            For i = 0 To templates.SucRule.Count - 1
                PropTemplate = templates.SucRule.Item(i)
                col.Add(PropTemplate.Name)
            Next
            strSucRule = m_SucRule.PropertyTemplate.Name

            frm.m_SelectedTemplateColl.Add(strSucRule, "Succeeding Rule")

        Catch

        End Try
        ' Succeeding rule list, always registered whatever happened in the Try.
        frm.m_ObjTemplateCollection.Add(col, "Succeeding Rule")

    End Sub

    Private Sub AddTemplatesForExceptions()

        Dim col As New Collection
        Dim i As Integer
        Dim strExc As String
        Dim PropTemplate As K2Studio.PropertyTemplate

        Try

            For i = 0 To templates.Exception.Count - 1
                PropTemplate = templates.Exception.Item(i)
                col.Add(PropTemplate.Name)
            Next
            strExc = m_Exception.PropertyTemplate.Name

            frm.m_SelectedTemplateColl.Add(strExc, "Exceptions")

        Catch

        End Try
        ' Last section added; all nine keys now exist in the list collection.
        frm.m_ObjTemplateCollection.Add(col, "Exceptions")

    End Sub

#End Region

    'Now save the templates
#Region "Save Each Template"

    Private Sub SaveActTemplate()

        Dim i As Integer
        Dim selectedTemplateName As String
        Dim PropTemplate As K2Studio.PropertyTemplate

        Try
            ' Looking up a key that the form never stored throws, which is why the read sits in a
            ' Try.
            selectedTemplateName = frm.m_SaveCollection("Activity General")

        Catch
            ' With no stored selection the section keeps whatever template it already had.
            Exit Sub

        End Try

        ' Matching is by name only. The loop does not stop at the first hit, so with duplicate
        ' names the last one wins: for names "A", "B", "A" and selection "A", index 2 is the one
        ' assigned.
        For i = 0 To templates.Activity.Count - 1
            PropTemplate = templates.Activity.Item(i)
            ' If no template has the selected name, nothing is assigned and the activity keeps its
            ' current template.
            If PropTemplate.Name = selectedTemplateName Then
                m_Act.PropertyTemplate = PropTemplate
            End If
        Next

    End Sub

    Private Sub SaveWHTemplale()

        Dim i As Integer
        Dim selectedTemplateName As String
        Dim PropTemplate As K2Studio.PropertyTemplate

        Try
            selectedTemplateName = frm.m_SaveCollection("Working Hours")

        Catch
            Exit Sub

        End Try

        ' Same name-to-object lookup for working hours.
        For i = 0 To templates.WorkingHours.Count - 1
            PropTemplate = templates.WorkingHours.Item(i)
            If PropTemplate.Name = selectedTemplateName Then
                m_WH.PropertyTemplate = PropTemplate
            End If
        Next

    End Sub

    Private Sub SaveDFTemplate()

        Dim i As Integer
        Dim selectedTemplateName As String
        Dim PropTemplate As K2Studio.PropertyTemplate

        Try
            selectedTemplateName = frm.m_SaveCollection("Data Fields")

        Catch
            Exit Sub

        End Try

        ' Resolves the chosen data fields name against the application's data fields list, not any
        ' other section's.
        For i = 0 To templates.DataFields.Count - 1
            PropTemplate = templates.DataFields.Item(i)
            If PropTemplate.Name = selectedTemplateName Then
                m_DF.PropertyTemplate = PropTemplate
            End If
        Next

    End Sub

    Private Sub SaveXMLTemplate()

        Dim i As Integer
        Dim selectedTemplateName As String
        Dim PropTemplate As K2Studio.PropertyTemplate

        Try
            selectedTemplateName = frm.m_SaveCollection("XML Fields")

        Catch
            Exit Sub

        End Try

        ' Looks up the "XML Fields" entry written by the form; a missing key exits above without
        ' change.
        For i = 0 To templates.XmlFields.Count - 1
            PropTemplate = templates.XmlFields.Item(i)
            If PropTemplate.Name = selectedTemplateName Then
                m_XMLFields.PropertyTemplate = PropTemplate
            End If
        Next

    End Sub

    Private Sub SaveSRuleTemplate()

        Dim i As Integer
        Dim selectedTemplateName As String
        Dim PropTemplate As K2Studio.PropertyTemplate

        Try
            selectedTemplateName = frm.m_SaveCollection("Start Rule")

        Catch
            Exit Sub

        End Try

        ' Start rule lookup; it writes to the rule sub-object cached in Execute.
        For i = 0 To templates.StartRule.Count - 1
            PropTemplate = templates.StartRule.Item(i)
            If PropTemplate.Name = selectedTemplateName Then
                m_SRule.PropertyTemplate = PropTemplate
            End If
        Next

    End Sub

    Private Sub SavePrecRuleTemplate()

        Dim i As Integer
        Dim selectedTemplateName As String
        Dim PropTemplate As K2Studio.PropertyTemplate

        Try
            selectedTemplateName = frm.m_SaveCollection("Preceding Rule")

        Catch
            Exit Sub

        End Try

        ' Preceding rule lookup; this routine runs after the start rule save, which has no effect
        ' on it.
        For i = 0 To templates.PrecRule.Count - 1
            PropTemplate = templates.PrecRule.Item(i)
            If PropTemplate.Name = selectedTemplateName Then
                m_PRule.PropertyTemplate = PropTemplate
            End If
        Next

    End Sub

    Private Sub SaveDestRuleTemplate()

        Dim i As Integer
        Dim selectedTemplateName As String
        Dim PropTemplate As K2Studio.PropertyTemplate

        Try
            selectedTemplateName = frm.m_SaveCollection("Destination Rule")

        Catch
            Exit Sub

        End Try

        ' Destination rule lookup, same rules for no match and duplicate names.
        For i = 0 To templates.DestRule.Count - 1
            PropTemplate = templates.DestRule.Item(i)
            If PropTemplate.Name = selectedTemplateName Then
                m_DestRule.PropertyTemplate = PropTemplate
            End If
        Next

    End Sub

    Private Sub SaveSucRuleTemplate()

        Dim i As Integer
        Dim selectedTemplateName As String
        Dim PropTemplate As K2Studio.PropertyTemplate

        Try
            selectedTemplateName = frm.m_SaveCollection("Succeeding Rule")

        Catch
            Exit Sub

        End Try

        For i = 0 To templates.SucRule.Count - 1
            PropTemplate = templates.SucRule.Item(i)
            If PropTemplate.Name = selectedTemplateName Then
                ' Assigning to the cached sub-object updates the activity's succeeding rule, since
                ' the field holds the object read from the activity.
                m_SucRule.PropertyTemplate = PropTemplate
            End If
        Next

    End Sub

    Private Sub SaveExcTemplate()

        Dim i As Integer
        Dim selectedTemplateName As String
        Dim PropTemplate As K2Studio.PropertyTemplate

        Try
            selectedTemplateName = frm.m_SaveCollection("Exceptions")

        Catch
            Exit Sub

        End Try

        ' Exceptions lookup; it is the last save, and it follows the same pattern as the others.
        For i = 0 To templates.Exception.Count - 1
            PropTemplate = templates.Exception.Item(i)
            If PropTemplate.Name = selectedTemplateName Then
                ' Each match overwrites the previous one, so only the final matching template
                ' stays assigned.
                m_Exception.PropertyTemplate = PropTemplate
            End If
        Next

    End Sub

#End Region

End Class
