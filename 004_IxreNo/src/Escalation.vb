''' <summary>
''' Shows a modal property sheet for an escalation with three pages: general, rule and action. Each
''' page is built from the property template of the escalation itself, of its Rule code item or of
''' its Action code item. Execute stores the escalation first, and the three Get steps then add
''' their pages in call order before the sheet is shown, disposed and replaced. m_codeItem is shared
''' scratch state that the rule and action steps overwrite.
''' </summary>
Public Class Escalation
    Dim m_Esc As K2Studio.Escalation
    Dim m_codeItem As K2Studio.CodeItem
    Dim x As New PropSheet
    Public Function Execute(ByVal K2Esc As K2Studio.Escalation)
        m_Esc = K2Esc
        x.Text = K2Esc.Name & " Properties"
        x.AddRootNode("Title")
        GetEscalationGeneral()
        GetEscalationRule()
        GetEscalationAction()
        x.ShowDialog()
        x.Dispose()
        x = New PropSheet
    End Function

    Sub GetEscalationGeneral()
        Dim Pevent As SourceCode.K2PTI.IPTEscalation
        Dim evtTemplate As K2Studio.PropertyTemplate
        Try
            evtTemplate = m_Esc.PropertyTemplate
            Pevent = x.InstantiateObjectFromTemplate(evtTemplate, "Escalations")
        Catch ex As Exception
            Pevent = Nothing
        End Try
        If Not Pevent Is Nothing Then
            Pevent.Initialize(m_Esc, x.pc)
            x.AddPage("Escalation General", Pevent)
        Else
            x.AddPage("Escalation General", Nothing)
        End If
    End Sub

    Sub GetEscalationRule()
        Dim Pevent As SourceCode.K2PTI.IPTEscalationRule
        Dim evtTemplate As K2Studio.PropertyTemplate

        ' This is read outside the Try, so an exception from Rule is not caught here and leaves
        ' Execute.
        m_codeItem = m_Esc.Rule

        Try
            evtTemplate = m_codeItem.PropertyTemplate
            Pevent = x.InstantiateObjectFromTemplate(evtTemplate, "Escalation Rule")
        Catch ex As Exception
            Pevent = Nothing
        End Try
        If Not Pevent Is Nothing Then
            Pevent.Initialize(m_codeItem, x.pc)
            x.AddPage("Escalation Rule", Pevent)
        Else
            x.AddPage("Escalation Rule", Nothing)
        End If
    End Sub

    Sub GetEscalationAction()
        Dim Pevent As SourceCode.K2PTI.IPTEscalationAction
        Dim evtTemplate As K2Studio.PropertyTemplate

        Try
            m_codeItem = m_Esc.Action
        Catch
        End Try


        ' A failure here, including a code item of Nothing, gives a page added with Nothing
        ' instead of an error.
        Try
            evtTemplate = m_codeItem.PropertyTemplate
            Pevent = x.InstantiateObjectFromTemplate(evtTemplate, "Escalation Action")
        Catch ex As Exception
            Pevent = Nothing
        End Try
        If Not Pevent Is Nothing Then
            Pevent.Initialize(m_codeItem, x.pc)
            x.AddPage("Escalation Action", Pevent)
        Else
            x.AddPage("Escalation Action", Nothing)
        End If
    End Sub

End Class
