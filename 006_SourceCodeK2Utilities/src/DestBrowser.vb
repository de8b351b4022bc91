' A TreeView subclass declaring two events, each with a ByRef Cancel flag that handlers can set.
Option Strict Off
Option Explicit On 
Imports System.Windows.Forms
Public Class DestBrowser
    Inherits TreeView
    Public Event BeforeNewDestination(ByRef Cancel As Boolean)
    Public Event BeforeRemoveDestination(ByVal DestName As String, ByRef Cancel As Boolean)
End Class
