''' <summary>
''' Builds and shows a modal property sheet for a K2Studio project. Execute stores the project, sets
''' the sheet's title, then calls the Get methods in a fixed order. Each Get method reads one part
''' of the project (general settings, working hours, export servers, references or imports), creates
''' an editor page from that part's property template and adds it to the sheet. They all share the
''' sheet field x and the project field m_Project, so the Get methods depend on Execute having set
''' m_Project first.
''' </summary>
Public Class Project
    Dim x As New PropSheet
    Dim m_Project As K2Studio.Project
    Dim m_WH As K2Studio.WorkingHours
    Dim m_data As K2Studio.DataFields
    Dim m_exportServer As K2Studio.ExportServers
    Dim m_References As K2Studio.References
    Dim m_StrTable As K2Studio.StringTable
    Dim m_Imports As K2Studio.Imports

    ''' <summary>
    ''' No return value is assigned, so callers receive Nothing. Once the dialog closes, the sheet
    ''' is disposed and replaced with a fresh one, so a later call does not add pages to a disposed
    ''' form still holding the previous project's pages.
    ''' </summary>
    Public Function Execute(ByVal Proj As K2Studio.Project)
        m_Project = Proj
        x.Text = Proj.Name & " Properties"
        Dim Root As TreeNode = x.AddRootNode("Title")
        Me.GetGeneralProject()
        Me.GetWorkingHours()
        Me.GetExportServers()
        Me.GetReferences()
        Me.GetImports()

        x.ShowDialog()
        x.Dispose()
        x = New PropSheet

    End Function

    Public Sub GetGeneralProject()
        Dim itm As SourceCode.K2PTI.IPTProjectGeneral
        Try
            Dim templateObj As K2Studio.PropertyTemplate = m_Project.PropertyTemplate
            itm = x.InstantiateObjectFromTemplate(templateObj, "General")
        Catch ex As Exception
            itm = Nothing
        End Try
        If (itm IsNot Nothing) Then
            itm.Initialize(m_Project, x.pc)
            x.AddPage("Project General", itm)
        Else
            x.AddPage("Project General", Nothing)
        End If
    End Sub
    Public Sub GetWorkingHours()
        ' This read is outside the Try, so if m_Project has not been set the method throws here.
        ' GetGeneralProject, by contrast, reads the project inside its Try and adds an empty page.
        m_WH = m_Project.WorkingHours
        Dim itm As SourceCode.K2PTI.IPTWorkingHours
        Try
            Dim templateObj As K2Studio.PropertyTemplate = m_WH.PropertyTemplate
            itm = x.InstantiateObjectFromTemplate(templateObj, "Working Hours")
        Catch ex As Exception
            itm = Nothing
        End Try
        If (itm IsNot Nothing) Then
            ' The page is initialized with the working-hours object itself, not the whole project.
            itm.Initialize(m_WH, x.pc)
            x.AddPage("Working Hours", itm)
        Else
            x.AddPage("Working Hours", Nothing)
        End If
    End Sub
    Public Sub GetDataFields()


    End Sub
    Public Sub GetExportServers()
        m_exportServer = m_Project.ExportServers
        Dim itm As SourceCode.K2PTI.IPTExportServers
        Try
            Dim templateObj As K2Studio.PropertyTemplate = m_exportServer.PropertyTemplate
            itm = x.InstantiateObjectFromTemplate(templateObj, "Export Servers")
        Catch ex As Exception
            itm = Nothing
        End Try
        If (itm IsNot Nothing) Then
            itm.Initialize(m_exportServer, x.pc)
            x.AddPage("Export Servers", itm)
        Else
            x.AddPage("Export Servers", Nothing)
        End If

    End Sub
    Public Sub GetReferences()
        m_References = m_Project.References
        Dim itm As SourceCode.K2PTI.IPTReferences
        Try
            Dim templateObj As K2Studio.PropertyTemplate = m_References.PropertyTemplate
            itm = x.InstantiateObjectFromTemplate(templateObj, "References")
        Catch ex As Exception
            itm = Nothing
        End Try
        If (itm IsNot Nothing) Then
            itm.Initialize(m_References, x.pc)
            x.AddPage("References", itm)
        Else
            x.AddPage("References", Nothing)
        End If

    End Sub

    Public Sub GetImports()
        m_Imports = m_Project.Imports
        Dim itm As SourceCode.K2PTI.IPTImports
        Try
            Dim templateObj As K2Studio.PropertyTemplate = m_Project.Imports.PropertyTemplate
            itm = x.InstantiateObjectFromTemplate(templateObj, "Imports")
        Catch ex As Exception
            itm = Nothing
        End Try
        If (itm IsNot Nothing) Then
            itm.Initialize(m_Imports, x.pc)
            x.AddPage("Imports", itm)
        Else
            x.AddPage("Imports", Nothing)
        End If

    End Sub

End Class
