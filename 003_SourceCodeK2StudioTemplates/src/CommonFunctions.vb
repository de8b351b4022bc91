Imports System.Text

Friend Class CommonFunctions

    'This function outputs a tabbed and carriage return terminated string for use in code
    Friend Function WriteLine(ByVal strCode As String, ByVal iTab As Integer, ByVal iLines As Integer) As String
        Dim oString As New StringBuilder

        'Add TAB markers for easy code reading
        'Chr(9) is a tab
        oString.Append(Chr(9), iTab) 'Vbtab

        'Add code line
        oString.Append(strCode)

        'Add iLines number of carriage returns for easy code reading
        oString.Append(Chr(13), iLines) 'vbCr
        Return oString.ToString
    End Function


End Class
