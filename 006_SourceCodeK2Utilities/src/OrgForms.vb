''' <summary>
''' Lists the mail profiles of this machine and the forms published in a profile's organizational
''' forms library, for the client event's Exchange form. Errors from the mail system are not caught
''' here; the callers report or swallow them.
''' </summary>
Public Class OrgForms

    Public Function GetProfileNames() As System.Collections.Specialized.StringCollection
        Dim slProfiles As New System.Collections.Specialized.StringCollection
        slProfiles.AddRange(MAPI.Session.GetProfileNames())
        Return slProfiles
    End Function

    ''' <summary>
    ''' Logs on to the named profile and returns the form names without the "IPM.Note." prefix.
    ''' </summary>
    Public Function GetFormNames(ByVal ProfileName As String) As System.Collections.Specialized.StringCollection
        Dim oSession As New MAPI.Session
        Dim slForms As New System.Collections.Specialized.StringCollection
        oSession.Logon(ProfileName)
        slForms.AddRange(oSession.GetOrganizationalFormNames())
        Return slForms
    End Function

End Class
