' Stand-in for the COM type-library reader (TypeLib Information, namespace TLI) that
' frmReferenceBrowser uses to name the interop assembly of a COM file. There is no COM here, so
' no LoadTypeLib: the file is read as bytes. A type library in the MSFT format, a .tlb of its own
' or stored whole inside a .dll/.ocx as its TYPELIB resource, starts with the "MSFT" signature;
' the library's name is read from the library's name table. A file holding none (or another
' format, such as the old SLTG one) cannot be read, and the reader fails as COM would, with a
' COMException carrying TYPE_E_CANTLOADLIBRARY; the caller shows the message and goes on with
' the file name. A library whose header names no name gives "", and the caller uses the file name.
Namespace TLI

    Public Class TLIApplicationClass

        Private Const TYPE_E_CANTLOADLIBRARY As Integer = &H80029C4A
        Private Const MSFT_MAGIC As Integer = &H5446534D     ' "MSFT"
        Private Const MSFT_VERSION As Integer = &H10002

        Public Function TypeLibInfoFromFile(ByVal FileName As String) As TypeLibInfo
            Dim abData As Byte() = File.ReadAllBytes(FileName)
            For iStart As Integer = 0 To abData.Length - &H54
                If BitConverter.ToInt32(abData, iStart) = MSFT_MAGIC AndAlso BitConverter.ToInt32(abData, iStart + 4) = MSFT_VERSION Then
                    Try
                        Return New TypeLibInfo(ReadName(abData, iStart))
                    Catch ex As Exception
                        ' A signature without a readable library behind it: look further.
                    End Try
                End If
            Next
            Throw New COMException("Error loading type library/DLL.", TYPE_E_CANTLOADLIBRARY)
        End Function

        ' The MSFT header is 21 integers; after it come an optional help DLL entry, one offset per
        ' type, then the segment directory (16 bytes a segment), whose 8th segment is the name
        ' table. A name entry is three integers (the low byte of the third is the length) and its
        ' characters. Offsets count from the start of the library.
        Private Function ReadName(ByVal abData As Byte(), ByVal iStart As Integer) As String
            Dim iNameOffset As Integer = BitConverter.ToInt32(abData, iStart + &H38)
            If iNameOffset = -1 Then Return ""
            Dim iPos As Integer = iStart + &H54 + 4 * BitConverter.ToInt32(abData, iStart + &H20)
            If (BitConverter.ToInt32(abData, iStart + &H14) And &H100) <> 0 Then iPos += 4
            Dim iEntry As Integer = iStart + BitConverter.ToInt32(abData, iPos + 7 * 16) + iNameOffset
            If iEntry < iStart OrElse iEntry + 12 > abData.Length Then Throw New ArgumentException("No name table.")
            Return System.Text.Encoding.Default.GetString(abData, iEntry + 12, abData(iEntry + 8))
        End Function

    End Class

    Public Class TypeLibInfo

        Private m_Name As String

        Friend Sub New(ByVal strName As String)
            m_Name = strName
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return m_Name
            End Get
        End Property

    End Class

End Namespace
