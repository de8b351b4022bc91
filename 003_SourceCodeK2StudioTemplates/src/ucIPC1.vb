Option Strict On
Option Explicit On

Imports SourceCode.K2Utilities.TemplateController

''' <summary>
''' Welcome page of the wizard. It holds only two labels and takes no input.
''' </summary>
Public Class ucIPC1
    Inherits System.Windows.Forms.UserControl
    Implements ITemplateItem

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub


#End Region

    ''' <summary>
    ''' Always passes, because the page has nothing to check.
    ''' </summary>
    Public Function IsValid(ByRef ErrorMessage As String) As Boolean Implements ITemplateItem.IsValid
        Return True
    End Function

    Private m_SkipME As Boolean

    Public Property SkipMe() As Boolean Implements ITemplateItem.SkipMe

        Get
            Return m_SkipME
        End Get

        Set(ByVal Value As Boolean)

            m_SkipME = Value

        End Set

    End Property
End Class
