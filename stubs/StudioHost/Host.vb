' Stand-in for the workflow designer studio program, which is not rebuilt here: the start. It makes
' the Application with its template and property-template registries, a small sample solution, runs
' the verb on its command line against the plug-ins and prints what they wrote.
Public Module Host

    Public Const TEMPLATES_ASSEMBLY As String = "SourceCode.K2StudioTemplates"
    Public Const PAGES_ASSEMBLY As String = "SourceCode.K2StudioPropertyTemplates"

    Public ReadOnly Verbs As String() = {"event <Template> [--again]", "escalation <Template> [--again]", "sheet <Object> [Template]", "strings", "templates", "choose <Object>"}

    Public Function Main(ByVal args As String()) As Integer
        Dim oApp As K2Studio.Application = CreateApplication()
        Console.WriteLine("Studio host: solution '" & oApp.Solution.Name & "', project '" & SampleProject(oApp).Name & "'")
        Dim strVerb As String = If(args.Length > 0, args(0).ToLower, "")
        Select Case strVerb
            Case "sheet", "strings", "templates", "choose" : Return SheetVerbs.Run(oApp, strVerb, args)
            Case "event" : Return EventVerbs.RunEvent(oApp, args)
            Case "escalation" : Return EventVerbs.RunEscalation(oApp, args)
            Case Else
                Console.WriteLine("Verbs: " & String.Join(", ", Verbs))
                Return If(strVerb = "", 0, 2)
        End Select
    End Function

    ' The folder the plug-in assemblies are loaded from: the host's own.
    Public Function PlugInPath(ByVal strAssembly As String) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, strAssembly & ".dll")
    End Function

    Public Function SampleProject(ByVal oApp As K2Studio.Application) As K2Studio.Project
        Return oApp.Solution.Projects(0)
    End Function

    Public Function SampleProcess(ByVal oApp As K2Studio.Application) As K2Studio.Process
        Return SampleProject(oApp).ProcessFolder.ProcessFolders("Orders").Processes("OrderApproval")
    End Function

    Public Function SampleActivity(ByVal oApp As K2Studio.Application) As K2Studio.Activity
        Return SampleProcess(oApp).Activities("Approve")
    End Function

    ' The studio's registries: the template classes that create events and escalations, and the
    ' property pages of each kind of object.
    Public Function CreateApplication() As K2Studio.Application
        Dim oApp As New K2Studio.Application
        For Each strName As String In {"ServerMailEvent", "ServerEvent", "ClientEvent", "IPCEvent"}
            oApp.Templates.Event.Add(strName, TEMPLATES_ASSEMBLY & "." & strName)
        Next
        For Each strName As String In {"EMailEscalation", "GotoEscalation", "EmptyEscalation", "RedirectEscalation"}
            oApp.Templates.Escalation.Add(strName, TEMPLATES_ASSEMBLY & "." & strName)
        Next
        With oApp.PropertyTemplates
            AddPage(.EventCodeItem, "ServerMailEvent", "ServerEvent", "ClientEvent")
            AddPage(.EscRule, "EscalationRule")
            AddPage(.EscAction, "EscalationMail", "GotoEscalation", "EmptyEscalation", "RedirectRule")
            AddPage(.Exception, "Exceptions")
            AddPage(.References, "References", "ReferencesManual")
            AddPage(.DataFields, "DataFields")
            AddPage(.XmlFields, "XMLFields")
        End With
        oApp.Solution = CreateSampleSolution(oApp)
        Return oApp
    End Function

    Private Sub AddPage(ByVal oTemplates As K2Studio.PropertyTemplates, ByVal ParamArray strTypes As String())
        For Each strType As String In strTypes
            With oTemplates.Add(strType)
                .AssemblyPath = PlugInPath(PAGES_ASSEMBLY)
                .Type = PAGES_ASSEMBLY & "." & strType
            End With
        Next
    End Sub

    ' A solution with one project: a folder tree holding two processes with activities, data
    ' fields of each type, an XML field with a schema, an export server with a string table and
    ' references. Every object starts with the first property template of its kind.
    Public Function CreateSampleSolution(ByVal oApp As K2Studio.Application) As K2Studio.Solution
        Dim oSolution As New K2Studio.Solution With {.Name = "SampleSolution"}
        oSolution.OwnerApplication = oApp
        Dim oProject As K2Studio.Project = oSolution.Projects.Add("SampleProject")
        oProject.References.ReferenceFolder = Path.Combine(Path.GetTempPath(), "StudioHost", "References")
        oProject.References.Add("System.Web", "System.Web, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", True)
        oProject.References.Add("System.Xml", "System.Xml, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089", True)
        With oProject.ExportServers.Add("Development")
            .Server = "localhost"
            .StringTable.Add("SMTPServer", "localhost")
            .StringTable.Add("AdminEmail", "admin@localhost")
        End With
        Dim oFolder As K2Studio.ProcessFolder = oProject.ProcessFolder.ProcessFolders.Add("Orders")
        For Each strProcess As String In {"OrderApproval", "Invoice"}
            Dim oProcess As K2Studio.Process = oFolder.Processes.Add(strProcess)
            AddFields(oProcess.DataFields, oProcess.XmlFields)
            For Each strActivity As String In {"Approve", "Review"}
                Dim oActivity As K2Studio.Activity = oProcess.Activities.Add(strActivity)
                oActivity.DataFields.Add("Comment")
            Next
        Next
        Return oSolution
    End Function

    Private Sub AddFields(ByVal oFields As K2Studio.DataFields, ByVal oXmlFields As K2Studio.XmlFields)
        Dim strTypes As String() = {"String", "Boolean", "Date", "Decimal", "Double", "Integer", "Long", "Binary"}
        For Each strType As String In strTypes
            oFields.Add(strType & "Field").Type = [Enum].Parse(GetType(K2Studio.EnumDataType), "dt" & strType)
        Next
        With oXmlFields.Add("Order")
            .Schema = "<?xml version=""1.0""?><xs:schema xmlns:xs=""http://www.w3.org/2001/XMLSchema"" elementFormDefault=""qualified""><xs:element name=""Order""><xs:complexType><xs:sequence><xs:element name=""Customer"" type=""xs:string"" /><xs:element name=""Line"" maxOccurs=""unbounded""><xs:complexType><xs:sequence><xs:element name=""Item"" type=""xs:string"" /><xs:element name=""Quantity"" type=""xs:int"" /></xs:sequence></xs:complexType></xs:element></xs:sequence></xs:complexType></xs:element></xs:schema>"
        End With
    End Sub

End Module
