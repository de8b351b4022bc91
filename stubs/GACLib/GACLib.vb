' Stand-in for GACLib, the interop library over Fusion (the global assembly cache API) that
' PopulateAssemblies uses. There is no Fusion here: the cache is Mono's GAC folder,
' <mono lib>/gac/<name>/<version>_<culture>_<token>/<name>.dll, found beside the folder that
' holds mscorlib. Only the members the callers use are written.
' The callers name the types two ways: qualified (GACLib.IAssemblyName), which from inside a
' SourceCode.* namespace resolves to SourceCode.GACLib, and unqualified (Fusion, ASM_CACHE)
' through "Imports GACLib"; so each type sits in the namespace its callers reach it by.
Namespace GACLib

    ' Which caches to enumerate. Mono keeps only the global cache.
    Public Enum ASM_CACHE
        ALL = 2
    End Enum

    Public NotInheritable Class Fusion

        Public Const S_OK As Integer = 0
        Public Const S_FALSE As Integer = 1
        Public Const E_INSUFFICIENT_BUFFER As Integer = &H8007007A

        ' Starts an enumeration of every assembly in the cache (pName must be Nothing: no name filter).
        Public Shared Function CreateAssemblyEnum(ByRef ppEnum As SourceCode.GACLib.IAssemblyEnum, ByVal pUnkReserved As Object, ByVal pName As SourceCode.GACLib.IAssemblyName, ByVal dwFlags As ASM_CACHE, ByVal pvReserved As Integer) As Integer
            If pName IsNot Nothing Then Throw New NotSupportedException("Only the whole cache can be enumerated.")
            Dim oNames As New List(Of SourceCode.GACLib.IAssemblyName)
            Dim strGac As String = Path.Combine(Path.GetDirectoryName(Path.GetDirectoryName(GetType(Object).Assembly.Location)), "gac")
            If Directory.Exists(strGac) Then
                Dim astrNames As String() = Directory.GetDirectories(strGac)
                Array.Sort(astrNames, StringComparer.Ordinal)
                For Each strNameDir As String In astrNames
                    Dim strName As String = Path.GetFileName(strNameDir)
                    Dim astrVersions As String() = Directory.GetDirectories(strNameDir)
                    Array.Sort(astrVersions, StringComparer.Ordinal)
                    For Each strVersionDir As String In astrVersions
                        Dim oVersion As Version = Nothing
                        ' Only folders that hold the assembly file and start with a version count.
                        If File.Exists(Path.Combine(strVersionDir, strName & ".dll")) AndAlso Version.TryParse(Path.GetFileName(strVersionDir).Split("_"c)(0), oVersion) Then
                            oNames.Add(New SourceCode.GACLib.CacheAssemblyName(strName, oVersion))
                        End If
                    Next
                Next
            End If
            ppEnum = New SourceCode.GACLib.CacheAssemblyEnum(oNames)
            Return S_OK
        End Function

    End Class

End Namespace

Namespace SourceCode.GACLib

    Public Interface IApplicationContext
    End Interface

    Public Interface IAssemblyCache
    End Interface

    Public Interface IAssemblyEnum
        ' Gives the next assembly in ppName and returns S_OK, or S_FALSE when none is left.
        Function GetNextAssembly(ByRef ppAppCtx As IApplicationContext, ByRef ppName As IAssemblyName, ByVal dwFlags As Integer) As Integer
    End Interface

    Public Interface IAssemblyName
        ' Sets pccName to the characters the name needs (with its terminating null) and fills
        ' pwzName if it is given and large enough; otherwise returns E_INSUFFICIENT_BUFFER.
        Function GetName(ByRef pccName As Long, ByVal pwzName As System.Text.StringBuilder) As Integer
        ' Major/minor in the high and low 16 bits of plVersionHi, build/revision in plVersionLow.
        Function GetVersion(ByRef plVersionHi As Long, ByRef plVersionLow As Long) As Integer
    End Interface

    ' Splits the 32-bit version words that GetVersion returns.
    Public Class mOperators

        Public Function BitRShift(ByVal lValue As Long) As Long
            Return (lValue >> 16) And &HFFFFL
        End Function

        Public Function BitAnd(ByVal lValue As Long) As Long
            Return lValue And &HFFFFL
        End Function

    End Class

    Friend Class CacheAssemblyEnum
        Implements IAssemblyEnum

        Private m_Names As List(Of IAssemblyName)
        Private m_Index As Integer

        Public Sub New(ByVal oNames As List(Of IAssemblyName))
            m_Names = oNames
        End Sub

        Public Function GetNextAssembly(ByRef ppAppCtx As IApplicationContext, ByRef ppName As IAssemblyName, ByVal dwFlags As Integer) As Integer Implements IAssemblyEnum.GetNextAssembly
            ppAppCtx = Nothing
            If m_Index >= m_Names.Count Then
                ppName = Nothing
                Return Global.GACLib.Fusion.S_FALSE
            End If
            ppName = m_Names(m_Index)
            m_Index += 1
            Return Global.GACLib.Fusion.S_OK
        End Function

    End Class

    Friend Class CacheAssemblyName
        Implements IAssemblyName

        Private m_Name As String
        Private m_Version As Version

        Public Sub New(ByVal strName As String, ByVal oVersion As Version)
            m_Name = strName
            m_Version = oVersion
        End Sub

        Public Function GetName(ByRef pccName As Long, ByVal pwzName As System.Text.StringBuilder) As Integer Implements IAssemblyName.GetName
            Dim lNeeded As Long = m_Name.Length + 1
            If pwzName Is Nothing OrElse pccName < lNeeded OrElse pwzName.Capacity < m_Name.Length Then
                pccName = lNeeded
                Return Global.GACLib.Fusion.E_INSUFFICIENT_BUFFER
            End If
            pwzName.Length = 0
            pwzName.Append(m_Name)
            pccName = lNeeded
            Return Global.GACLib.Fusion.S_OK
        End Function

        Public Function GetVersion(ByRef plVersionHi As Long, ByRef plVersionLow As Long) As Integer Implements IAssemblyName.GetVersion
            plVersionHi = (CLng(m_Version.Major) << 16) Or Math.Max(m_Version.Minor, 0)
            plVersionLow = (CLng(Math.Max(m_Version.Build, 0)) << 16) Or Math.Max(m_Version.Revision, 0)
            Return Global.GACLib.Fusion.S_OK
        End Function

    End Class

End Namespace
