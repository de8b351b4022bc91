' Stand-in for the studio program's part (see Host.vb): the verbs that open part 004's (IxreNo)
' property sheets, string-table editor, property-template manager and template choice on the
' sample solution, then print what the dialog changed.
Public Module SheetVerbs

    ' The objects a sheet or a template choice can be opened on, with the IxreNo sheet class of each.
    Public ReadOnly SheetClasses As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"Project", "Project"}, {"Process", "Process"}, {"Activity", "Activity"}, {"Event", "Event"}, {"Line", "Line"},
        {"Escalation", "Escalation"}, {"CodeModule", "CodeModule"}, {"DestQueue", "DestQueue"}, {"Macros", "Macros"}}

    ' sheet <Object> | choose <Object> | strings | templates
    Public Function Run(ByVal oApp As K2Studio.Application, ByVal strVerb As String, ByVal args As String()) As Integer
        Dim strClass As String
        Dim oTarget As Object
        Select Case strVerb
            Case "strings"
                strClass = "StringTable"
                oTarget = SampleProject(oApp)
            Case "templates"
                strClass = "PropTemplates"
                oTarget = oApp.PropertyTemplates
            Case Else
                Dim strObject As String = If(args.Length > 1, args(1), "")
                If Not SheetClasses.ContainsKey(strObject) Then
                    Console.WriteLine(strVerb & " <" & String.Join("|", SheetClasses.Keys) & ">")
                    Return 2
                End If
                strClass = SheetClasses(strObject)
                If strVerb = "choose" Then
                    If strClass = "Macros" Then
                        Console.WriteLine("Part 004 has no template choice for Macros (no MacrosPropertyTemplates class).")
                        Return 2
                    End If
                    strClass &= "PropertyTemplates"
                End If
                oTarget = SampleObject(oApp, strObject, If(args.Length > 2, args(2), ""))
                If oTarget Is Nothing Then Return 2
        End Select
        Dim oBefore As Dictionary(Of String, String) = Snapshot(oApp, oTarget)
        Console.WriteLine("Running IxreNo." & strClass & ".Execute")
        RunPlugIn("IxreNo", "IxreNo." & strClass, oTarget)
        PrintChanges(oBefore, Snapshot(oApp, oTarget))
        Return 0
    End Function

    ' The studio makes the plug-in class by its full name from the assembly beside it and calls
    ' Execute(hostObject), which shows the modal dialog.
    Public Function RunPlugIn(ByVal strAssembly As String, ByVal strClass As String, ByVal oTarget As Object) As Object
        Dim oAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(PlugInPath(strAssembly))
        Dim oPlugIn As Object = oAssembly.CreateInstance(strClass)
        Return oPlugIn.Execute(oTarget)
    End Function

    ' The sample object of a kind, with the property templates of its kind (see ApplyTemplates).
    ' The Event and Escalation are added to the sample activity by their template (strTemplate, or
    ' the mail ones), as the studio does; Nothing when the template's wizard took the event away.
    Public Function SampleObject(ByVal oApp As K2Studio.Application, ByVal strObject As String, Optional ByVal strTemplate As String = "") As Object
        Dim oProject As K2Studio.Project = SampleProject(oApp)
        Dim oObject As Object
        Select Case strObject.ToLower
            Case "project"
                oObject = oProject
            Case "process"
                oObject = SampleProcess(oApp)
            Case "activity"
                oObject = SampleActivity(oApp)
            Case "event"
                If EventVerbs.RunEvent(oApp, {"event", If(strTemplate = "", "ServerMailEvent", strTemplate)}) <> 0 Then Return Nothing
                oObject = Last(SampleActivity(oApp).Events)
            Case "escalation"
                If EventVerbs.RunEscalation(oApp, {"escalation", If(strTemplate = "", "EMailEscalation", strTemplate)}) <> 0 Then Return Nothing
                oObject = Last(SampleActivity(oApp).Escalations)
            Case "line"
                oObject = New K2Studio.Line With {.Name = "ApproveToReview", .Parent = SampleProcess(oApp)}
            Case "codemodule"
                oObject = New K2Studio.CodeModule With {.Name = "OrderHelpers", .Parent = oProject}
            Case "destqueue"
                oObject = New K2Studio.DestinationQueue With {.Name = "Approvers", .Parent = SampleActivity(oApp)}
            Case Else
                Dim oMacros As New K2Studio.Macros With {.Name = "Macros", .Parent = oProject}
                oMacros.References.Parent = oMacros
                oMacros.References.ReferenceFolder = Path.Combine(Path.GetDirectoryName(oProject.References.ReferenceFolder), "MacroReferences")
                oMacros.Imports.Parent = oMacros
                oObject = oMacros
        End Select
        If oObject Is Nothing Then Return Nothing
        ApplyTemplates(oApp, oObject)
        ' The sample Macros shows the registry's second References page (the manual one).
        If TypeOf oObject Is K2Studio.Macros AndAlso oApp.PropertyTemplates.References.Count > 1 Then oObject.References.PropertyTemplate = oApp.PropertyTemplates.References(1)
        Return oObject
    End Function

    Private Function Last(ByVal oItems As Object) As Object
        Return If(oItems.Count = 0, Nothing, oItems(oItems.Count - 1))
    End Function

    ' An object and its parts that have property pages, each with its label and the registry of
    ' its kind.
    Public Function Parts(ByVal oApp As K2Studio.Application, ByVal oObject As Object) As List(Of Tuple(Of String, Object, K2Studio.PropertyTemplates))
        Dim oList As New List(Of Tuple(Of String, Object, K2Studio.PropertyTemplates))
        Dim oKinds As K2Studio.ApplicationPropertyTemplates = oApp.PropertyTemplates
        Dim Add = Sub(strLabel As String, oPart As Object, oKind As K2Studio.PropertyTemplates) oList.Add(Tuple.Create(strLabel, oPart, oKind))
        If TypeOf oObject Is K2Studio.Project Then
            Dim o As K2Studio.Project = oObject
            Add("Project", o, oKinds.Project) : Add("WorkingHours", o.WorkingHours, oKinds.WorkingHours)
            Add("ExportServers", o.ExportServers, oKinds.ExportServers) : Add("References", o.References, oKinds.References)
            Add("Imports", o.Imports, oKinds.Imports)
        ElseIf TypeOf oObject Is K2Studio.Process Then
            Dim o As K2Studio.Process = oObject
            Add("Process", o, oKinds.Process) : Add("WorkingHours", o.WorkingHours, oKinds.WorkingHours)
            Add("DataFields", o.DataFields, oKinds.DataFields) : Add("XmlFields", o.XmlFields, oKinds.XmlFields)
            Add("Exception", o.Exception, oKinds.Exception)
        ElseIf TypeOf oObject Is K2Studio.Activity Then
            Dim o As K2Studio.Activity = oObject
            Add("Activity", o, oKinds.Activity) : Add("WorkingHours", o.WorkingHours, oKinds.WorkingHours)
            Add("DataFields", o.DataFields, oKinds.DataFields) : Add("XmlFields", o.XmlFields, oKinds.XmlFields)
            Add("Exception", o.Exception, oKinds.Exception) : Add("StartRule", o.StartRule, oKinds.StartRule)
            Add("PrecRule", o.PrecRule, oKinds.PrecRule) : Add("SucRule", o.SucRule, oKinds.SucRule)
            Add("DestRule", o.DestRule, oKinds.DestRule)
        ElseIf TypeOf oObject Is K2Studio.Event Then
            Dim o As K2Studio.Event = oObject
            Add("Event", o, oKinds.Event) : Add("CodeItem", o.CodeItem, oKinds.EventCodeItem)
            Add("Exception", o.Exception, oKinds.Exception)
        ElseIf TypeOf oObject Is K2Studio.Escalation Then
            Dim o As K2Studio.Escalation = oObject
            Add("Escalation", o, oKinds.Escalation) : Add("Rule", o.Rule, oKinds.EscRule)
            Add("Action", o.Action, oKinds.EscAction)
        ElseIf TypeOf oObject Is K2Studio.Line Then
            Dim o As K2Studio.Line = oObject
            Add("Line", o, oKinds.Line) : Add("LineRule", o.LineRule, oKinds.LineRule)
        ElseIf TypeOf oObject Is K2Studio.CodeModule Then
            Add("CodeModule", oObject, oKinds.CodeModule)
        ElseIf TypeOf oObject Is K2Studio.DestinationQueue Then
            Add("DestinationQueue", oObject, oKinds.DestinationQueue)
        ElseIf TypeOf oObject Is K2Studio.Macros Then
            Dim o As K2Studio.Macros = oObject
            Add("References", o.References, oKinds.References) : Add("Imports", o.Imports, oKinds.Imports)
        End If
        Return oList
    End Function

    ' Gives the object and each of its parts that has none (a template may have set it) the first
    ' property template of its kind, when the registry has one (the object keeps its own copy).
    Public Sub ApplyTemplates(ByVal oApp As K2Studio.Application, ByVal oObject As Object)
        For Each oPart In Parts(oApp, oObject)
            If oPart.Item3.Count > 0 AndAlso oPart.Item2.PropertyTemplate.Type = "" Then oPart.Item2.PropertyTemplate = oPart.Item3(0)
        Next
    End Sub

    ' What a dialog can change, as "what = value" lines: the template registry, the project's
    ' string tables, and the target's parts (template, saved data, code, fields, references).
    Public Function Snapshot(ByVal oApp As K2Studio.Application, ByVal oTarget As Object) As Dictionary(Of String, String)
        Dim oLines As New Dictionary(Of String, String)
        For Each oKind As System.Reflection.PropertyInfo In GetType(K2Studio.ApplicationPropertyTemplates).GetProperties()
            Dim oTemplates As K2Studio.PropertyTemplates = oKind.GetValue(oApp.PropertyTemplates, Nothing)
            For i As Integer = 0 To oTemplates.Count - 1
                With oTemplates(i)
                    oLines("PropertyTemplates." & oKind.Name & "[" & .Name & "]") = "type " & .Type & ", assembly " & .AssemblyPath & If(.Data = "", "", ", data " & .Data)
                End With
            Next
        Next
        Dim oServers As K2Studio.ExportServers = SampleProject(oApp).ExportServers
        For i As Integer = 0 To oServers.Count - 1
            For j As Integer = 0 To oServers(i).StringTable.Count - 1
                oLines("ExportServers[" & oServers(i).Name & "].StringTable[" & oServers(i).StringTable(j).Name & "]") = oServers(i).StringTable(j).Value
            Next
        Next
        If TypeOf oTarget Is K2Studio.ApplicationPropertyTemplates Then Return oLines
        For Each oPart In Parts(oApp, oTarget)
            Dim strLabel As String = oPart.Item1
            Dim oItem As Object = oPart.Item2
            oLines(strLabel & ".PropertyTemplate") = oItem.PropertyTemplate.Name & " (" & oItem.PropertyTemplate.Type & ")"
            oLines(strLabel & ".PropertyTemplate.Data") = oItem.PropertyTemplate.Data
            If TypeOf oItem Is K2Studio.CodeItem Then oLines(strLabel & ".Code") = oItem.Code
            If TypeOf oItem Is K2Studio.DataFields Then
                For Each oField As K2Studio.DataField In oItem
                    oLines(strLabel & "[" & oField.Name & "]") = oField.Type.ToString & " = " & CStr(oField.Value) & If(oField.MetaData = "", "", ", meta " & oField.MetaData) & If(oField.Hidden, ", hidden", "") & If(oField.Audit, ", audit", "") & If(oField.OnDemand, ", on demand", "")
                Next
            ElseIf TypeOf oItem Is K2Studio.XmlFields Then
                For Each oField As K2Studio.XmlField In oItem
                    oLines(strLabel & "[" & oField.Name & "]") = "schema " & oField.Schema & If(oField.Xsl = "", "", ", xsl " & oField.Xsl) & If(oField.MetaData = "", "", ", meta " & oField.MetaData)
                Next
            ElseIf TypeOf oItem Is K2Studio.References Then
                For Each oReference As K2Studio.Reference In oItem
                    oLines(strLabel & "[" & oReference.Name & "]") = oReference.FullName & If(oReference.GlobalAssemblyCache, " (GAC)", "")
                Next
            End If
        Next
        Return oLines
    End Function

    Public Sub PrintChanges(ByVal oBefore As Dictionary(Of String, String), ByVal oAfter As Dictionary(Of String, String))
        Dim iChanges As Integer = 0
        For Each oLine As KeyValuePair(Of String, String) In oAfter
            If Not oBefore.ContainsKey(oLine.Key) Then
                Console.WriteLine("  added   " & oLine.Key & " = " & oLine.Value)
                iChanges += 1
            ElseIf oBefore(oLine.Key) <> oLine.Value Then
                Console.WriteLine("  changed " & oLine.Key & ": " & oBefore(oLine.Key) & " -> " & oLine.Value)
                iChanges += 1
            End If
        Next
        For Each oLine As KeyValuePair(Of String, String) In oBefore
            If Not oAfter.ContainsKey(oLine.Key) Then
                Console.WriteLine("  removed " & oLine.Key & " = " & oLine.Value)
                iChanges += 1
            End If
        Next
        Console.WriteLine(If(iChanges = 0, "No changes.", iChanges & " change(s)."))
    End Sub

End Module
