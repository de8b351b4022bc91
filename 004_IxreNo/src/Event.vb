''' <summary>
''' Shows a modal property sheet for an event with three pages: general, code item and exceptions.
''' These are built from the property templates of the event, of its CodeItem and of its Exception.
''' Execute sets m_Event before the three Get steps, which add their pages in call order, and
''' replaces the sheet after disposing it. The code item and exceptions steps both reassign
''' m_codeItem.
''' </summary>
Public Class [Event]
    Dim x As New PropSheet
    Dim m_Event As K2Studio.Event
    Dim m_codeItem As K2Studio.CodeItem

    Public Function Execute(ByVal Evt As K2Studio.Event)
        m_Event = Evt
        x.Text = Evt.Name & " Properties"
        x.AddRootNode("Title")
        GetGeneralEvent()
        GetCodeItem()
        GetExceptions()
        x.ShowDialog()
        x.Dispose()
        x = New PropSheet
    End Function

    Sub GetGeneralEvent()
        Dim Pevent As SourceCode.K2PTI.IPTEventGeneral
        Dim evtTemplate As K2Studio.PropertyTemplate
        Try
            evtTemplate = m_Event.PropertyTemplate
            Pevent = x.InstantiateObjectFromTemplate(evtTemplate, "General")
        Catch ex As Exception
            Pevent = Nothing
        End Try
        If Not Pevent Is Nothing Then
            Pevent.Initialize(m_Event, x.pc)
            x.AddPage("Event General", Pevent)
        Else
            x.AddPage("Event General", Nothing)
        End If
    End Sub

    Sub GetCodeItem()
        Dim Pevent As SourceCode.K2PTI.IPTEventItem
        Dim evtTemplate As K2Studio.PropertyTemplate

        ' This is read outside the Try, so an exception from CodeItem leaves Execute. A code item
        ' of Nothing instead fails in the Try below and gives a page added with Nothing.
        m_codeItem = m_Event.CodeItem

        Try
            evtTemplate = m_codeItem.PropertyTemplate
            Pevent = x.InstantiateObjectFromTemplate(evtTemplate, "Code Item")
        Catch ex As Exception
            Pevent = Nothing
        End Try
        If Not Pevent Is Nothing Then
            ' CodeItem is read again here instead of passing m_codeItem, so the object passed is
            ' whatever the property returns at this point.
            Pevent.Initialize(m_Event.CodeItem, x.pc)
            x.AddPage("Event Item", Pevent)
        Else
            x.AddPage("Event Item", Nothing)
        End If
    End Sub

    Sub GetExceptions()
        Dim Pevent As SourceCode.K2PTI.IPTExceptions
        Dim evtTemplate As K2Studio.PropertyTemplate

        ' This replaces the code item held from the previous step.
        m_codeItem = m_Event.Exception

        Try
            evtTemplate = m_codeItem.PropertyTemplate
            Pevent = x.InstantiateObjectFromTemplate(evtTemplate, "Exception")
        Catch ex As Exception
            Pevent = Nothing
        End Try
        If Not Pevent Is Nothing Then
            Pevent.Initialize(m_codeItem, x.pc)
            x.AddPage("Exceptions", Pevent)
        Else
            x.AddPage("Exceptions", Nothing)
        End If
    End Sub

End Class
