' Lets the user edit the K2Studio property templates of an application in the frmPropTemplates
' dialog and writes the edited set back. Execute stores each template collection of the
' ApplicationPropertyTemplates it receives in a field. The Init methods then pass every template
' to the shared form as a five-item Collection whose first item is a key of the form "<category>
' <template name>", and the dialog is shown. Only when it closes with OK does Save walk the form's
' tree, fetch each category's edited collection from frm.m_TreeTemplateColl and hand it to
' SaveCollection, which picks a Save method by category text. Each Save method empties its
' K2Studio collection and rebuilds it from the entries whose key begins with that category, so the
' category strings in the Init methods, SaveCollection and the Save methods must stay identical.
#Region " Imports "

Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Runtime.InteropServices

#End Region

''' <summary>
''' Keeps one frmPropTemplates for the life of the object, so a second Execute on the same instance
''' fills and shows that same form instead of a new one.
''' </summary>
Public Class PropTemplates
    ''' <summary>
    ''' Written by every Init method before the dialog opens and read by Save after it closes,
    ''' through PropTree and m_TreeTemplateColl.
    ''' </summary>
    Dim frm As New frmPropTemplates
#Region " Project Templates "

    ''' <summary>
    ''' The object passed to Execute; the collection fields below hold what its properties returned,
    ''' and the Save methods rebuild those held collections by removing and adding items.
    ''' </summary>
    Private m_template As K2Studio.ApplicationPropertyTemplates
    'project
    Private prjGeneral As K2Studio.PropertyTemplates
    ''' <summary>
    ''' Each template field is tied to one Init method, one Case in SaveCollection and one Save
    ''' method by a shared category string; for this one it is "Process General".
    ''' </summary>
    Private procGeneral As K2Studio.PropertyTemplates
    Private actGeneral As K2Studio.PropertyTemplates
    Private eventGeneral As K2Studio.PropertyTemplates
    Private lineGeneral As K2Studio.PropertyTemplates
    Private moduleGeneral As K2Studio.PropertyTemplates
    ''' <summary>
    ''' Its category text, "Dest. Queue General", has three words, one of them ending in a period,
    ''' which matters when Save matches keys word by word.
    ''' </summary>
    Private DQGeneral As K2Studio.PropertyTemplates
    Private WH As K2Studio.PropertyTemplates
    Private DF As K2Studio.PropertyTemplates
    Private ES As K2Studio.PropertyTemplates
    ''' <summary>
    ''' Its category "References" is a single word, so SaveRef matches an entry on the first word of
    ''' its key.
    ''' </summary>
    Private Ref As K2Studio.PropertyTemplates
    Private Use As K2Studio.PropertyTemplates
    Private Grp As K2Studio.PropertyTemplates
    Private Exc As K2Studio.PropertyTemplates
    Private StRule As K2Studio.PropertyTemplates
    Private PrecRule As K2Studio.PropertyTemplates
    Private DestRule As K2Studio.PropertyTemplates
    Private EscRule As K2Studio.PropertyTemplates
    Private SucRule As K2Studio.PropertyTemplates
    ''' <summary>
    ''' Holds what Execute reads from EventCodeItem; it is listed and saved under the category
    ''' "Event Item", not under its property name.
    ''' </summary>
    Private CI As K2Studio.PropertyTemplates
    Private lineRule As K2Studio.PropertyTemplates
    ''' <summary>
    ''' Read in its own Try in Execute and keeps its earlier value (Nothing on a first call) if that
    ''' read throws; InitImports tests for Nothing before using it.
    ''' </summary>
    Private imp As K2Studio.PropertyTemplates
    Private xmlFields As K2Studio.PropertyTemplates
    ''' <summary>
    ''' Read in the same Try as EscAct and before it: if reading Escalation throws, EscAction is
    ''' never read, and both keep whatever they held before.
    ''' </summary>
    Private Esc As K2Studio.PropertyTemplates
    ''' <summary>
    ''' Saved under "Escalation Action"; if only its own read throws, Esc has already been set while
    ''' EscAct keeps its earlier value.
    ''' </summary>
    Private EscAct As K2Studio.PropertyTemplates

