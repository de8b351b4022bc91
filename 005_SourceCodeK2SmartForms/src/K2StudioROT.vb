Imports System
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Web.HttpContext

#Region " Running Object Table Interaction "
Friend Class K2StudioROT
    Public Declare Function CreateBindCtx Lib "ole32.dll" (ByVal r As Integer, ByRef p As UCOMIBindCtx) As Integer

#Region " Fellow Rot Items "
    ''' <summary>
    ''' Returns the solutions of running designer instances, keyed by solution name. Errors are
    ''' swallowed: a failing entry is skipped, and a failure before the loop returns an empty
    ''' collection.
    ''' </summary>
    Public Shared Function GetRunningK2Studio() As Collection
        Dim rv As New Collection
        Dim ksapp As K2Studio.IApplication
        Try
            ' Setup a bind context
            Dim bc As UCOMIBindCtx
            CreateBindCtx(0, bc)

            ' Get the running object table (ROT)
            Dim Rot As UCOMIRunningObjectTable
            bc.GetRunningObjectTable(Rot)

            ' Get an enumeration of the monikers in the ROT
            Dim Ret(1) As UCOMIMoniker
            Dim Mk As UCOMIMoniker
            Dim enumMoniker As UCOMIEnumMoniker

            Rot.EnumRunning(enumMoniker)

            ' Walk through the enumeration and add the files to the list
            enumMoniker.Reset()

            Dim pceltFetched As Integer
            Dim Name As String

            ' Next returns 0 only while it fetched a moniker. One moniker is fetched at a
            ' time, so only Ret(0) is read.
            While enumMoniker.Next(1, Ret, pceltFetched) = 0
                Try
                    Ret(0).GetDisplayName(bc, Nothing, Name)
                    If Left(Name, 8) = "K2Studio" Then
                        Rot.GetObject(Ret(0), ksapp)

                        ' A second solution with the same name makes Add throw. The inner
                        ' Catch skips it, so the first one is kept.
                        rv.Add(ksapp.Solution, ksapp.Solution.Name)

                    End If
                Catch
                End Try
            End While

        Catch ex As Exception
        End Try

        ' Return the ROT collection
        Return rv
    End Function
#End Region

End Class
#End Region
