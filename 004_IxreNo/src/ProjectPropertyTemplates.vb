''' <summary>
''' Lets the user choose which of the application's property templates each project part uses, then
''' applies the choices. Execute caches the project parts and puts five part captions in the
''' selection form's combo. The AddTemplatesFor methods then store, under each caption, the
''' available template names and the currently assigned name in the form's collections. If the
''' dialog returns OK, each Save method reads the chosen name stored under its caption in
''' m_SaveCollection and assigns the matching application template to its part. The captions are the
''' only link between the two phases, so they must match exactly across all methods.
''' </summary>
Public Class ProjectPropertyTemplates
    Dim frm As frmTemplateSelection = New frmTemplateSelection
    Dim m_Proj As K2Studio.Project
    Dim m_WH As K2Studio.WorkingHours
    Dim m_DF As K2Studio.DataFields
    Dim m_ES As K2Studio.ExportServers
    Dim m_Ref As K2Studio.References
    Dim templates As K2Studio.ApplicationPropertyTemplates
    Dim m_Imp As K2Studio.Imports

    Public Function Execute(ByVal Proj As K2Studio.Project)
        m_Proj = Proj
        m_WH = m_Proj.WorkingHours
        ' Data fields are read late-bound through Object, so ProcessDataFields is resolved at run
        ' time, and a missing member throws here outside any Try.
        m_DF = CObj(m_Proj).ProcessDataFields
        m_ES = m_Proj.ExportServers
        m_Ref = m_Proj.References
        m_Imp = m_Proj.Imports
        ' The captions also serve as the keys in the form's collections.
        frm.cmbObjName.Items.Clear()
        frm.cmbObjName.Items.Add("Project General")
        frm.cmbObjName.Items.Add("Working Hours")
        frm.cmbObjName.Items.Add("Export Servers")
        frm.cmbObjName.Items.Add("References")
        frm.cmbObjName.Items.Add("Imports")
        templates = m_Proj.Application.PropertyTemplates
        AddTemplatesForProject()
        AddTemplatesForWorkingHours()
        AddTemplatesForES()
        AddTemplatesForRef()
        AddTemplatesForImports()
        ' Only OK applies changes; any other dialog result leaves every template as it was.
        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            SaveProjTemplate()
            SaveWHTemplale()
            SaveDFTemplate()
            SaveESTemplate()
            SaveRefTemplate()
            SaveImpTemplate()
        End If

    End Function

    Public Sub AddTemplatesForProject()
        Dim colTemp As New Collection
        Try
            Dim projTemp2 As K2Studio.PropertyTemplate
            For i As Integer = 0 To templates.Project.Count - 1
                projTemp2 = templates.Project.Item(i)
                colTemp.Add(projTemp2.Name)
            Next
            ' Unlike the other AddTemplatesFor methods, the current name is read after the loop.
            ' If the project has no template, the name list is still filled and only the selected
            ' entry is skipped.
            Dim strTemp As String = m_Proj.PropertyTemplate.Name
            frm.m_SelectedTemplateColl.Add(strTemp, "Project General")
        Catch
        End Try
        ' This Add is outside the Try, so the caption gets a name list even when reading templates
        ' failed, possibly a partial or empty one.
        frm.m_ObjTemplateCollection.Add(colTemp, "Project General")
    End Sub

    Public Sub AddTemplatesForWorkingHours()
        Dim colTemp As New Collection
        Try
            Dim projTemp2 As K2Studio.PropertyTemplate
            ' Reading the current name before the loop means a failure here skips the loop. For
            ' example, with three working-hours templates and none assigned, the form gets an
            ' empty list and no selected entry.
            Dim strTemp As String = m_WH.PropertyTemplate.Name
            For i As Integer = 0 To templates.WorkingHours.Count - 1
                projTemp2 = templates.WorkingHours.Item(i)
                colTemp.Add(projTemp2.Name)
            Next
            frm.m_SelectedTemplateColl.Add(strTemp, "Working Hours")
        Catch
        End Try
        frm.m_ObjTemplateCollection.Add(colTemp, "Working Hours")
    End Sub

    Public Sub AddTemplatesForES()
        Dim colTemp As New Collection
        Try
            Dim projTemp2 As K2Studio.PropertyTemplate
            Dim strTemp As String = m_ES.PropertyTemplate.Name
            For i As Integer = 0 To templates.ExportServers.Count - 1
                projTemp2 = templates.ExportServers.Item(i)
                colTemp.Add(projTemp2.Name)
            Next
            frm.m_SelectedTemplateColl.Add(strTemp, "Export Servers")
        Catch
        End Try
        frm.m_ObjTemplateCollection.Add(colTemp, "Export Servers")
    End Sub

    Public Sub AddTemplatesForRef()
        Dim colTemp As New Collection
        Try
            Dim projTemp2 As K2Studio.PropertyTemplate
            Dim strTemp As String = m_Ref.PropertyTemplate.Name
            For i As Integer = 0 To templates.References.Count - 1
                projTemp2 = templates.References.Item(i)
                colTemp.Add(projTemp2.Name)
            Next
            frm.m_SelectedTemplateColl.Add(strTemp, "References")
        Catch
        End Try
        frm.m_ObjTemplateCollection.Add(colTemp, "References")
    End Sub

    Public Sub AddTemplatesForImports()
        Dim colTemp As New Collection
        Try
            Dim projTemp2 As K2Studio.PropertyTemplate
            Dim strTemp As String = m_Imp.PropertyTemplate.Name
            For i As Integer = 0 To templates.Imports.Count - 1
                projTemp2 = templates.Imports.Item(i)
                colTemp.Add(projTemp2.Name)
            Next
            frm.m_SelectedTemplateColl.Add(strTemp, "Imports")
        Catch
        End Try
        frm.m_ObjTemplateCollection.Add(colTemp, "Imports")
    End Sub

    Public Sub SaveProjTemplate()
        Dim projTemp2 As K2Studio.PropertyTemplate
        Dim strTemp As String
        Try
            ' If no choice is stored under this caption, reading it throws and the project's
            ' template is left unchanged.
            strTemp = CType(frm.m_SaveCollection("Project General"), String)
        Catch
            Exit Sub
        End Try

        ' The loop does not stop at the first match, so if two templates share the chosen name,
        ' the later one ends up assigned; if no name matches, nothing changes.
        For i As Integer = 0 To templates.Project.Count - 1
            projTemp2 = templates.Project.Item(i)
            If (projTemp2.Name = strTemp) Then
                m_Proj.PropertyTemplate = projTemp2
            End If
        Next
    End Sub

    Public Sub SaveWHTemplale()
        Dim projTemp2 As K2Studio.PropertyTemplate
        Dim strTemp As String
        Try
            strTemp = CType(frm.m_SaveCollection("Working Hours"), String)
        Catch
            Exit Sub
        End Try

        For i As Integer = 0 To templates.WorkingHours.Count - 1
            projTemp2 = templates.WorkingHours.Item(i)
            If (projTemp2.Name = strTemp) Then
                m_WH.PropertyTemplate = projTemp2
            End If
        Next
    End Sub

    Public Sub SaveDFTemplate()
        Dim projTemp2 As K2Studio.PropertyTemplate
        Dim strTemp As String
        Try
            ' This method is keyed by "Data Fields", a caption Execute does not add to the combo.
            ' When no value is stored under it, the method returns here without changes.
            strTemp = CType(frm.m_SaveCollection("Data Fields"), String)
        Catch
            Exit Sub
        End Try

        For i As Integer = 0 To templates.DataFields.Count - 1
            projTemp2 = templates.DataFields.Item(i)
            If (projTemp2.Name = strTemp) Then
                m_DF.PropertyTemplate = projTemp2
            End If
        Next
    End Sub

    Public Sub SaveESTemplate()
        Dim projTemp2 As K2Studio.PropertyTemplate
        Dim strTemp As String
        Try
            strTemp = CType(frm.m_SaveCollection("Export Servers"), String)
        Catch
            Exit Sub
        End Try

        For i As Integer = 0 To templates.ExportServers.Count - 1
            projTemp2 = templates.ExportServers.Item(i)
            If (projTemp2.Name = strTemp) Then
                m_ES.PropertyTemplate = projTemp2
            End If
        Next
    End Sub

    Public Sub SaveRefTemplate()
        Dim projTemp2 As K2Studio.PropertyTemplate
        Dim strTemp As String
        Try
            strTemp = CType(frm.m_SaveCollection("References"), String)
        Catch
            Exit Sub
        End Try

        For i As Integer = 0 To templates.References.Count - 1
            projTemp2 = templates.References.Item(i)
            If (projTemp2.Name = strTemp) Then
                m_Ref.PropertyTemplate = projTemp2
            End If
        Next
    End Sub

    ''' <summary>
    ''' This method is Private, unlike the other Save methods, so it is reached only through
    ''' Execute.
    ''' </summary>
    Private Sub SaveImpTemplate()
        Dim projTemp2 As K2Studio.PropertyTemplate
        Dim strTemp As String
        Try
            strTemp = CType(frm.m_SaveCollection("Imports"), String)
        Catch
            Exit Sub
        End Try

        For i As Integer = 0 To templates.Imports.Count - 1
            projTemp2 = templates.Imports.Item(i)
            If (projTemp2.Name = strTemp) Then
                m_Imp.PropertyTemplate = projTemp2
            End If
        Next
    End Sub

End Class
