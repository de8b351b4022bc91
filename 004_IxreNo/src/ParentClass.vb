''' <summary>
''' Passes the IPTParent Save and Close calls straight on to the PropSheet in m_PS.
''' </summary>
Public Class ParentClass
    Implements SourceCode.K2PTI.IPTParent

    Public m_PS As PropSheet

    Sub Save() Implements SourceCode.K2PTI.IPTParent.Save
        m_PS.Save()
    End Sub

    Sub Close() Implements SourceCode.K2PTI.IPTParent.Close
        m_PS.Close()
    End Sub

End Class
