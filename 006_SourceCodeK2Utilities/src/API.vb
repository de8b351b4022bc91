Option Explicit On 

Namespace API

    ' Lets the user pick a folder. The shell's folder browser is not here, so the framework's
    ' folder dialog takes its place.
    Public Class BrowseForFolder

        ' Returns the folder picked, starting at strStartPath, or Nothing when the user cancels.
        Public Function BrowseForFolder(ByVal hWndOwner As Integer, ByVal strStartPath As String) As String
            Dim oDialog As New FolderBrowserDialog
            oDialog.SelectedPath = strStartPath
            If oDialog.ShowDialog() = DialogResult.OK Then
                BrowseForFolder = oDialog.SelectedPath
            End If
            oDialog.Dispose()
        End Function

    End Class

End Namespace
