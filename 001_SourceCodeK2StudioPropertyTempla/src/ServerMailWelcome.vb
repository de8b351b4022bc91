''' <summary>
''' Empty user control used as the first page of the mail wizard.
''' </summary>
Public Class ServerMailWelcome
    Inherits System.Windows.Forms.UserControl

End Class
