' Stand-in for the mail system's client interface (MAPI, with an Exchange server behind it): the
' mail profiles of this machine and, after logging on to one, the forms of its organizational
' forms library. There is no MAPI or Exchange here: profiles and forms are kept in an XML file,
'   <Profiles><Profile Name="..."><Form Name="..."/>...</Profile>...</Profiles>
' named by the application setting "MAPIProfiles", else MAPIProfiles.xml beside this assembly.
' Without the file the machine has no profiles.
Namespace MAPI

    Public Class Session

        Private m_Profile As XmlElement

        ' The names of the mail profiles, in the file's order.
        Public Shared Function GetProfileNames() As String()
            Dim oNames As New List(Of String)
            For Each oProfile As XmlElement In LoadProfiles()
                oNames.Add(oProfile.GetAttribute("Name"))
            Next
            Return oNames.ToArray()
        End Function

        Public Sub Logon(ByVal ProfileName As String)
            For Each oProfile As XmlElement In LoadProfiles()
                If String.Compare(oProfile.GetAttribute("Name"), ProfileName, True) = 0 Then
                    m_Profile = oProfile
                    Return
                End If
            Next
            Throw New ArgumentException("The mail profile '" & ProfileName & "' does not exist.")
        End Sub

        ' The names of the forms in the organizational forms library of the profile logged on to.
        Public Function GetOrganizationalFormNames() As String()
            If m_Profile Is Nothing Then Throw New InvalidOperationException("Not logged on to a mail profile.")
            Dim oNames As New List(Of String)
            For Each oForm As XmlElement In m_Profile.SelectNodes("Form")
                oNames.Add(oForm.GetAttribute("Name"))
            Next
            Return oNames.ToArray()
        End Function

        Private Shared Function LoadProfiles() As XmlNodeList
            Dim strFile As String = System.Configuration.ConfigurationManager.AppSettings("MAPIProfiles")
            If String.IsNullOrEmpty(strFile) Then strFile = Path.Combine(Path.GetDirectoryName(GetType(Session).Assembly.Location), "MAPIProfiles.xml")
            Dim oDoc As New XmlDocument
            If File.Exists(strFile) Then oDoc.Load(strFile) Else oDoc.LoadXml("<Profiles/>")
            Return oDoc.SelectNodes("/Profiles/Profile")
        End Function

    End Class

End Namespace