#End Region

    ''' <summary>
    ''' Sets nothing up: every template field stays Nothing until Execute runs, so the public Save
    ''' methods throw NullReferenceException if called before it.
    ''' </summary>
    Sub New()
    End Sub

    ''' <summary>
    ''' Runs the whole edit in a fixed order: take the collections from propTemplate, fill the form,
    ''' show it modally, and write back only if the user confirms with OK. No K2Studio collection is
    ''' changed before the dialog has closed.
    ''' </summary>
    Public Function Execute(ByVal propTemplate As K2Studio.ApplicationPropertyTemplates)
        m_template = propTemplate
        ' These twenty reads sit outside any Try, so an exception from one of them leaves Execute
        ' before the form is filled or shown.
        prjGeneral = m_template.Project
        procGeneral = m_template.Process
        actGeneral = m_template.Activity
        eventGeneral = m_template.Event
        lineGeneral = m_template.Line
        moduleGeneral = m_template.CodeModule
        DQGeneral = m_template.DestinationQueue
        WH = m_template.WorkingHours
        DF = m_template.DataFields
        ES = m_template.ExportServers
        Ref = m_template.References
        Exc = m_template.Exception
        StRule = m_template.StartRule
        PrecRule = m_template.PrecRule
        DestRule = m_template.DestRule
        EscRule = m_template.EscRule
        SucRule = m_template.SucRule
        CI = m_template.EventCodeItem
        lineRule = m_template.LineRule
        xmlFields = m_template.XmlFields
        ' A failure here shows its message in a box and then carries on; the dialog still opens,
        ' and InitEsc and InitEscAction skip a field that is still Nothing.
        Try
            Esc = m_template.Escalation
            EscAct = m_template.EscAction
        Catch x As Exception
            MsgBox(x.Message)
        End Try

        ' Unlike the escalation reads, a failure here is silent; imp keeps its earlier value,
        ' which is Nothing on a first call.
        Try
            imp = m_template.Imports
        Catch x As Exception
            'do nothing
        End Try

        ' Has to run after the fields are assigned and before ShowDialog, because the Init methods
        ' read the fields and the form should hold the templates when it appears.
        Initialize()

        ' ShowDialog blocks until the form closes; any result other than OK skips Save, leaving
        ' every K2Studio collection as it was when Execute began.
        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            Save()
        End If
    End Function

    ''' <summary>
    ''' Calls one Init method per category; each reads only its own field and writes only through
    ''' frm, so none depends on another having run first.
    ''' </summary>
    Private Sub Initialize()
        InitProjectGen()
        InitProcGen()
        InitActGen()
        InitEventGen()
        InitLineGen()
        InitModGen()
        InitDQGen()
        InitWH()
        InitData()
        InitXMLFields()
        InitES()
        InitRefe()
        InitExceptions()
        InitStartRule()
        InitPrecRule()
        InitDestRule()
        InitEscalRule()
        InitSucRule()
        InitEventItem()
        InitLineRule()
        InitImports()
        InitEsc()
        InitEscAction()
    End Sub

#Region " Initialization "

    ''' <summary>
    ''' Hands every Project General template to the form as a Collection of five items in fixed
    ''' 1-based positions: 1 the key, 2 Name, 3 Data, 4 AssemblyPath, 5 Type. Every Save method
    ''' reads Item(1) to Item(5) with the same meaning, so any change to this order must be made in
    ''' both places together.
    ''' </summary>
    Private Sub InitProjectGen()
        Dim iCounter As Integer
        Dim ipTemplates As K2Studio.PropertyTemplate
        Dim sTemp As String
        Dim sTempName As String
        Dim propTypes As Collection
        Dim pTypeColl As New Collection
        ' An empty prjGeneral adds nothing; a Nothing prjGeneral would throw here, since only the
        ' Imports and escalation Init methods test for Nothing.
        If prjGeneral.Count < 1 Then Exit Sub
        ' PropertyTemplates is indexed from 0 here, unlike the VB Collection built below, which
        ' starts at 1.
        For iCounter = 0 To prjGeneral.Count - 1
            ' A fresh Collection per template keeps one template's five items from mixing with the
            ' next one's.
            propTypes = New Collection
            ipTemplates = prjGeneral.Item(iCounter)
            sTempName = "Project General"
            ' Example: a template named Owner gets the key "Project General Owner";
            ' SaveProjectGeneral later finds "Project General" as its first two words and adds it
            ' back to prjGeneral.
            sTemp = sTempName & " " & ipTemplates.Name
            propTypes.Add(sTemp)
            propTypes.Add(ipTemplates.Name)
            propTypes.Add(ipTemplates.Data)
            propTypes.Add(ipTemplates.AssemblyPath)
            propTypes.Add(ipTemplates.Type)
            ' The key alone decides, so two templates with the same Name in one category give one
            ' key and share this check.
            If frm.valueFound(sTemp, False) = False Then
                ' sTempName passes the bare category; this text must equal the Case label for the
                ' same category in SaveCollection.
                frm.AddRemoveTemplates(propTypes, sTemp, sTempName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Follows InitProjectGen for procGeneral under "Process General"; a template named Timeout
    ''' becomes the entry keyed "Process General Timeout".
    ''' </summary>
    Private Sub InitProcGen()
        Dim iCounter As Integer
        Dim ipTemplates As K2Studio.PropertyTemplate
        Dim sTemp As String
        Dim sTempName As String
        Dim propTypes As Collection
        Dim pTypeColl As New Collection
        If procGeneral.Count < 1 Then Exit Sub
        For iCounter = 0 To procGeneral.Count - 1
            propTypes = New Collection
            ipTemplates = procGeneral.Item(iCounter)
            sTempName = "Process General"
            ' The key keeps the template's Name as typed, spaces included; "Process General Due
            ' Date" still matches its category on its first two words when saved.
            sTemp = sTempName & " " & ipTemplates.Name
            propTypes.Add(sTemp)
            propTypes.Add(ipTemplates.Name)
            propTypes.Add(ipTemplates.Data)
            propTypes.Add(ipTemplates.AssemblyPath)
            propTypes.Add(ipTemplates.Type)
            If frm.valueFound(sTemp, False) = False Then
                frm.AddRemoveTemplates(propTypes, sTemp, sTempName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lists actGeneral under "Activity General", one five-item Collection per template, in the
    ''' order actGeneral.Item returns them by index.
    ''' </summary>
    Private Sub InitActGen()
        Dim iCounter As Integer
        Dim ipTemplates As K2Studio.PropertyTemplate
        Dim sTemp As String
        Dim sTempName As String
        Dim propTypes As Collection
        Dim pTypeColl As New Collection
        If actGeneral.Count < 1 Then Exit Sub
        For iCounter = 0 To actGeneral.Count - 1
            propTypes = New Collection
            ipTemplates = actGeneral.Item(iCounter)
            sTempName = "Activity General"
            sTemp = sTempName & " " & ipTemplates.Name
            propTypes.Add(sTemp)
            propTypes.Add(ipTemplates.Name)
            propTypes.Add(ipTemplates.Data)
            propTypes.Add(ipTemplates.AssemblyPath)
            propTypes.Add(ipTemplates.Type)
            ' An entry the check turns away is neither counted nor reported; the loop simply moves
            ' on to the next index.
            If frm.valueFound(sTemp, False) = False Then
                frm.AddRemoveTemplates(propTypes, sTemp, sTempName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lists eventGeneral under "Event General"; the key prefix must read exactly as in
    ''' SaveEventGeneral, where it is compared word by word.
    ''' </summary>
    Private Sub InitEventGen()
        Dim iCounter As Integer
        Dim ipTemplates As K2Studio.PropertyTemplate
        Dim sTemp As String
        Dim sTempName As String
        Dim propTypes As Collection
        Dim pTypeColl As New Collection
        If eventGeneral.Count < 1 Then Exit Sub
        For iCounter = 0 To eventGeneral.Count - 1
            propTypes = New Collection
            ipTemplates = eventGeneral.Item(iCounter)
            sTempName = "Event General"
            sTemp = sTempName & " " & ipTemplates.Name
            propTypes.Add(sTemp)
            propTypes.Add(ipTemplates.Name)
            propTypes.Add(ipTemplates.Data)
            propTypes.Add(ipTemplates.AssemblyPath)
            propTypes.Add(ipTemplates.Type)
            If frm.valueFound(sTemp, False) = False Then
                frm.AddRemoveTemplates(propTypes, sTemp, sTempName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lists lineGeneral under "Line General", a category apart from "Line Rule" in InitLineRule
    ''' even though both start with "Line".
    ''' </summary>
    Private Sub InitLineGen()
        Dim iCounter As Integer
        Dim ipTemplates As K2Studio.PropertyTemplate
        Dim sTemp As String
        Dim sTempName As String
        Dim propTypes As Collection
        Dim pTypeColl As New Collection
        If lineGeneral.Count < 1 Then Exit Sub
        For iCounter = 0 To lineGeneral.Count - 1
            propTypes = New Collection
            ipTemplates = lineGeneral.Item(iCounter)
            sTempName = "Line General"
            sTemp = sTempName & " " & ipTemplates.Name
            propTypes.Add(sTemp)
            propTypes.Add(ipTemplates.Name)
            propTypes.Add(ipTemplates.Data)
            propTypes.Add(ipTemplates.AssemblyPath)
            propTypes.Add(ipTemplates.Type)
            If frm.valueFound(sTemp, False) = False Then
                frm.AddRemoveTemplates(propTypes, sTemp, sTempName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lists moduleGeneral, which Execute read from CodeModule, under the category "Module
    ''' General".
    ''' </summary>
    Private Sub InitModGen()
        Dim iCounter As Integer
        Dim ipTemplates As K2Studio.PropertyTemplate
        Dim sTemp As String
        Dim sTempName As String
        Dim propTypes As Collection
        Dim pTypeColl As New Collection
        If moduleGeneral.Count < 1 Then Exit Sub
        For iCounter = 0 To moduleGeneral.Count - 1
            propTypes = New Collection
            ipTemplates = moduleGeneral.Item(iCounter)
            sTempName = "Module General"
            sTemp = sTempName & " " & ipTemplates.Name
            propTypes.Add(sTemp)
            propTypes.Add(ipTemplates.Name)
            propTypes.Add(ipTemplates.Data)
            propTypes.Add(ipTemplates.AssemblyPath)
            propTypes.Add(ipTemplates.Type)
            If frm.valueFound(sTemp, False) = False Then
                frm.AddRemoveTemplates(propTypes, sTemp, sTempName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lists DQGeneral under "Dest. Queue General". Save splits keys on spaces only, so "Dest."
    ''' stays one word and a key such as "Dest. Queue General Q1" matches on its first three words.
    ''' </summary>
    Private Sub InitDQGen()
        Dim iCounter As Integer
        Dim ipTemplates As K2Studio.PropertyTemplate
        Dim sTemp As String
        Dim sTempName As String
        Dim propTypes As Collection
        Dim pTypeColl As New Collection
        If DQGeneral.Count < 1 Then Exit Sub
        For iCounter = 0 To DQGeneral.Count - 1
            propTypes = New Collection
            ipTemplates = DQGeneral.Item(iCounter)
            sTempName = "Dest. Queue General"
            sTemp = sTempName & " " & ipTemplates.Name
            propTypes.Add(sTemp)
            propTypes.Add(ipTemplates.Name)
            propTypes.Add(ipTemplates.Data)
            propTypes.Add(ipTemplates.AssemblyPath)
            propTypes.Add(ipTemplates.Type)
            If frm.valueFound(sTemp, False) = False Then
                frm.AddRemoveTemplates(propTypes, sTemp, sTempName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lists WH under "Working Hours"; a template named Standard gets the key "Working Hours
    ''' Standard".
    ''' </summary>
    Private Sub InitWH()
        Dim iCounter As Integer
        Dim ipTemplates As K2Studio.PropertyTemplate
        Dim sTemp As String
        Dim sTempName As String
        Dim propTypes As Collection
        Dim pTypeColl As New Collection
        If WH.Count < 1 Then Exit Sub
        For iCounter = 0 To WH.Count - 1
            propTypes = New Collection
            ipTemplates = WH.Item(iCounter)
            sTempName = "Working Hours"
            sTemp = sTempName & " " & ipTemplates.Name
            propTypes.Add(sTemp)
            propTypes.Add(ipTemplates.Name)
            propTypes.Add(ipTemplates.Data)
            propTypes.Add(ipTemplates.AssemblyPath)
            propTypes.Add(ipTemplates.Type)
            If frm.valueFound(sTemp, False) = False Then
                frm.AddRemoveTemplates(propTypes, sTemp, sTempName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lists DF, read from DataFields, under "Data Fields"; the key is built from this category
    ''' text, which has a space where the property name has none.
    ''' </summary>
    Private Sub InitData()
        Dim iCounter As Integer
        Dim ipTemplates As K2Studio.PropertyTemplate
        Dim sTemp As String
        Dim sTempName As String
        Dim propTypes As Collection
        Dim pTypeColl As New Collection
        If DF.Count < 1 Then Exit Sub
        For iCounter = 0 To DF.Count - 1
            propTypes = New Collection
            ipTemplates = DF.Item(iCounter)
            sTempName = "Data Fields"
            sTemp = sTempName & " " & ipTemplates.Name
            propTypes.Add(sTemp)
            propTypes.Add(ipTemplates.Name)
            propTypes.Add(ipTemplates.Data)
            propTypes.Add(ipTemplates.AssemblyPath)
            propTypes.Add(ipTemplates.Type)
            If frm.valueFound(sTemp, False) = False Then
                frm.AddRemoveTemplates(propTypes, sTemp, sTempName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lists xmlFields under "XML Fields"; its keys cannot coincide with "Data Fields" keys, since
    ''' their first words differ.
    ''' </summary>
    Private Sub InitXMLFields()
        Dim iCounter As Integer
        Dim ipTemplates As K2Studio.PropertyTemplate
        Dim sTemp As String
        Dim sTempName As String
        Dim propTypes As Collection
        Dim pTypeColl As New Collection
        If xmlFields.Count < 1 Then Exit Sub
        For iCounter = 0 To xmlFields.Count - 1
            propTypes = New Collection
            ipTemplates = xmlFields.Item(iCounter)
            sTempName = "XML Fields"
            sTemp = sTempName & " " & ipTemplates.Name
            propTypes.Add(sTemp)
            propTypes.Add(ipTemplates.Name)
            propTypes.Add(ipTemplates.Data)
            propTypes.Add(ipTemplates.AssemblyPath)
            propTypes.Add(ipTemplates.Type)
            If frm.valueFound(sTemp, False) = False Then
                frm.AddRemoveTemplates(propTypes, sTemp, sTempName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lists ES, read from ExportServers, under "Export Servers"; SaveCollection routes that
    ''' category to SaveEX.
    ''' </summary>
    Private Sub InitES()
        Dim iCounter As Integer
        Dim ipTemplates As K2Studio.PropertyTemplate
        Dim sTemp As String
        Dim sTempName As String
        Dim propTypes As Collection
        Dim pTypeColl As New Collection
        If ES.Count < 1 Then Exit Sub
        For iCounter = 0 To ES.Count - 1
            propTypes = New Collection
            ipTemplates = ES.Item(iCounter)
            sTempName = "Export Servers"
            sTemp = sTempName & " " & ipTemplates.Name
            propTypes.Add(sTemp)
            propTypes.Add(ipTemplates.Name)
            propTypes.Add(ipTemplates.Data)
            propTypes.Add(ipTemplates.AssemblyPath)
            propTypes.Add(ipTemplates.Type)
            If frm.valueFound(sTemp, False) = False Then
                frm.AddRemoveTemplates(propTypes, sTemp, sTempName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lists Ref under the one-word category "References", so a key like "References System.Data"
    ''' is matched on its first word when saved.
    ''' </summary>
    Private Sub InitRefe()
        Dim iCounter As Integer
        Dim ipTemplates As K2Studio.PropertyTemplate
        Dim sTemp As String
        Dim sTempName As String
        Dim propTypes As Collection
        Dim pTypeColl As New Collection
        If Ref.Count < 1 Then Exit Sub
        For iCounter = 0 To Ref.Count - 1
            propTypes = New Collection
            ipTemplates = Ref.Item(iCounter)
            sTempName = "References"
            sTemp = sTempName & " " & ipTemplates.Name
            propTypes.Add(sTemp)
            propTypes.Add(ipTemplates.Name)
            propTypes.Add(ipTemplates.Data)
            propTypes.Add(ipTemplates.AssemblyPath)
            propTypes.Add(ipTemplates.Type)
            If frm.valueFound(sTemp, False) = False Then
                frm.AddRemoveTemplates(propTypes, sTemp, sTempName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lists Exc, read from the Exception property, under "Exceptions"; a template named Timeout
    ''' gets the key "Exceptions Timeout".
    ''' </summary>
    Private Sub InitExceptions()
        Dim iCounter As Integer
        Dim ipTemplates As K2Studio.PropertyTemplate
        Dim sTemp As String
        Dim sTempName As String
        Dim propTypes As Collection
        Dim pTypeColl As New Collection
        If Exc.Count < 1 Then Exit Sub
        For iCounter = 0 To Exc.Count - 1
            propTypes = New Collection
            ipTemplates = Exc.Item(iCounter)
            sTempName = "Exceptions"
            sTemp = sTempName & " " & ipTemplates.Name
            propTypes.Add(sTemp)
            propTypes.Add(ipTemplates.Name)
            propTypes.Add(ipTemplates.Data)
            propTypes.Add(ipTemplates.AssemblyPath)
            propTypes.Add(ipTemplates.Type)
            If frm.valueFound(sTemp, False) = False Then
                frm.AddRemoveTemplates(propTypes, sTemp, sTempName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lists StRule under "Start Rule", keyed as "Start Rule &lt;name&gt;".
    ''' </summary>
    Private Sub InitStartRule()
        Dim iCounter As Integer
        Dim ipTemplates As K2Studio.PropertyTemplate
        Dim sTemp As String
        Dim sTempName As String
        Dim propTypes As Collection
        Dim pTypeColl As New Collection
        If StRule.Count < 1 Then Exit Sub
        For iCounter = 0 To StRule.Count - 1
            propTypes = New Collection
            ipTemplates = StRule.Item(iCounter)
            sTempName = "Start Rule"
            sTemp = sTempName & " " & ipTemplates.Name
            propTypes.Add(sTemp)
            propTypes.Add(ipTemplates.Name)
            propTypes.Add(ipTemplates.Data)
            propTypes.Add(ipTemplates.AssemblyPath)
            propTypes.Add(ipTemplates.Type)
            If frm.valueFound(sTemp, False) = False Then
                frm.AddRemoveTemplates(propTypes, sTemp, sTempName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lists PrecRule under "Preceding Rule"; Initialize calls it after InitStartRule while
    ''' SaveCollection lists the two Cases the other way round, and neither order affects the
    ''' result.
    ''' </summary>
    Private Sub InitPrecRule()
        Dim iCounter As Integer
        Dim ipTemplates As K2Studio.PropertyTemplate
        Dim sTemp As String
        Dim sTempName As String
        Dim propTypes As Collection
        Dim pTypeColl As New Collection
        If PrecRule.Count < 1 Then Exit Sub
        For iCounter = 0 To PrecRule.Count - 1
            propTypes = New Collection
            ipTemplates = PrecRule.Item(iCounter)
            sTempName = "Preceding Rule"
            sTemp = sTempName & " " & ipTemplates.Name
            propTypes.Add(sTemp)
            propTypes.Add(ipTemplates.Name)
            propTypes.Add(ipTemplates.Data)
            propTypes.Add(ipTemplates.AssemblyPath)
            propTypes.Add(ipTemplates.Type)
            If frm.valueFound(sTemp, False) = False Then
                frm.AddRemoveTemplates(propTypes, sTemp, sTempName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lists DestRule under "Destination Rule", keyed as "Destination Rule &lt;name&gt;".
    ''' </summary>
    Private Sub InitDestRule()
        Dim iCounter As Integer
        Dim ipTemplates As K2Studio.PropertyTemplate
        Dim sTemp As String
        Dim sTempName As String
        Dim propTypes As Collection
        Dim pTypeColl As New Collection
        If DestRule.Count < 1 Then Exit Sub
        For iCounter = 0 To DestRule.Count - 1
            propTypes = New Collection
            ipTemplates = DestRule.Item(iCounter)
            sTempName = "Destination Rule"
            sTemp = sTempName & " " & ipTemplates.Name
            propTypes.Add(sTemp)
            propTypes.Add(ipTemplates.Name)
            propTypes.Add(ipTemplates.Data)
            propTypes.Add(ipTemplates.AssemblyPath)
            propTypes.Add(ipTemplates.Type)
            If frm.valueFound(sTemp, False) = False Then
                frm.AddRemoveTemplates(propTypes, sTemp, sTempName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lists EscRule under "Escalation Rule", a category apart from "Escalation General" and
    ''' "Escalation Action" although all three start with "Escalation".
    ''' </summary>
    Private Sub InitEscalRule()
        Dim iCounter As Integer
        Dim ipTemplates As K2Studio.PropertyTemplate
        Dim sTemp As String
        Dim sTempName As String
        Dim propTypes As Collection
        Dim pTypeColl As New Collection
        If EscRule.Count < 1 Then Exit Sub
        For iCounter = 0 To EscRule.Count - 1
            propTypes = New Collection
            ipTemplates = EscRule.Item(iCounter)
            sTempName = "Escalation Rule"
            sTemp = sTempName & " " & ipTemplates.Name
            propTypes.Add(sTemp)
            propTypes.Add(ipTemplates.Name)
            propTypes.Add(ipTemplates.Data)
            propTypes.Add(ipTemplates.AssemblyPath)
            propTypes.Add(ipTemplates.Type)
            If frm.valueFound(sTemp, False) = False Then
                frm.AddRemoveTemplates(propTypes, sTemp, sTempName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lists SucRule under "Succeeding Rule", keyed as "Succeeding Rule &lt;name&gt;".
    ''' </summary>
    Private Sub InitSucRule()
        Dim iCounter As Integer
        Dim ipTemplates As K2Studio.PropertyTemplate
        Dim sTemp As String
        Dim sTempName As String
        Dim propTypes As Collection
        Dim pTypeColl As New Collection
        If SucRule.Count < 1 Then Exit Sub
        For iCounter = 0 To SucRule.Count - 1
            propTypes = New Collection
            ipTemplates = SucRule.Item(iCounter)
            sTempName = "Succeeding Rule"
            sTemp = sTempName & " " & ipTemplates.Name
            propTypes.Add(sTemp)
            propTypes.Add(ipTemplates.Name)
            propTypes.Add(ipTemplates.Data)
            propTypes.Add(ipTemplates.AssemblyPath)
            propTypes.Add(ipTemplates.Type)
            If frm.valueFound(sTemp, False) = False Then
                frm.AddRemoveTemplates(propTypes, sTemp, sTempName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lists CI, read from EventCodeItem, under "Event Item".
    ''' </summary>
    Private Sub InitEventItem()
        Dim iCounter As Integer
        Dim ipTemplates As K2Studio.PropertyTemplate
        Dim sTemp As String
        Dim sTempName As String
        Dim propTypes As Collection
        Dim pTypeColl As New Collection
        If CI.Count < 1 Then Exit Sub
        For iCounter = 0 To CI.Count - 1
            propTypes = New Collection
            ipTemplates = CI.Item(iCounter)
            sTempName = "Event Item"
            sTemp = sTempName & " " & ipTemplates.Name
            propTypes.Add(sTemp)
            propTypes.Add(ipTemplates.Name)
            propTypes.Add(ipTemplates.Data)
            propTypes.Add(ipTemplates.AssemblyPath)
            propTypes.Add(ipTemplates.Type)
            If frm.valueFound(sTemp, False) = False Then
                frm.AddRemoveTemplates(propTypes, sTemp, sTempName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lists lineRule under "Line Rule", keyed as "Line Rule &lt;name&gt;".
    ''' </summary>
    Private Sub InitLineRule()
        Dim iCounter As Integer
        Dim ipTemplates As K2Studio.PropertyTemplate
        Dim sTemp As String
        Dim sTempName As String
        Dim propTypes As Collection
        Dim pTypeColl As New Collection
        If lineRule.Count < 1 Then Exit Sub
        For iCounter = 0 To lineRule.Count - 1
            propTypes = New Collection
            ipTemplates = lineRule.Item(iCounter)
            sTempName = "Line Rule"
            sTemp = sTempName & " " & ipTemplates.Name
            propTypes.Add(sTemp)
            propTypes.Add(ipTemplates.Name)
            propTypes.Add(ipTemplates.Data)
            propTypes.Add(ipTemplates.AssemblyPath)
            propTypes.Add(ipTemplates.Type)
            If frm.valueFound(sTemp, False) = False Then
                frm.AddRemoveTemplates(propTypes, sTemp, sTempName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds the imp templates under "Imports". It returns at once when imp is Nothing, which is the
    ''' case when Execute could not read the Imports templates.
    ''' </summary>
    Private Sub InitImports()
        Dim iCounter As Integer
        Dim ipTemplates As K2Studio.PropertyTemplate
        Dim sTemp As String
        Dim sTempName As String
        Dim propTypes As Collection
        Dim pTypeColl As New Collection
        ' OrElse short-circuits, so imp.Count is never evaluated on a Nothing imp; with Or both
        ' sides would run.
        If imp Is Nothing OrElse imp.Count < 1 Then Exit Sub
        For iCounter = 0 To imp.Count - 1
            propTypes = New Collection
            ipTemplates = imp.Item(iCounter)
            sTempName = "Imports"
            ' "Imports" is one word, so a key such as "Imports System.Xml" is matched on its first
            ' word when SaveImports reads it back.
            sTemp = sTempName & " " & ipTemplates.Name
            propTypes.Add(sTemp)
            propTypes.Add(ipTemplates.Name)
            propTypes.Add(ipTemplates.Data)
            propTypes.Add(ipTemplates.AssemblyPath)
            propTypes.Add(ipTemplates.Type)
            If frm.valueFound(sTemp, False) = False Then
                frm.AddRemoveTemplates(propTypes, sTemp, sTempName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds the Esc templates under "Escalation General". It returns at once when Esc is Nothing,
    ''' which is the case when Execute could not read the Escalation templates.
    ''' </summary>
    Private Sub InitEsc()
        Dim iCounter As Integer
        Dim ipTemplates As K2Studio.PropertyTemplate
        Dim sTemp As String
        Dim sTempName As String
        Dim propTypes As Collection
        Dim pTypeColl As New Collection
        ' As in InitImports, OrElse keeps Esc.Count from being read when Esc is Nothing.
        If Esc Is Nothing OrElse Esc.Count < 1 Then Exit Sub
        For iCounter = 0 To Esc.Count - 1
            propTypes = New Collection
            ipTemplates = Esc.Item(iCounter)
            ' All three escalation categories share their first word, so Save tells them apart
            ' only by the second word of the key.
            sTempName = "Escalation General"
            sTemp = sTempName & " " & ipTemplates.Name
            propTypes.Add(sTemp)
            propTypes.Add(ipTemplates.Name)
            propTypes.Add(ipTemplates.Data)
            propTypes.Add(ipTemplates.AssemblyPath)
            propTypes.Add(ipTemplates.Type)
            If frm.valueFound(sTemp, False) = False Then
                frm.AddRemoveTemplates(propTypes, sTemp, sTempName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds the EscAct templates under "Escalation Action". It returns at once when EscAct is
    ''' Nothing, which is the case when Execute could not read the EscAction templates.
    ''' </summary>
    Private Sub InitEscAction()
        Dim iCounter As Integer
        Dim ipTemplates As K2Studio.PropertyTemplate
        Dim sTemp As String
        Dim sTempName As String
        Dim propTypes As Collection
        Dim pTypeColl As New Collection
        ' EscAct can be Nothing even when Esc is set, because Execute reads them one after the
        ' other in the same Try.
        If EscAct Is Nothing OrElse EscAct.Count < 1 Then Exit Sub
        For iCounter = 0 To EscAct.Count - 1
            propTypes = New Collection
            ipTemplates = EscAct.Item(iCounter)
            ' A template named Notify becomes the entry keyed "Escalation Action Notify".
            sTempName = "Escalation Action"
            sTemp = sTempName & " " & ipTemplates.Name
            propTypes.Add(sTemp)
            propTypes.Add(ipTemplates.Name)
            propTypes.Add(ipTemplates.Data)
            propTypes.Add(ipTemplates.AssemblyPath)
            propTypes.Add(ipTemplates.Type)
            If frm.valueFound(sTemp, False) = False Then
                frm.AddRemoveTemplates(propTypes, sTemp, sTempName)
            End If
        Next
    End Sub

#End Region

#Region " Save "

    ''' <summary>
    ''' Writes the dialog's result back category by category. For each child of each root node of
    ''' frm.PropTree, the child's Text serves both as the key into frm.m_TreeTemplateColl and as the
    ''' category that SaveCollection switches on.
    ''' </summary>
    Private Sub Save()
        Dim treeValue1 As New TreeNode
        Dim nodeValue1 As New TreeNode
        ' Only the children of root nodes are visited; root nodes themselves and deeper
        ' descendants are never passed to SaveCollection.
        For Each treeValue1 In frm.PropTree.Nodes
            For Each nodeValue1 In treeValue1.Nodes
                Dim collection1 As New Collection
                Try
                    ' Item with a string argument looks the entry up by key and throws when no
                    ' entry has that key; that case, and any exception from SaveCollection on the
                    ' next line, lands in the Catch.
                    collection1 = frm.m_TreeTemplateColl.Item(nodeValue1.Text)
                    SaveCollection(collection1, nodeValue1.Text)
                Catch
                    Try
                        ' With Nothing, the chosen Save method first empties its K2Studio
                        ' collection and then throws on coll.Count, which the empty Catch
                        ' swallows. Example: a "Line Rule" node with no entry in
                        ' m_TreeTemplateColl leaves lineRule empty. For Imports and the escalation
                        ' categories with a Nothing field, the throw comes before any clearing.
                        SaveCollection(Nothing, nodeValue1.Text)
                    Catch
                    End Try
                End Try
            Next
        Next
    End Sub

    ''' <summary>
    ''' Chooses the Save method by the exact text of the category; a name with no matching Case does
    ''' nothing, and tempCollection may be Nothing when Save could not find that category's entry.
    ''' </summary>
    Private Sub SaveCollection(ByVal tempCollection As Collection, ByVal name As String)
        Dim typeName As String
        typeName = name
        ' Each label must equal the sTempName used by the matching Init method; the labels are all
        ' distinct, so the order of the Cases has no effect.
        Select Case typeName
            Case "Project General"
                SaveProjectGeneral(tempCollection)
            Case "Process General"
                SaveProcGeneral(tempCollection)
            Case "Activity General"
                SaveActGeneral(tempCollection)
            Case "Event General"
                SaveEventGeneral(tempCollection)
            Case "Line General"
                SaveLineGeneral(tempCollection)
            Case "Module General"
                SaveModuleGeneral(tempCollection)
            Case "Dest. Queue General"
                SaveDQGeneral(tempCollection)
            Case "Working Hours"
                SaveWH(tempCollection)
            Case "Data Fields"
                SaveData(tempCollection)
            Case "XML Fields"
                SaveXMLFields(tempCollection)
            Case "Export Servers"
                SaveEX(tempCollection)
            Case "References"
                SaveRef(tempCollection)
            Case "Exceptions"
                SaveExceptions(tempCollection)
            Case "Preceding Rule"
                SavePrecRule(tempCollection)
            Case "Start Rule"
                SaveStartRule(tempCollection)
            Case "Destination Rule"
                SaveDestRule(tempCollection)
            Case "Escalation Rule"
                SaveEscRule(tempCollection)
            Case "Succeeding Rule"
                SaveSuccRule(tempCollection)
            Case "Event Item"
                SaveEventItem(tempCollection)
            Case "Line Rule"
                SaveLineRule(tempCollection)
            Case "Imports"
                SaveImports(tempCollection)
            Case "Escalation General"
                SaveEsc(tempCollection)
            Case "Escalation Action"
                SaveEscAct(tempCollection)
        End Select
    End Sub

    ''' <summary>
    ''' Replaces every template in prjGeneral with the entries of coll whose key starts with the
    ''' words "Project General". Each entry of coll is itself a five-item Collection laid out as in
    ''' InitProjectGen. Being Public, it can be called without Save, but only after Execute has
    ''' assigned prjGeneral.
    ''' </summary>
    Public Sub SaveProjectGeneral(ByVal coll As Collection)
        Dim iCounter As Integer
        Dim collection As Collection
        Dim sTemp As String
        Dim sTempCompare As String
        Dim ipTemplate As K2Studio.PropertyTemplate
        ' The For bound is read once, before the first pass, and index 0 is removed each time, so
        ' every item goes; removing at iCounter instead would skip items as the rest shift down.
        For iCounter = 0 To prjGeneral.Count - 1
            prjGeneral.Remove(0)
        Next
        ' VB Collection indexes run from 1 to Count. If coll is Nothing this line throws, after
        ' the loop above has already emptied prjGeneral.
        For iCounter = 1 To coll.Count
            ' Item returns Object, assigned here to Collection and below to String without a cast,
            ' which compiles only with Option Strict Off.
            collection = coll.Item(iCounter)
            Dim getName As String
            getName = collection.Item(1)
            ' Rebuilds the key one space-separated word at a time and checks each prefix against
            ' the category; getName.Length only caps the passes. Example: "Project General Owner"
            ' gives "Project", then "Project General", which matches and adds Owner, then the full
            ' key, and pass 3 throws in Split(...)(3), which ends the scan below.
            For i = 0 To getName.Length - 1
                Try
                    ' Indexing past the last word throws IndexOutOfRangeException; the Catch
                    ' leaves sTemp unchanged, which is what the check below detects.
                    sTemp += " " & getName.Split(CChar(" "))(i)
                    sTemp = sTemp.Trim
                    ' A prefix can equal the category at only one word count, so an entry is added
                    ' at most once, with Item(2) as the new template's Name.
                    If sTemp = "Project General" Then
                        ipTemplate = prjGeneral.Add(collection.Item(2))
                        ipTemplate.Data = collection.Item(3)
                        ipTemplate.AssemblyPath = collection.Item(4)
                        ipTemplate.Type = collection.Item(5)
                    End If
                Catch
                End Try
                ' An unchanged prefix means no word was added, because Split ran out of words or
                ' the word was empty. sTemp is cleared for the next entry, while sTempCompare
                ' carries over into it.
                If sTemp = sTempCompare Then
                    sTemp = ""
                    Exit For
                Else
                    sTempCompare = sTemp
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds procGeneral the same way from entries keyed "Process General ..."; an entry keyed
    ''' "Project General X" gives "Project", then "Project General", never equals the category and
    ''' is not added.
    ''' </summary>
    Public Sub SaveProcGeneral(ByVal coll As Collection)
        Dim iCounter As Integer
        Dim collection As Collection
        Dim sTemp As String
        Dim sTempCompare As String
        Dim ipTemplate As K2Studio.PropertyTemplate
        For iCounter = 0 To procGeneral.Count - 1
            procGeneral.Remove(0)
        Next
        For iCounter = 1 To coll.Count
            collection = coll.Item(iCounter)
            Dim getName As String
            getName = collection.Item(1)
            For i = 0 To getName.Length - 1
                ' Anything thrown by Add or by setting Data, AssemblyPath or Type falls into the
                ' same empty Catch, so the scan goes on without a message and the template may
                ' keep only some of its fields.
                Try
                    sTemp += " " & getName.Split(CChar(" "))(i)
                    sTemp = sTemp.Trim
                    If sTemp = "Process General" Then
                        ipTemplate = procGeneral.Add(collection.Item(2))
                        ipTemplate.Data = collection.Item(3)
                        ipTemplate.AssemblyPath = collection.Item(4)
                        ipTemplate.Type = collection.Item(5)
                    End If
                Catch
                End Try
                If sTemp = sTempCompare Then
                    sTemp = ""
                    Exit For
                Else
                    sTempCompare = sTemp
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds actGeneral from entries keyed "Activity General ...". Two spaces in a row stop the
    ''' scan early: "Activity  General Owner" splits into "Activity", "", "General", so pass 1
    ''' leaves the prefix at "Activity", the check below ends the scan and Owner is not added.
    ''' </summary>
    Public Sub SaveActGeneral(ByVal coll As Collection)
        Dim iCounter As Integer
        Dim collection As Collection
        Dim sTemp As String
        Dim sTempCompare As String
        Dim ipTemplate As K2Studio.PropertyTemplate
        For iCounter = 0 To actGeneral.Count - 1
            actGeneral.Remove(0)
        Next
        For iCounter = 1 To coll.Count
            collection = coll.Item(iCounter)
            Dim getName As String
            getName = collection.Item(1)
            For i = 0 To getName.Length - 1
                Try
                    sTemp += " " & getName.Split(CChar(" "))(i)
                    sTemp = sTemp.Trim
                    If sTemp = "Activity General" Then
                        ipTemplate = actGeneral.Add(collection.Item(2))
                        ipTemplate.Data = collection.Item(3)
                        ipTemplate.AssemblyPath = collection.Item(4)
                        ipTemplate.Type = collection.Item(5)
                    End If
                Catch
                End Try
                If sTemp = sTempCompare Then
                    sTemp = ""
                    Exit For
                Else
                    sTempCompare = sTemp
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds eventGeneral from entries keyed "Event General ...". sTemp starts as Nothing, which
    ''' &amp; treats as an empty string, so the first pass yields " Event" and Trim turns it into
    ''' "Event".
    ''' </summary>
    Public Sub SaveEventGeneral(ByVal coll As Collection)
        Dim iCounter As Integer
        Dim collection As Collection
        Dim sTemp As String
        Dim sTempCompare As String
        Dim ipTemplate As K2Studio.PropertyTemplate
        For iCounter = 0 To eventGeneral.Count - 1
            eventGeneral.Remove(0)
        Next
        For iCounter = 1 To coll.Count
            collection = coll.Item(iCounter)
            Dim getName As String
            getName = collection.Item(1)
            For i = 0 To getName.Length - 1
                Try
                    sTemp += " " & getName.Split(CChar(" "))(i)
                    sTemp = sTemp.Trim
                    If sTemp = "Event General" Then
                        ipTemplate = eventGeneral.Add(collection.Item(2))
                        ipTemplate.Data = collection.Item(3)
                        ipTemplate.AssemblyPath = collection.Item(4)
                        ipTemplate.Type = collection.Item(5)
                    End If
                Catch
                End Try
                ' sTempCompare is not reset between entries, so a new entry's first prefix is
                ' compared with the last full key of the entry before; for a two-word category
                ' like this one, that one-word prefix never equals it.
                If sTemp = sTempCompare Then
                    sTemp = ""
                    Exit For
                Else
                    sTempCompare = sTemp
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds lineGeneral from entries keyed "Line General ...". "Line Rule" entries share the
    ''' first word but are not taken: "Line Rule X" gives "Line", then "Line Rule", neither equal to
    ''' "Line General".
    ''' </summary>
    Public Sub SaveLineGeneral(ByVal coll As Collection)
        Dim iCounter As Integer
        Dim collection As Collection
        Dim sTemp As String
        Dim sTempCompare As String
        Dim ipTemplate As K2Studio.PropertyTemplate
        For iCounter = 0 To lineGeneral.Count - 1
            lineGeneral.Remove(0)
        Next
        For iCounter = 1 To coll.Count
            collection = coll.Item(iCounter)
            Dim getName As String
            getName = collection.Item(1)
            For i = 0 To getName.Length - 1
                Try
                    sTemp += " " & getName.Split(CChar(" "))(i)
                    sTemp = sTemp.Trim
                    If sTemp = "Line General" Then
                        ipTemplate = lineGeneral.Add(collection.Item(2))
                        ipTemplate.Data = collection.Item(3)
                        ipTemplate.AssemblyPath = collection.Item(4)
                        ipTemplate.Type = collection.Item(5)
                    End If
                Catch
                End Try
                If sTemp = sTempCompare Then
                    sTemp = ""
                    Exit For
                Else
                    sTempCompare = sTemp
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds moduleGeneral from entries keyed "Module General ...". Save calls it with Nothing
    ''' when the tree has no entry for this category, and the clearing loop runs before coll.Count
    ''' throws, which empties the category.
    ''' </summary>
    Public Sub SaveModuleGeneral(ByVal coll As Collection)
        Dim iCounter As Integer
        Dim collection As Collection
        Dim sTemp As String
        Dim sTempCompare As String
        Dim ipTemplate As K2Studio.PropertyTemplate
        ' For a moduleGeneral of three templates this runs with iCounter 0, 1 and 2, removing
        ' index 0 each time and leaving Count at 0.
        For iCounter = 0 To moduleGeneral.Count - 1
            moduleGeneral.Remove(0)
        Next
        For iCounter = 1 To coll.Count
            collection = coll.Item(iCounter)
            Dim getName As String
            getName = collection.Item(1)
            For i = 0 To getName.Length - 1
                Try
                    sTemp += " " & getName.Split(CChar(" "))(i)
                    sTemp = sTemp.Trim
                    If sTemp = "Module General" Then
                        ipTemplate = moduleGeneral.Add(collection.Item(2))
                        ipTemplate.Data = collection.Item(3)
                        ipTemplate.AssemblyPath = collection.Item(4)
                        ipTemplate.Type = collection.Item(5)
                    End If
                Catch
                End Try
                If sTemp = sTempCompare Then
                    sTemp = ""
                    Exit For
                Else
                    sTempCompare = sTemp
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds DQGeneral from entries keyed "Dest. Queue General ...". The category has three
    ''' words, so the match comes on pass 2: "Dest. Queue General Q1" gives "Dest.", "Dest. Queue",
    ''' then "Dest. Queue General", which adds Q1.
    ''' </summary>
    Public Sub SaveDQGeneral(ByVal coll As Collection)
        Dim iCounter As Integer
        Dim collection As Collection
        Dim sTemp As String
        Dim sTempCompare As String
        Dim ipTemplate As K2Studio.PropertyTemplate
        For iCounter = 0 To DQGeneral.Count - 1
            DQGeneral.Remove(0)
        Next
        For iCounter = 1 To coll.Count
            collection = coll.Item(iCounter)
            Dim getName As String
            getName = collection.Item(1)
            For i = 0 To getName.Length - 1
                Try
                    sTemp += " " & getName.Split(CChar(" "))(i)
                    sTemp = sTemp.Trim
                    If sTemp = "Dest. Queue General" Then
                        ipTemplate = DQGeneral.Add(collection.Item(2))
                        ipTemplate.Data = collection.Item(3)
                        ipTemplate.AssemblyPath = collection.Item(4)
                        ipTemplate.Type = collection.Item(5)
                    End If
                Catch
                End Try
                If sTemp = sTempCompare Then
                    sTemp = ""
                    Exit For
                Else
                    sTempCompare = sTemp
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds WH from entries keyed "Working Hours ...". For "Working Hours Standard" (22
    ''' characters), the loop allows 22 passes but stops on pass 3, the first one past the last
    ''' word.
    ''' </summary>
    Public Sub SaveWH(ByVal coll As Collection)
        Dim iCounter As Integer
        Dim collection As Collection
        Dim sTemp As String
        Dim sTempCompare As String
        Dim ipTemplate As K2Studio.PropertyTemplate
        For iCounter = 0 To WH.Count - 1
            WH.Remove(0)
        Next
        For iCounter = 1 To coll.Count
            collection = coll.Item(iCounter)
            Dim getName As String
            getName = collection.Item(1)
            For i = 0 To getName.Length - 1
                Try
                    sTemp += " " & getName.Split(CChar(" "))(i)
                    sTemp = sTemp.Trim
                    If sTemp = "Working Hours" Then
                        ipTemplate = WH.Add(collection.Item(2))
                        ipTemplate.Data = collection.Item(3)
                        ipTemplate.AssemblyPath = collection.Item(4)
                        ipTemplate.Type = collection.Item(5)
                    End If
                Catch
                End Try
                If sTemp = sTempCompare Then
                    sTemp = ""
                    Exit For
                Else
                    sTempCompare = sTemp
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds DF from entries keyed "Data Fields ..."; the new template is named by Item(2)
    ''' alone, so the category prefix never becomes part of a saved Name.
    ''' </summary>
    Public Sub SaveData(ByVal coll As Collection)
        Dim iCounter As Integer
        Dim collection As Collection
        Dim sTemp As String
        Dim sTempCompare As String
        Dim ipTemplate As K2Studio.PropertyTemplate
        For iCounter = 0 To DF.Count - 1
            DF.Remove(0)
        Next
        ' Entries from another category are stepped over without error: their prefixes never equal
        ' "Data Fields", and their scan ends as for any other entry.
        For iCounter = 1 To coll.Count
            collection = coll.Item(iCounter)
            Dim getName As String
            getName = collection.Item(1)
            For i = 0 To getName.Length - 1
                Try
                    sTemp += " " & getName.Split(CChar(" "))(i)
                    sTemp = sTemp.Trim
                    If sTemp = "Data Fields" Then
                        ipTemplate = DF.Add(collection.Item(2))
                        ipTemplate.Data = collection.Item(3)
                        ipTemplate.AssemblyPath = collection.Item(4)
                        ipTemplate.Type = collection.Item(5)
                    End If
                Catch
                End Try
                If sTemp = sTempCompare Then
                    sTemp = ""
                    Exit For
                Else
                    sTempCompare = sTemp
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds xmlFields from entries keyed "XML Fields ...". It is Private, unlike most of the
    ''' Save methods, so only SaveCollection reaches it.
    ''' </summary>
    Private Sub SaveXMLFields(ByVal coll As Collection)
        Dim iCounter As Integer
        Dim collection As Collection
        Dim sTemp As String
        Dim sTempCompare As String
        Dim ipTemplate As K2Studio.PropertyTemplate
        For iCounter = 0 To xmlFields.Count - 1
            xmlFields.Remove(0)
        Next
        For iCounter = 1 To coll.Count
            collection = coll.Item(iCounter)
            Dim getName As String
            getName = collection.Item(1)
            For i = 0 To getName.Length - 1
                Try
                    sTemp += " " & getName.Split(CChar(" "))(i)
                    sTemp = sTemp.Trim
                    If sTemp = "XML Fields" Then
                        ipTemplate = xmlFields.Add(collection.Item(2))
                        ipTemplate.Data = collection.Item(3)
                        ipTemplate.AssemblyPath = collection.Item(4)
                        ipTemplate.Type = collection.Item(5)
                    End If
                Catch
                End Try
                If sTemp = sTempCompare Then
                    sTemp = ""
                    Exit For
                Else
                    sTempCompare = sTemp
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds ES from entries keyed "Export Servers ..."; SaveCollection calls it for the "Export
    ''' Servers" node.
    ''' </summary>
    Public Sub SaveEX(ByVal coll As Collection)
        Dim iCounter As Integer
        Dim collection As Collection
        Dim sTemp As String
        Dim sTempCompare As String
        Dim ipTemplate As K2Studio.PropertyTemplate
        For iCounter = 0 To ES.Count - 1
            ES.Remove(0)
        Next
        For iCounter = 1 To coll.Count
            collection = coll.Item(iCounter)
            Dim getName As String
            getName = collection.Item(1)
            For i = 0 To getName.Length - 1
                Try
                    sTemp += " " & getName.Split(CChar(" "))(i)
                    sTemp = sTemp.Trim
                    If sTemp = "Export Servers" Then
                        ipTemplate = ES.Add(collection.Item(2))
                        ipTemplate.Data = collection.Item(3)
                        ipTemplate.AssemblyPath = collection.Item(4)
                        ipTemplate.Type = collection.Item(5)
                    End If
                Catch
                End Try
                If sTemp = sTempCompare Then
                    sTemp = ""
                    Exit For
                Else
                    sTempCompare = sTemp
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds Ref from entries keyed "References ...". The one-word category matches on pass 0,
    ''' so "References System.Data" adds System.Data as soon as its first word is read, and the
    ''' later passes only run the scan to its end.
    ''' </summary>
    Public Sub SaveRef(ByVal coll As Collection)
        Dim iCounter As Integer
        Dim collection As Collection
        Dim sTemp As String
        Dim sTempCompare As String
        Dim ipTemplate As K2Studio.PropertyTemplate
        For iCounter = 0 To Ref.Count - 1
            Ref.Remove(0)
        Next
        For iCounter = 1 To coll.Count
            collection = coll.Item(iCounter)
            Dim getName As String
            getName = collection.Item(1)
            For i = 0 To getName.Length - 1
                Try
                    sTemp += " " & getName.Split(CChar(" "))(i)
                    sTemp = sTemp.Trim
                    If sTemp = "References" Then
                        ipTemplate = Ref.Add(collection.Item(2))
                        ipTemplate.Data = collection.Item(3)
                        ipTemplate.AssemblyPath = collection.Item(4)
                        ipTemplate.Type = collection.Item(5)
                    End If
                Catch
                End Try
                If sTemp = sTempCompare Then
                    sTemp = ""
                    Exit For
                Else
                    sTempCompare = sTemp
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds Exc, the collection Execute read from the Exception property, from entries keyed
    ''' "Exceptions ...".
    ''' </summary>
    Public Sub SaveExceptions(ByVal coll As Collection)
        Dim iCounter As Integer
        Dim collection As Collection
        Dim sTemp As String
        Dim sTempCompare As String
        Dim ipTemplate As K2Studio.PropertyTemplate
        For iCounter = 0 To Exc.Count - 1
            Exc.Remove(0)
        Next
        For iCounter = 1 To coll.Count
            collection = coll.Item(iCounter)
            Dim getName As String
            getName = collection.Item(1)
            For i = 0 To getName.Length - 1
                Try
                    sTemp += " " & getName.Split(CChar(" "))(i)
                    sTemp = sTemp.Trim
                    If sTemp = "Exceptions" Then
                        ipTemplate = Exc.Add(collection.Item(2))
                        ipTemplate.Data = collection.Item(3)
                        ipTemplate.AssemblyPath = collection.Item(4)
                        ipTemplate.Type = collection.Item(5)
                    End If
                Catch
                End Try
                If sTemp = sTempCompare Then
                    sTemp = ""
                    Exit For
                Else
                    sTempCompare = sTemp
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds StRule from entries keyed "Start Rule ...". Templates are added in the order coll
    ''' holds its entries, not in the order they had before the clearing loop.
    ''' </summary>
    Public Sub SaveStartRule(ByVal coll As Collection)
        Dim iCounter As Integer
        Dim collection As Collection
        Dim sTemp As String
        Dim sTempCompare As String
        Dim ipTemplate As K2Studio.PropertyTemplate
        For iCounter = 0 To StRule.Count - 1
            StRule.Remove(0)
        Next
        For iCounter = 1 To coll.Count
            collection = coll.Item(iCounter)
            Dim getName As String
            getName = collection.Item(1)
            For i = 0 To getName.Length - 1
                Try
                    sTemp += " " & getName.Split(CChar(" "))(i)
                    sTemp = sTemp.Trim
                    If sTemp = "Start Rule" Then
                        ipTemplate = StRule.Add(collection.Item(2))
                        ipTemplate.Data = collection.Item(3)
                        ipTemplate.AssemblyPath = collection.Item(4)
                        ipTemplate.Type = collection.Item(5)
                    End If
                Catch
                End Try
                If sTemp = sTempCompare Then
                    sTemp = ""
                    Exit For
                Else
                    sTempCompare = sTemp
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds PrecRule from entries keyed "Preceding Rule ..."; when coll holds no such entry,
    ''' PrecRule is left empty after the clearing loop.
    ''' </summary>
    Public Sub SavePrecRule(ByVal coll As Collection)
        Dim iCounter As Integer
        Dim collection As Collection
        Dim sTemp As String
        Dim sTempCompare As String
        Dim ipTemplate As K2Studio.PropertyTemplate
        For iCounter = 0 To PrecRule.Count - 1
            PrecRule.Remove(0)
        Next
        For iCounter = 1 To coll.Count
            collection = coll.Item(iCounter)
            Dim getName As String
            getName = collection.Item(1)
            For i = 0 To getName.Length - 1
                Try
                    sTemp += " " & getName.Split(CChar(" "))(i)
                    sTemp = sTemp.Trim
                    If sTemp = "Preceding Rule" Then
                        ipTemplate = PrecRule.Add(collection.Item(2))
                        ipTemplate.Data = collection.Item(3)
                        ipTemplate.AssemblyPath = collection.Item(4)
                        ipTemplate.Type = collection.Item(5)
                    End If
                Catch
                End Try
                If sTemp = sTempCompare Then
                    sTemp = ""
                    Exit For
                Else
                    sTempCompare = sTemp
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds DestRule from entries keyed "Destination Rule ...". The new template takes Data,
    ''' AssemblyPath and Type from Item(3), Item(4) and Item(5), the positions InitDestRule filled.
    ''' </summary>
    Public Sub SaveDestRule(ByVal coll As Collection)
        Dim iCounter As Integer
        Dim collection As Collection
        Dim sTemp As String
        Dim sTempCompare As String
        Dim ipTemplate As K2Studio.PropertyTemplate
        For iCounter = 0 To DestRule.Count - 1
            DestRule.Remove(0)
        Next
        For iCounter = 1 To coll.Count
            collection = coll.Item(iCounter)
            Dim getName As String
            getName = collection.Item(1)
            For i = 0 To getName.Length - 1
                Try
                    sTemp += " " & getName.Split(CChar(" "))(i)
                    sTemp = sTemp.Trim
                    If sTemp = "Destination Rule" Then
                        ipTemplate = DestRule.Add(collection.Item(2))
                        ipTemplate.Data = collection.Item(3)
                        ipTemplate.AssemblyPath = collection.Item(4)
                        ipTemplate.Type = collection.Item(5)
                    End If
                Catch
                End Try
                If sTemp = sTempCompare Then
                    sTemp = ""
                    Exit For
                Else
                    sTempCompare = sTemp
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds EscRule from entries keyed "Escalation Rule ..."; an entry keyed "Escalation Action
    ''' Notify" passes "Escalation" but then differs at "Escalation Action" and is not added.
    ''' </summary>
    Public Sub SaveEscRule(ByVal coll As Collection)
        Dim iCounter As Integer
        Dim collection As Collection
        Dim sTemp As String
        Dim sTempCompare As String
        Dim ipTemplate As K2Studio.PropertyTemplate
        For iCounter = 0 To EscRule.Count - 1
            EscRule.Remove(0)
        Next
        For iCounter = 1 To coll.Count
            collection = coll.Item(iCounter)
            Dim getName As String
            getName = collection.Item(1)
            For i = 0 To getName.Length - 1
                Try
                    sTemp += " " & getName.Split(CChar(" "))(i)
                    sTemp = sTemp.Trim
                    If sTemp = "Escalation Rule" Then
                        ipTemplate = EscRule.Add(collection.Item(2))
                        ipTemplate.Data = collection.Item(3)
                        ipTemplate.AssemblyPath = collection.Item(4)
                        ipTemplate.Type = collection.Item(5)
                    End If
                Catch
                End Try
                If sTemp = sTempCompare Then
                    sTemp = ""
                    Exit For
                Else
                    sTempCompare = sTemp
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds SucRule from entries keyed "Succeeding Rule ...". Under the default Option Compare
    ''' Binary, the prefix must match in case as well, so "succeeding rule X" would not be added.
    ''' </summary>
    Public Sub SaveSuccRule(ByVal coll As Collection)
        Dim iCounter As Integer
        Dim collection As Collection
        Dim sTemp As String
        Dim sTempCompare As String
        Dim ipTemplate As K2Studio.PropertyTemplate
        For iCounter = 0 To SucRule.Count - 1
            SucRule.Remove(0)
        Next
        For iCounter = 1 To coll.Count
            collection = coll.Item(iCounter)
            Dim getName As String
            getName = collection.Item(1)
            For i = 0 To getName.Length - 1
                Try
                    sTemp += " " & getName.Split(CChar(" "))(i)
                    sTemp = sTemp.Trim
                    If sTemp = "Succeeding Rule" Then
                        ipTemplate = SucRule.Add(collection.Item(2))
                        ipTemplate.Data = collection.Item(3)
                        ipTemplate.AssemblyPath = collection.Item(4)
                        ipTemplate.Type = collection.Item(5)
                    End If
                Catch
                End Try
                If sTemp = sTempCompare Then
                    sTemp = ""
                    Exit For
                Else
                    sTempCompare = sTemp
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds CI from entries keyed "Event Item ..."; entries keyed "Event General ..." share the
    ''' first word, differ at the second and are skipped.
    ''' </summary>
    Public Sub SaveEventItem(ByVal coll As Collection)
        Dim iCounter As Integer
        Dim collection As Collection
        Dim sTemp As String
        Dim sTempCompare As String
        Dim ipTemplate As K2Studio.PropertyTemplate
        For iCounter = 0 To CI.Count - 1
            CI.Remove(0)
        Next
        For iCounter = 1 To coll.Count
            collection = coll.Item(iCounter)
            Dim getName As String
            getName = collection.Item(1)
            For i = 0 To getName.Length - 1
                Try
                    sTemp += " " & getName.Split(CChar(" "))(i)
                    sTemp = sTemp.Trim
                    If sTemp = "Event Item" Then
                        ipTemplate = CI.Add(collection.Item(2))
                        ipTemplate.Data = collection.Item(3)
                        ipTemplate.AssemblyPath = collection.Item(4)
                        ipTemplate.Type = collection.Item(5)
                    End If
                Catch
                End Try
                If sTemp = sTempCompare Then
                    sTemp = ""
                    Exit For
                Else
                    sTempCompare = sTemp
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds lineRule from entries keyed "Line Rule ...". Like every Save method, it empties its
    ''' collection before reading coll, so if reading coll fails the old list is not restored.
    ''' </summary>
    Public Sub SaveLineRule(ByVal coll As Collection)
        Dim iCounter As Integer
        Dim collection As Collection
        Dim sTemp As String
        Dim sTempCompare As String
        Dim ipTemplate As K2Studio.PropertyTemplate
        For iCounter = 0 To lineRule.Count - 1
            lineRule.Remove(0)
        Next
        For iCounter = 1 To coll.Count
            collection = coll.Item(iCounter)
            Dim getName As String
            getName = collection.Item(1)
            For i = 0 To getName.Length - 1
                Try
                    sTemp += " " & getName.Split(CChar(" "))(i)
                    sTemp = sTemp.Trim
                    If sTemp = "Line Rule" Then
                        ipTemplate = lineRule.Add(collection.Item(2))
                        ipTemplate.Data = collection.Item(3)
                        ipTemplate.AssemblyPath = collection.Item(4)
                        ipTemplate.Type = collection.Item(5)
                    End If
                Catch
                End Try
                If sTemp = sTempCompare Then
                    sTemp = ""
                    Exit For
                Else
                    sTempCompare = sTemp
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds imp from entries keyed "Imports ...". If imp is Nothing because its read failed in
    ''' Execute, imp.Count throws at once, before anything is cleared, and Save's Catch blocks
    ''' absorb it, so nothing is written for this category.
    ''' </summary>
    Private Sub SaveImports(ByVal coll As Collection)
        Dim iCounter As Integer
        Dim collection As Collection
        Dim sTemp As String
        Dim sTempCompare As String
        Dim ipTemplate As K2Studio.PropertyTemplate
        For iCounter = 0 To imp.Count - 1
            imp.Remove(0)
        Next
        For iCounter = 1 To coll.Count
            collection = coll.Item(iCounter)
            Dim getName As String
            getName = collection.Item(1)
            For i = 0 To getName.Length - 1
                Try
                    sTemp += " " & getName.Split(CChar(" "))(i)
                    sTemp = sTemp.Trim
                    ' The one-word category matches on pass 0, so the template is added at once
                    ' and the later passes only walk to the end of the key.
                    If sTemp = "Imports" Then
                        ipTemplate = imp.Add(collection.Item(2))
                        ipTemplate.Data = collection.Item(3)
                        ipTemplate.AssemblyPath = collection.Item(4)
                        ipTemplate.Type = collection.Item(5)
                    End If
                Catch
                End Try
                If sTemp = sTempCompare Then
                    sTemp = ""
                    Exit For
                Else
                    sTempCompare = sTemp
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds Esc from entries keyed "Escalation General ...". As with SaveImports, a Nothing Esc
    ''' makes the clearing loop throw before any change, and Save swallows the exception.
    ''' </summary>
    Private Sub SaveEsc(ByVal coll As Collection)
        Dim iCounter As Integer
        Dim collection As Collection
        Dim sTemp As String
        Dim sTempCompare As String
        Dim ipTemplate As K2Studio.PropertyTemplate
        For iCounter = 0 To Esc.Count - 1
            Esc.Remove(0)
        Next
        For iCounter = 1 To coll.Count
            collection = coll.Item(iCounter)
            Dim getName As String
            getName = collection.Item(1)
            For i = 0 To getName.Length - 1
                Try
                    sTemp += " " & getName.Split(CChar(" "))(i)
                    sTemp = sTemp.Trim
                    If sTemp = "Escalation General" Then
                        ipTemplate = Esc.Add(collection.Item(2))
                        ipTemplate.Data = collection.Item(3)
                        ipTemplate.AssemblyPath = collection.Item(4)
                        ipTemplate.Type = collection.Item(5)
                    End If
                Catch
                End Try
                If sTemp = sTempCompare Then
                    sTemp = ""
                    Exit For
                Else
                    sTempCompare = sTemp
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds EscAct from entries keyed "Escalation Action ...", matched on pass 1 of the word
    ''' scan. A Nothing EscAct throws in the clearing loop and is absorbed by Save, leaving the
    ''' category unsaved.
    ''' </summary>
    Private Sub SaveEscAct(ByVal coll As Collection)
        Dim iCounter As Integer
        Dim collection As Collection
        Dim sTemp As String
        Dim sTempCompare As String
        Dim ipTemplate As K2Studio.PropertyTemplate
        For iCounter = 0 To EscAct.Count - 1
            EscAct.Remove(0)
        Next
        For iCounter = 1 To coll.Count
            collection = coll.Item(iCounter)
            Dim getName As String
            getName = collection.Item(1)
            For i = 0 To getName.Length - 1
                Try
                    sTemp += " " & getName.Split(CChar(" "))(i)
                    sTemp = sTemp.Trim
                    If sTemp = "Escalation Action" Then
                        ipTemplate = EscAct.Add(collection.Item(2))
                        ipTemplate.Data = collection.Item(3)
                        ipTemplate.AssemblyPath = collection.Item(4)
                        ipTemplate.Type = collection.Item(5)
                    End If
                Catch
                End Try
                ' The Exit For here is the scan's only early stop; for a key without doubled
                ' spaces, the match on pass 1 comes before it.
                If sTemp = sTempCompare Then
                    sTemp = ""
                    Exit For
                Else
                    sTempCompare = sTemp
                End If
            Next
        Next
    End Sub


#End Region


End Class
