Imports sSG = SourceCode.K2PTI

Public Class Macros

    Private m_Macro As K2Studio.Macros
    Private m_References As K2Studio.References
    Private m_Imports As K2Studio.Imports
    Private x As New PropSheet

    ''' <summary>
    ''' Pages are added in call order, so References comes before Imports. Always returns Nothing.
    ''' </summary>
    Public Function Execute(ByVal Mac As K2Studio.Macros)
        'the public method that excutes this property sheet

        m_Macro = Mac
        'set the description of the form
        x.Text = "Macro Properties"

        'add all nodes for the various types of objects
        x.AddRootNode("Title")

        'add the references page (sSG.IPTReferences)
        GetReferences()

        'add the imports page (sSG.IPTImports)
        GetImports()

        x.ShowDialog()
        x.Dispose()
        x = New PropSheet

    End Function

    Public Sub GetReferences()
        Dim macRef As sSG.IPTReferences = Nothing


        'instantiate the references sheet (macRef)
        m_References = m_Macro.References
        ' Any failure reading or instantiating the template falls through to a Nothing page.
        Try
            'based on the template
            Dim PT As K2Studio.PropertyTemplate = m_References.PropertyTemplate
            macRef = x.InstantiateObjectFromTemplate(PT, "References")
        Catch ex As Exception
            macRef = Nothing
        End Try

        If Not macRef Is Nothing Then
            macRef.Initialize(m_References, x.pc)
            x.AddPage("References", macRef)
        Else
            ' The page is added even without a template, so the sheet always has both entries.
            x.AddPage("References", Nothing)
        End If


    End Sub

    Public Sub GetImports()
        Dim macImp As sSG.IPTImports

        'instantiate the imports sheet (macImp)
        m_Imports = m_Macro.Imports
        Try
            'based on the template
            Dim PT As K2Studio.PropertyTemplate = m_Macro.Imports.PropertyTemplate
            macImp = x.InstantiateObjectFromTemplate(PT, "Imports")
        Catch ex As Exception
            macImp = Nothing
        End Try

        If Not macImp Is Nothing Then
            macImp.Initialize(m_Imports, x.pc)
            x.AddPage("Imports", macImp)
        Else
            x.AddPage("Imports", Nothing)
        End If

    End Sub

End Class
