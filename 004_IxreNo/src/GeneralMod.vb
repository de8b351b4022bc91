Option Strict Off
Option Explicit On 

''' <summary>
''' Caption text for K2.net Studio window headers, kept in one place.
''' </summary>
Module GeneralMod

    '*************************************************
    '*** Global Const for K2.netStudio Window header***
    '*************************************************
    Public Const K2STUDIOHEADING As String = "K2.net Studio"
End Module
