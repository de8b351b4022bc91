' Keeps a list of names in step with an ImageList, so a name's position is the index of its image.
' Tree nodes use that index as their icon. ImageList must be assigned before Add is called.
Namespace DataSourceObjects

Public Class CImageListNames
    Inherits System.Collections.CollectionBase

    Public ImageList As System.Windows.Forms.ImageList

    ''' <summary>
    ''' If the name is already present, returns its index and does not add the image. The indexes
    ''' match only as long as images enter the ImageList through this class.
    ''' </summary>
    Public Function Add(ByVal Name As String, ByVal Image As System.Drawing.Image) As Integer
        Dim liIndex As Integer

        liIndex = MyBase.List.IndexOf(Name)
        If liIndex >= 0 Then
            Return liIndex
        End If

        ImageList.Images.Add(Image)
        Return MyBase.List.Add(Name)
    End Function

    Public Function Add(ByVal Name As String, ByVal Icon As System.Drawing.Icon) As Integer
        Dim liIndex As Integer

        liIndex = MyBase.List.IndexOf(Name)
        If liIndex >= 0 Then
            Return liIndex
        End If

        ImageList.Images.Add(Icon)
        Return MyBase.List.Add(Name)
    End Function

    ''' <summary>
    ''' Returns -1 for a name that was never added.
    ''' </summary>
    Public Function IndexOf(ByVal Name As String) As Integer
        Return MyBase.List.IndexOf(Name)
    End Function

    Public Sub New()

    End Sub

    Public Sub New(ByVal ImageList As System.Windows.Forms.ImageList)
        Me.ImageList = ImageList
    End Sub

End Class

End Namespace
