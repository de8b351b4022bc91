' Maps an IconName value to an icon loaded from a resource embedded in this type's assembly.
Option Explicit On 
Option Strict On

Public Class GetImage
   Public Enum IconName
      ClientEventCode
   End Enum
   Public Function GetIcon(ByVal iImageName As IconName) As System.Drawing.Icon
      Select Case iImageName
         Case IconName.ClientEventCode
            Return New System.Drawing.Icon(Me.GetType, "client_vb_code.ico")
      End Select
   End Function

End Class
