' Stand-in for the studio program's part (see Host.vb): the verbs that add an event or an escalation
' to the sample activity, run the template the studio's registry names for it, and print what the
' template wrote.
Public Module EventVerbs

    ' event <Template> [--again]
    Public Function RunEvent(ByVal oApp As K2Studio.Application, ByVal args As String()) As Integer
        Dim oTemplate As K2Studio.Template = FindTemplate(oApp.Templates.Event, args)
        If oTemplate Is Nothing Then Return 2
        Dim oPlugIn As SourceCode.K2PTI.ITEvent = CType(CreatePlugIn(oTemplate), SourceCode.K2PTI.ITEvent)
        Dim oActivity As K2Studio.Activity = SampleActivity(oApp)
        Dim oEvent As K2Studio.Event = oActivity.Events.Add(oTemplate.Name & (oActivity.Events.Count + 1))
        For iPass As Integer = 1 To Passes(args)
            Console.WriteLine("Execute returned " & oPlugIn.Execute(oEvent))
            PrintEvent(oEvent)
        Next
        Return 0
    End Function

    ' escalation <Template> [--again]
    Public Function RunEscalation(ByVal oApp As K2Studio.Application, ByVal args As String()) As Integer
        Dim oTemplate As K2Studio.Template = FindTemplate(oApp.Templates.Escalation, args)
        If oTemplate Is Nothing Then Return 2
        Dim oPlugIn As SourceCode.K2PTI.ITEscalation = CType(CreatePlugIn(oTemplate), SourceCode.K2PTI.ITEscalation)
        Dim oActivity As K2Studio.Activity = SampleActivity(oApp)
        Dim oEscalation As K2Studio.Escalation = oActivity.Escalations.Add(oTemplate.Name & (oActivity.Escalations.Count + 1))
        For iPass As Integer = 1 To Passes(args)
            Console.WriteLine("Execute returned " & oPlugIn.Execute(oEscalation))
            PrintEscalation(oEscalation)
        Next
        Return 0
    End Function

    Private Function FindTemplate(ByVal oTemplates As K2Studio.Templates, ByVal args As String()) As K2Studio.Template
        Dim oTemplate As K2Studio.Template = Nothing
        If args.Length > 1 Then oTemplate = oTemplates(args(1))
        If oTemplate Is Nothing Then
            Dim strNames As New List(Of String)
            For i As Integer = 0 To oTemplates.Count - 1
                strNames.Add(oTemplates(i).Name)
            Next
            Console.WriteLine("Templates: " & String.Join(", ", strNames))
        End If
        Return oTemplate
    End Function

    Private Function Passes(ByVal args As String()) As Integer
        Return If(Array.IndexOf(args, "--again") > 0, 2, 1)
    End Function

    ' The studio makes the template class its registry names, from the plug-in assembly.
    Public Function CreatePlugIn(ByVal oTemplate As K2Studio.Template) As Object
        Return Reflection.Assembly.LoadFrom(PlugInPath(TEMPLATES_ASSEMBLY)).CreateInstance(oTemplate.Type, True)
    End Function

    Public Sub PrintEvent(ByVal oEvent As K2Studio.Event)
        If oEvent.Activity.Events(oEvent.Name) Is Nothing Then
            Console.WriteLine("Event '" & oEvent.Name & "' was removed from activity '" & oEvent.Activity.Name & "'")
            Return
        End If
        Console.WriteLine("Event: " & oEvent.Name & " (" & oEvent.Type.ToString & ", template " & oEvent.Template.Type & ")")
        PrintTemplateData("Event property template", oEvent.PropertyTemplate)
        PrintCodeItem("Event", oEvent.CodeItem)
    End Sub

    Public Sub PrintEscalation(ByVal oEscalation As K2Studio.Escalation)
        If oEscalation.Activity.Escalations(oEscalation.Name) Is Nothing Then
            Console.WriteLine("Escalation '" & oEscalation.Name & "' was removed from activity '" & oEscalation.Activity.Name & "'")
            Return
        End If
        Console.WriteLine("Escalation: " & oEscalation.Name & " (template " & oEscalation.Template.Type & ")")
        If oEscalation.Description <> "" Then Console.WriteLine("Description: " & oEscalation.Description)
        PrintCodeItem("Rule", oEscalation.Rule)
        PrintCodeItem("Action", oEscalation.Action)
    End Sub

    Private Sub PrintCodeItem(ByVal strTitle As String, ByVal oCodeItem As K2Studio.CodeItem)
        Console.WriteLine("--- " & strTitle & " code ---")
        Console.WriteLine(oCodeItem.Code.Replace(vbCr & vbLf, vbLf).Replace(vbCr, vbLf))
        PrintTemplateData(strTitle & " code property template", oCodeItem.PropertyTemplate)
    End Sub

    Private Sub PrintTemplateData(ByVal strTitle As String, ByVal oTemplate As K2Studio.PropertyTemplate)
        If oTemplate.Type = "" And oTemplate.Data = "" Then Return
        Console.WriteLine("--- " & strTitle & If(oTemplate.Type = "", "", " (" & oTemplate.Type & ")") & " ---")
        If oTemplate.Data <> "" Then Console.WriteLine(oTemplate.Data)
    End Sub

End Module
