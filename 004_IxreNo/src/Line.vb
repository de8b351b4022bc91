' Builds and shows a modal property sheet for a K2Studio line. Execute keeps the line in m_Line,
' sets the sheet caption and root node, and then adds a general page and a line-rule page. Each
' page object is created from the relevant property template and initialised before it is added.
' After the dialog closes, the sheet is disposed and replaced, so each call starts with an empty
' sheet.
Option Strict Off
Option Explicit On 

Public Class Line

    Private m_Line As K2Studio.Line
    Private m_CodeItem As K2Studio.CodeItem
    Dim x As New PropSheet

#Region "Startup News"
    Function Execute(ByVal K2Line As K2Studio.Line)

        m_Line = K2Line

        'modify property sheet 
        x.Text = K2Line.Name & " Properties"           'property sheet Caption
        x.AddRootNode("Title")

        GetGeneralLine()
        GetLineRule()
        x.ShowDialog()
        x.Dispose()
        ' A new sheet is needed because the old one was just disposed; a later Execute call would
        ' otherwise add pages to a dead form.
        x = New PropSheet

    End Function
#End Region

#Region "Pages "
    '*****************************************
    '*** Pages for Lines general properties***
    '*****************************************

    Private Function GetGeneralLine()
        Dim filterItem As SourceCode.K2PTI.IPTLineGeneral

        ' If creating or casting the page object fails, the error is swallowed and the page is
        ' still added with Nothing, so the sheet always gets its "Line General" entry.
        Try
            Dim propertyTemplate As K2Studio.PropertyTemplate = m_Line.PropertyTemplate
            filterItem = CType(CType(x.InstantiateObjectFromTemplate(propertyTemplate, "General"), Object), SourceCode.K2PTI.IPTLineGeneral)
        Catch ex As Exception
            filterItem = Nothing
        End Try

        If Not filterItem Is Nothing Then
            ' The page must be initialised with the line and the sheet's pc as its parent before
            ' AddPage.
            filterItem.Initialize(m_Line, CType(x.pc, SourceCode.K2PTI.IPTParent))
            x.AddPage("Line General", filterItem)
        Else
            x.AddPage("Line General", Nothing)
        End If
    End Function


    '*****************************************
    '*** Page for  Line Rule for the Line ***
    '*****************************************
    Private Function GetLineRule()
        ' This page edits the line's rule code item rather than the line itself, and uses that
        ' item's own property template.
        m_CodeItem = m_Line.LineRule

        Dim propLineRule As SourceCode.K2PTI.IPTLineRules

        Try
            Dim propertyTemplate As K2Studio.PropertyTemplate = m_CodeItem.PropertyTemplate
            propLineRule = CType(CType(x.InstantiateObjectFromTemplate(propertyTemplate, "LineRule"), Object), SourceCode.K2PTI.IPTLineRules)

        Catch ex As Exception
            propLineRule = Nothing
        End Try

        If Not propLineRule Is Nothing Then
            propLineRule.Initialize(m_CodeItem, CType(x.pc, SourceCode.K2PTI.IPTParent))
            x.AddPage("Line Rule", propLineRule)
        Else
            x.AddPage("Line Rule", Nothing)
        End If

    End Function

#End Region

End Class
