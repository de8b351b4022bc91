''' <summary>
''' Shows a modal property sheet for one code module, with a single general page built from the
''' module's property template. Execute must store the module in m_Mod before GetModuleProject runs,
''' because that step reads it.
''' </summary>
Public Class CodeModule
    Dim x As New PropSheet
    Dim m_Mod As K2Studio.CodeModule
    Public Function Execute(ByVal K2Module As K2Studio.CodeModule)
        m_Mod = K2Module
        x.Text = K2Module.Name & " Properties"
        x.AddRootNode("Title")
        GetModuleProject()
        x.ShowDialog()
        x.Dispose()
        ' The disposed sheet is replaced with a new one so a later Execute call on this instance
        ' does not reuse it.
        x = New PropSheet
    End Function

    Sub GetModuleProject()
        Dim PModule As SourceCode.K2PTI.IPTModuleGeneral
        Dim Module_t As K2Studio.PropertyTemplate

        Try
            Module_t = m_Mod.PropertyTemplate
            PModule = x.InstantiateObjectFromTemplate(Module_t, "General")
        Catch ex As Exception
            PModule = Nothing
        End Try
        If Not PModule Is Nothing Then
            PModule.Initialize(m_Mod, x.pc)
            x.AddPage("Module General", PModule)
        Else
            x.AddPage("Module General", Nothing)
        End If
    End Sub


End Class
