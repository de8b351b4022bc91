' Stand-in for Windows' directory name-translation COM object (NameTranslate), which 006
' DSHelper.GetNetBiosName makes with CreateObject: there is no COM here, and CreateObject finds
' this class by its name. It has only the members that caller uses: Init, Set with a domain's
' distinguished name (type 1) and Get of its NetBIOS name (type 3), returned as "NAME\". The
' name is read where Active Directory keeps it, in the domain's cross-reference under
' CN=Partitions,CN=Configuration, from the directory that the application setting "ADPath"
' names. A domain the directory does not hold makes Get throw.
Public Class NameTranslate

    Private m_Name As String

    ' The real object connects to the directory here; the stand-in reads it in Get.
    Public Sub Init(ByVal lnSetType As Integer, ByVal bstrADsPath As String)
    End Sub

    Public Sub [Set](ByVal lnSetType As Integer, ByVal bstrADsPath As String)
        m_Name = bstrADsPath
    End Sub

    Public Function [Get](ByVal lnFormatType As Integer) As String
        Dim oPartitions As New DirectoryEntry(ConfigurationManager.AppSettings("ADPath") & "CN=Partitions,CN=Configuration," & m_Name)
        For Each oCrossRef As DirectoryEntry In oPartitions.Children
            If String.Equals(CStr(oCrossRef.Properties("nCName").Value), m_Name, StringComparison.OrdinalIgnoreCase) Then
                Return oCrossRef.Properties("nETBIOSName").Value & "\"
            End If
        Next
        Throw New ArgumentException("The name """ & m_Name & """ could not be found in the directory.")
    End Function

End Class
