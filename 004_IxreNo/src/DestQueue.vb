''' <summary>
''' Shows a modal property sheet for one destination queue, with a single general page built from
''' the queue's property template. Execute sets m_DQ before GetDQGeneral reads it.
''' </summary>
Public Class DestQueue
    Dim m_DQ As K2Studio.DestinationQueue
    Dim x As New PropSheet
    Public Function Execute(ByVal K2DQ As K2Studio.DestinationQueue)
        m_DQ = K2DQ
        x.Text = K2DQ.Name & " Properties"
        x.AddRootNode("Title")
        GetDQGeneral()
        x.ShowDialog()
        x.Dispose()
        x = New PropSheet
    End Function

    Sub GetDQGeneral()
        Dim PDQ As SourceCode.K2PTI.IPTDestQueueGeneral
        Dim DQ As K2Studio.PropertyTemplate

        ' A failure while reading or instantiating the template leaves PDQ as Nothing, and the
        ' page is then added with Nothing.
        Try
            DQ = m_DQ.PropertyTemplate
            PDQ = x.InstantiateObjectFromTemplate(DQ, "DestQueue")
        Catch ex As Exception
            PDQ = Nothing
        End Try

        If Not PDQ Is Nothing Then
            PDQ.Initialize(m_DQ, x.pc)
            x.AddPage("Dest. Queue General", PDQ)
        Else
            x.AddPage("Dest. Queue General", Nothing)
        End If
    End Sub

End Class
