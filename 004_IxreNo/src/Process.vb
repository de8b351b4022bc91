' Builds and shows a modal property sheet for one process. Execute titles the sheet with the
' process name, then calls five page builders in order: general, working hours, data fields, XML
' fields and exceptions. Each builder asks the sheet to create a page object from that item's
' property template, initialises it with the item and the sheet's pc, and adds it under a page
' name. If creation fails or yields Nothing, the name is added with Nothing instead. All builders
' add to the sheet held in x, which Execute shows and then replaces.
Imports K2PTI = SourceCode.K2PTI

Public Class Process

    Private x As New PropSheet
    Private m_Process As K2Studio.Process
    Private m_WH As K2Studio.WorkingHours
    Private m_data As K2Studio.DataFields
    Private m_exception As K2Studio.CodeItem
    Private m_XMLFields As K2Studio.XmlFields


    Public Function Execute(ByVal Proc As K2Studio.Process)
        'the public method that excutes this property sheet
        m_Process = Proc
        'set the description of the form to the current process's name
        x.Text = Proc.Name & " Properties"

        'add all nodes for the various types of objects (general, WorkingHours, etc)
        x.AddRootNode("Title")

        'add the general process page (K2PTI.IPTProcessGeneral)
        GetGeneralProcess()

        'add the workinghours page (K2PTI.IPTWorkingHours)
        GetWorkingHours()

        'add the datafields page (K2PTI.IPTDataFields)
        GetDataFields()

        'add the XMLfields page
        GetXMLFields()

        'add the Exceptions page (K2PTI.IPTExceptions)
        GetExceptions()

        ' ShowDialog blocks until the sheet closes. The sheet is then disposed and replaced, so
        ' the next Execute starts with a fresh sheet rather than a disposed one.
        x.ShowDialog()
        x.Dispose()
        x = New PropSheet

    End Function

    Public Sub GetGeneralProcess()
        Dim procGeneral As K2PTI.IPTProcessGeneral


        'instantiate the general sheet (procGeneral) with a SmartObject
        Try
            'based on the template
            Dim PT As K2Studio.PropertyTemplate = m_Process.PropertyTemplate
            procGeneral = x.InstantiateObjectFromTemplate(PT, "General")

        Catch ex As Exception
            ' A failure to build the page from the template is handled the same as getting Nothing
            ' back.
            procGeneral = Nothing
        End Try

        If Not procGeneral Is Nothing Then
            ' Initialize gets the process and the sheet's pc before AddPage, so the page is ready
            ' when shown.
            procGeneral.Initialize(m_Process, x.pc)
            x.AddPage("Process General", procGeneral)
        Else
            ' The page name is still added with Nothing, keeping its node even without a page
            ' object.
            x.AddPage("Process General", Nothing)
        End If


    End Sub

    Public Sub GetWorkingHours()
        Dim ProcessWH As K2PTI.IPTWorkingHours


        ' Read outside the Try, so an exception here escapes Execute rather than producing an
        ' empty page.
        m_WH = m_Process.WorkingHours()

        Try
            Dim PT As K2Studio.PropertyTemplate = m_WH.PropertyTemplate()
            ProcessWH = x.InstantiateObjectFromTemplate(PT, "Working Hours")

        Catch ex As Exception
            ProcessWH = Nothing
        End Try

        If Not ProcessWH Is Nothing Then
            ProcessWH.Initialize(m_WH, x.pc)
            x.AddPage("Working Hours", ProcessWH)
        Else
            x.AddPage("Working Hours", Nothing)
        End If

    End Sub

    Public Sub GetDataFields()
        Dim dataFields As K2PTI.IPTDataFields

        m_data = m_Process.DataFields()


        Try
            Dim PT As K2Studio.PropertyTemplate = m_data.PropertyTemplate()
            dataFields = x.InstantiateObjectFromTemplate(PT, "Data")

        Catch ex As Exception
            dataFields = Nothing
        End Try

        If Not dataFields Is Nothing Then
            dataFields.Initialize(m_data, x.pc)
            x.AddPage("Data Fields", dataFields)
        Else
            x.AddPage("Data Fields", Nothing)
        End If

    End Sub

    Public Sub GetXMLFields()
        Dim xmlFields As K2PTI.IPTXMLFields

        m_XMLFields = m_Process.XmlFields()


        Try
            Dim PT As K2Studio.PropertyTemplate = m_XMLFields.PropertyTemplate()
            xmlFields = x.InstantiateObjectFromTemplate(PT, "XML Fields")

        Catch ex As Exception
            xmlFields = Nothing
        End Try

        If Not xmlFields Is Nothing Then
            xmlFields.Initialize(m_XMLFields, x.pc)
            x.AddPage("XML Fields", xmlFields)
        Else
            x.AddPage("XML Fields", Nothing)
        End If

    End Sub

    Public Sub GetExceptions()
        Dim procExceptions As K2PTI.IPTExceptions

        ' Also read outside the Try, as DataFields and XmlFields are above, so a failure here
        ' propagates too.
        m_exception = m_Process.Exception

        Try
            Dim PT As K2Studio.PropertyTemplate = m_exception.PropertyTemplate()
            procExceptions = x.InstantiateObjectFromTemplate(PT, "Exception")

        Catch ex As Exception
            procExceptions = Nothing
        End Try

        If Not procExceptions Is Nothing Then
            procExceptions.Initialize(m_exception, x.pc)
            x.AddPage("Exceptions", procExceptions)
        Else
            x.AddPage("Exceptions", Nothing)
        End If

    End Sub
End Class
