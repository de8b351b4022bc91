' Wraps a project's export servers as ExportServer copies in a Hashtable keyed by trimmed server
' name, for the string sheet form to edit.
Option Strict On
Option Explicit On

Public Class ExportServers

    Private mExportServers As New System.Collections.Hashtable

    Public Sub New(ByVal lExportServers As K2Studio.ExportServers)
        Dim x As Integer
        For x = 0 To lExportServers.Count - 1
            ' A duplicate trimmed name makes Add throw. The stored ExportServer keeps the
            ' untrimmed name, which Save later uses to find the project's server.
            mExportServers.Add(CType(lExportServers.Item(x), K2Studio.ExportServer).Name.Trim, New ExportServer(CType(lExportServers.Item(x), K2Studio.ExportServer).Name, CType(lExportServers.Item(x), K2Studio.ExportServer).StringTable))
        Next
    End Sub

    Public Property ExportServers() As System.Collections.Hashtable
        Get
            Return mExportServers
        End Get
        Set(ByVal Value As System.Collections.Hashtable)
            mExportServers = Value
        End Set
    End Property
End Class
