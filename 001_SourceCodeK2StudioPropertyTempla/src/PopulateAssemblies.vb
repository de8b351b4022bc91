' Lists the assemblies found in the Fusion assembly cache in a ListView, one row per distinct name
' with its version and file location. PopulateAssemblyList enumerates the cache, reads each
' entry's name and version from the cache interfaces, and loads the assembly to find its path. It
' keeps the three values in parallel ArrayLists, which CheckIfExist searches so that names already
' taken are skipped. The ListView is filled only after the enumeration ends, and lstAssembly must
' be set before the call.
Imports System
Imports System.Windows.Forms
Imports System.IO
Imports GACLib

Public Class PopulateAssemblies
    Public lstAssembly As ListView
    Dim oAssemblyName As New ArrayList
    Dim oAssemblyVersion As New ArrayList
    Dim oAssemblyPath As New ArrayList

    ''' <summary>
    ''' Linear, case-sensitive search over the collected names that ignores surrounding spaces on
    ''' both sides.
    ''' </summary>
    Public Function CheckIfExist(ByVal strAssemblyName As String) As Boolean
        Dim ivar As Integer
        CheckIfExist = False
        For ivar = 0 To oAssemblyName.Count - 1
            If oAssemblyName(ivar).ToString.Trim = strAssemblyName.Trim Then
                CheckIfExist = True
                Exit For
            End If
        Next
    End Function

    Public Function PopulateAssemblyList()
        Dim Converter As New GACLib.mOperators
        Dim MajorVer As Long
        Dim MinorVer As Long
        Dim VerRevision As Long
        Dim RevisionNumber As Long

        Dim _AssemblyCache As GACLib.IAssemblyCache
        Dim _AssemblyEnum As GACLib.IAssemblyEnum
        Dim _GACAssembly As GACLib.IAssemblyName
        Dim _Application As GACLib.IApplicationContext

        Dim bfrAssemblyName As System.Text.StringBuilder
        Dim lngLen As Long = 0
        Dim oFile As System.Reflection.AssemblyName
        Dim oTempFile As System.Reflection.Assembly


        Dim strTempName As String
        Dim strTempVersion As String
        Dim strTempPath As String
        Dim strTempPublicKeyToken As String
        Dim lvItem As ListViewItem

        strTempName = ""
        strTempPath = ""
        strTempVersion = ""
        strTempPublicKeyToken = ""

        Dim hr As Integer
        hr = Fusion.CreateAssemblyEnum(_AssemblyEnum, Nothing, Nothing, ASM_CACHE.ALL, 0)

        Dim ivar As Integer
        Do While _AssemblyEnum.GetNextAssembly(_Application, _GACAssembly, 0) = Fusion.S_OK

            Try

                lngLen = 0
                strTempName = ""
                strTempVersion = ""
                strTempPath = ""
                strTempPublicKeyToken = ""
                ' The first call passes no buffer so that lngLen receives the needed length; the
                ' second passes a buffer of that capacity to receive the name.
                _GACAssembly.GetName(lngLen, Nothing)
                bfrAssemblyName = New System.Text.StringBuilder(CInt(lngLen))
                _GACAssembly.GetName(lngLen, bfrAssemblyName)
                _GACAssembly.GetVersion(MajorVer, MinorVer)

                ' Only the first assembly enumerated under a given name is kept, and later ones
                ' with the same name are skipped.
                If (CheckIfExist((bfrAssemblyName.ToString)) = False) Then
                    ' Try to access the entire assembly to grab the path
                    oTempFile = System.Reflection.Assembly.LoadWithPartialName(bfrAssemblyName.ToString)

                    ' Fillout for stuff not retreived from the assembly cache.
                    strTempName = bfrAssemblyName.ToString
                    ' Four dot-separated parts, two taken from MajorVer and two from MinorVer
                    ' through the Converter helpers.
                    strTempVersion = Converter.BitRShift(MajorVer) & "." & Converter.BitAnd(MajorVer) & "." & Converter.BitRShift(MinorVer) & "." & Converter.BitAnd(MinorVer)
                    ' Actually retreives the path given by the assembly
                    strTempPath = oTempFile.Location

                    ' Add to array
                    oAssemblyName.Add(strTempName.Trim)
                    oAssemblyVersion.Add(strTempVersion.Trim)
                    oAssemblyPath.Add(strTempPath.Trim)
                End If
            Catch
            End Try
        Loop

        For ivar = 0 To oAssemblyName.Count - 1
            lvItem = lstAssembly.Items.Add(oAssemblyName.Item(ivar))
            lvItem.SubItems.Add(oAssemblyVersion.Item(ivar))
            lvItem.SubItems.Add(oAssemblyPath.Item(ivar))
        Next
        oTempFile = Nothing
        _Application = Nothing
        _AssemblyEnum = Nothing
        _AssemblyCache = Nothing
        _GACAssembly = Nothing
        bfrAssemblyName = Nothing
        Converter = Nothing

    End Function

End Class
