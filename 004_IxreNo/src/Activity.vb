' Builds and shows a modal property dialog for one workflow activity. Execute stores the activity,
' titles the PropSheet, then calls nine page builders in a fixed order. Each builder reads one
' part of the activity and asks the sheet to create an editor from that part's property template.
' It then initializes the editor against the part and the sheet's pc, and adds it as a page. If
' the template lookup, creation or cast throws, the page is still added, but with Nothing as its
' content.
Option Strict On
Option Explicit On
Imports K2PTI = SourceCode.K2PTI

Public Class Activity
    ''' <summary>
    ''' Every builder adds its page to this one sheet. It is created with the instance and replaced
    ''' at the end of Execute, so each call starts with an empty sheet.
    ''' </summary>
    Dim x As New PropSheet
    ''' <summary>
    ''' Only Execute sets this, and every Get method reads it, so Execute must run first.
    ''' </summary>
    Private m_Activity As K2Studio.Activity
    Private m_WH As K2Studio.WorkingHours
    Private m_data As K2Studio.DataFields
    ''' <summary>
    ''' The start, destination, succeeding, preceding and exception builders all share this field.
    ''' Each one overwrites it with its own code item before using it.
    ''' </summary>
    Private m_codeItem As K2Studio.CodeItem
    Private m_XMLFields As K2Studio.XmlFields

    ''' <summary>
    ''' Pages appear in call order, so the preceding rule page comes before the start rule page. The
    ''' function never assigns a result, so callers receive Nothing.
    ''' </summary>
    Public Function Execute(ByVal Act As K2Studio.Activity) As Object

        'Right now, take a short cut and initialize everything here rather then
        'passing variables to the individual function.  May want to change that
        'later though...
        m_Activity = Act

        ' The title comes from the activity name: an activity named "Approve" gives "Approve
        ' Properties".
        x.Text = CType(Act, K2Studio.IActivity).Name & " Properties"
        x.AddRootNode("Title")
        GetGeneralActivity()
        GetWorkingHours()
        GetDataFields()
        GetXMLFields()
        GetPrecedingRule()
        GetStartRule()
        GetDestinationRule()
        GetSucceedingRule()
        GetExceptions()
        ' ShowDialog blocks until the user closes the sheet, so Dispose runs only after editing
        ' ends.
        x.ShowDialog()
        x.Dispose()
        ' Replacing the disposed sheet lets the same Activity instance run Execute again.
        x = New PropSheet
    End Function


    Public Sub GetGeneralActivity()
        Dim objGeneral As K2PTI.IPTActivityGeneral
        ' Any exception from reading the template, creating the object or casting it is swallowed
        ' here, which leaves objGeneral as Nothing.
        Try
            Dim template As K2Studio.PropertyTemplate
            template = CType(m_Activity, K2Studio.IActivity).PropertyTemplate
            objGeneral = CType(x.InstantiateObjectFromTemplate(template, "General"), K2PTI.IPTActivityGeneral)
        Catch ex As System.Exception
            objGeneral = Nothing
        End Try

        Dim obj As Object

        If Not objGeneral Is Nothing Then
            ' The editor is given the activity itself and the sheet's pc, cast to the parent
            ' interface, before the page is added.
            objGeneral.Initialize(m_Activity, CType(x.pc, K2PTI.IPTParent))
            obj = x.AddPage("Activity General", objGeneral)
        Else
            'Weird one, potentially if we return nothing, there is no problem with them
            'Opening it again, the should fix itself.  Why it occasionally spits out just
            'nothing, not sure.
            obj = x.AddPage("Activity General", Nothing)
        End If

    End Sub

    Public Sub GetWorkingHours()
        ' This read is outside the Try, so a failure here propagates out of Execute instead of
        ' producing an empty page.
        m_WH = CType(m_Activity, K2Studio.IActivity).WorkingHours

        Dim objWorkingHours As K2PTI.IPTWorkingHours
        Dim template As K2Studio.PropertyTemplate
        Try
            ' The template comes from the working-hours object, not from the activity.
            template = CType(m_WH, K2Studio.IWorkingHours).PropertyTemplate
            objWorkingHours = CType(x.InstantiateObjectFromTemplate(template, "Working Hours"), K2PTI.IPTWorkingHours)
        Catch ex As System.Exception
            objWorkingHours = Nothing
        End Try

        Dim obj As Object
        If Not objWorkingHours Is Nothing Then
            objWorkingHours.Initialize(m_WH, CType(x.pc, K2PTI.IPTParent))
            obj = x.AddPage("Working Hours", objWorkingHours)
        Else
            obj = x.AddPage("Working Hours", Nothing)
        End If



    End Sub


    Public Sub GetDataFields()
        ' As with working hours, the DataFields read is not guarded and any failure escapes to
        ' Execute.
        m_data = CType(m_Activity, K2Studio.IActivity).DataFields
        Dim objData As K2PTI.IPTDataFields
        Dim template As K2Studio.PropertyTemplate

        Try
            template = CType(m_data, K2Studio.IDataFields).PropertyTemplate
            objData = CType(x.InstantiateObjectFromTemplate(template, "Data"), K2PTI.IPTDataFields)
        Catch ex As System.Exception
            objData = Nothing
        End Try

        Dim obj As Object
        If Not objData Is Nothing Then
            objData.Initialize(m_data, CType(x.pc, K2PTI.IPTParent))
            ' Both branches use the same caption, including its double space, so the page name is
            ' the same whether or not an editor was created.
            obj = x.AddPage("Data  Fields", objData)
        Else
            obj = x.AddPage("Data  Fields", Nothing)
        End If

    End Sub


    Public Sub GetXMLFields()
        ' The XML fields object is kept in m_XMLFields and is also the object handed to
        ' Initialize.
        m_XMLFields = CType(m_Activity, K2Studio.IActivity).XmlFields
        Dim objXMLFields As K2PTI.IPTXMLFields
        Dim template As K2Studio.PropertyTemplate

        Try
            template = CType(m_XMLFields, K2Studio.IXmlFields).PropertyTemplate
            objXMLFields = CType(x.InstantiateObjectFromTemplate(template, "XML Fields"), K2PTI.IPTXMLFields)
        Catch ex As System.Exception
            objXMLFields = Nothing
        End Try

        Dim obj As Object
        If Not objXMLFields Is Nothing Then
            objXMLFields.Initialize(m_XMLFields, CType(x.pc, K2PTI.IPTParent))
            obj = x.AddPage("XML Fields", objXMLFields)
        Else
            obj = x.AddPage("XML Fields", Nothing)
        End If

    End Sub

    Public Sub GetExceptions()
        ' The exception code item goes into the shared m_codeItem, which Initialize then receives.
        m_codeItem = CType(m_Activity, K2Studio.IActivity).Exception
        Dim ptException As K2PTI.IPTExceptions

        Try
            Dim template As K2Studio.PropertyTemplate
            template = CType(m_codeItem, K2Studio.ICodeItem).PropertyTemplate
            ' Only the name string and the target interface differ from the other code-item
            ' builders.
            ptException = CType(x.InstantiateObjectFromTemplate(template, "Exception"), K2PTI.IPTExceptions)
        Catch ex As System.Exception
            ptException = Nothing
        End Try

        Dim obj As Object
        If Not ptException Is Nothing Then
            ptException.Initialize(m_codeItem, CType(x.pc, K2PTI.IPTParent))
            obj = x.AddPage("Exceptions", ptException)
        Else
            obj = x.AddPage("Exceptions", Nothing)
        End If
    End Sub

    Public Sub GetStartRule()
        ' The start rule replaces whatever the preceding rule builder left in m_codeItem.
        m_codeItem = CType(m_Activity, K2Studio.IActivity).StartRule
        Dim ptStartRule As K2PTI.IPTStartRule

        Try
            Dim template As K2Studio.PropertyTemplate
            template = CType(m_codeItem, K2Studio.ICodeItem).PropertyTemplate
            ptStartRule = CType(x.InstantiateObjectFromTemplate(template, "Start Rule"), K2PTI.IPTStartRule)
        Catch ex As System.Exception
            ptStartRule = Nothing
        End Try

        Dim obj As Object
        If Not ptStartRule Is Nothing Then
            ptStartRule.Initialize(m_codeItem, CType(x.pc, K2PTI.IPTParent))
            obj = x.AddPage("Start Rule", ptStartRule)
        Else
            obj = x.AddPage("Start Rule", Nothing)
        End If
    End Sub

    Public Sub GetDestinationRule()
        ' Destination Rule's code item comes from DestRule.
        m_codeItem = CType(m_Activity, K2Studio.IActivity).DestRule
        Dim ptDestinationRule As K2PTI.IPTDestinationRule
        Try
            Dim template As K2Studio.PropertyTemplate
            template = CType(m_codeItem, K2Studio.ICodeItem).PropertyTemplate
            ptDestinationRule = CType(x.InstantiateObjectFromTemplate(template, "Destination Rule"), K2PTI.IPTDestinationRule)
        Catch ex As System.Exception
            ptDestinationRule = Nothing
        End Try

        Dim obj As Object
        If Not ptDestinationRule Is Nothing Then
            ptDestinationRule.Initialize(m_codeItem, CType(x.pc, K2PTI.IPTParent))
            obj = x.AddPage("Destination Rule", ptDestinationRule)
        Else
            obj = x.AddPage("Destination Rule", Nothing)
        End If
    End Sub

    Public Sub GetSucceedingRule()
        ' SucRule supplies the succeeding rule, which overwrites the destination rule in
        ' m_codeItem.
        m_codeItem = CType(m_Activity, K2Studio.IActivity).SucRule
        Dim ptSucceedingRule As K2PTI.IPTSucceedingRule

        Try
            Dim template As K2Studio.PropertyTemplate
            template = CType(m_codeItem, K2Studio.ICodeItem).PropertyTemplate
            ptSucceedingRule = CType(x.InstantiateObjectFromTemplate(template, "Succeeding Rule"), K2PTI.IPTSucceedingRule)
        Catch ex As System.Exception
            ptSucceedingRule = Nothing
        End Try

        Dim obj As Object
        If Not ptSucceedingRule Is Nothing Then
            ptSucceedingRule.Initialize(m_codeItem, CType(x.pc, K2PTI.IPTParent))
            obj = x.AddPage("Succeeding Rule", ptSucceedingRule)
        Else
            obj = x.AddPage("Succeeding Rule", Nothing)
        End If
    End Sub

    Public Sub GetPrecedingRule()
        ' This builder runs first among the rule builders, even though it is written last.
        m_codeItem = CType(m_Activity, K2Studio.IActivity).PrecRule
        Dim ptPrecedingRule As K2PTI.IPTPrecedingRule
        Try
            Dim template As K2Studio.PropertyTemplate
            template = CType(m_codeItem, K2Studio.ICodeItem).PropertyTemplate
            ' The name passed here is spelled differently from the page caption below. The two
            ' strings are independent, so changing one does not change the other.
            ptPrecedingRule = CType(x.InstantiateObjectFromTemplate(template, "Preceeding Rule"), K2PTI.IPTPrecedingRule)
        Catch ex As System.Exception
            ptPrecedingRule = Nothing
        End Try

        Dim obj As Object
        If Not ptPrecedingRule Is Nothing Then
            ptPrecedingRule.Initialize(m_codeItem, CType(x.pc, K2PTI.IPTParent))
            obj = x.AddPage("Preceding Rule", ptPrecedingRule)
        Else
            obj = x.AddPage("Preceding Rule", Nothing)
        End If
    End Sub
End Class
