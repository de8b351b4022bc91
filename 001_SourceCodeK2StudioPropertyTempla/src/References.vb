' Connects the host's reference list to a ReferencesControl, and on Save applies only the
' differences. Initialize copies the host references into a shared collection, stages their files
' and fills the control. Save does nothing unless the control's RefsChanged flag is set. When it
' is, Save drops host entries missing from the control (deleting their files), then adds control
' entries the host lacks. MustAdd and MustRemove compare names after trimming and upper-casing.
' Initialize must run first, since m_Ref is set there.
Option Explicit On 
Option Strict Off

#Region " Imports "

Imports System
Imports SourceCode.K2PTI
Imports K2Studio
Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO
Imports System.DirectoryServices
Imports SourceCode.K2Utilities
Imports SourceCode.GACLib

#End Region

Public Class References
    Implements IPTReferences

#Region "Variables"

    Public m_Ref As K2Studio.References
    Public m_control As ReferencesControl = New ReferencesControl
    Public oRefCollection As ReferencesCollection = New ReferencesCollection

#End Region

#Region "Initialize"

    Public Function Initialize(ByVal K2Ref As K2Studio.References, ByVal parent As K2PTI.IPTParent) As Boolean Implements K2PTI.IPTReferences.Initialize
        Dim i As Integer
        Dim oRef As ReferenceObject

        For i = 0 To K2Ref.Count - 1
            oRef = New ReferenceObject
            oRef.Name = K2Ref.Item(i).Name
            oRef.GAC = K2Ref.Item(i).GlobalAssemblyCache
            oRef.FullName = K2Ref.Item(i).FullName
            Me.oRefCollection.Add(oRef)
        Next

        Me.m_Ref = K2Ref

        Dim oSel As New SelectedList()
        oSel.CopyFilesToTempLib(Me.m_Ref.ReferenceFolder, Me.oRefCollection)
        oSel = Nothing

        Me.m_control.strReferenceFolder = Me.m_Ref.ReferenceFolder
        ' Shared by reference, so the control's edits are what MustRemove and the add loop in Save
        ' read.
        Me.m_control.oRefCollection = Me.oRefCollection
        Me.m_control.PopulateList()

        Return True
    End Function

#End Region

    Public Function GetControl() As System.Windows.Forms.UserControl Implements K2PTI.IPTReferences.GetControl
        Return m_control
    End Function

#Region " Validate "

    Public Function Validate() As Boolean Implements K2PTI.IPTReferences.Validate
        Return True
    End Function

#End Region

#Region " Save "

    Public Sub Save() Implements K2PTI.IPTReferences.Save
        Dim idx As Integer
        Dim oRef As K2Studio.Reference

        Dim oSel As New SelectedList()

        ' With the flag clear, no files are copied and the host list is left untouched.
        If m_control.RefsChanged Then
            oSel.CopyFilesToBin(Me.m_Ref.ReferenceFolder)
            ' Walking backwards keeps the indices still to visit valid as Remove shifts later
            ' items down.
            For idx = Me.m_Ref.Count - 1 To 0 Step -1
                If Me.MustRemove(Me.m_Ref.Item(idx).Name) Then
                    ' The name is captured before Remove, because after removal Item(idx) no
                    ' longer refers to this entry.
                    Dim strRefName As String = Me.m_Ref.Item(idx).Name
                    Me.m_Ref.Remove(idx)
                    ' A failed file deletion does not stop the save; the host entry is already
                    ' gone even if the file remains.
                    Try
                        Me.RemoveFile(Me.m_Ref.ReferenceFolder, strRefName)
                    Catch
                    End Try
                End If
            Next

            ' MustAdd checks against the host list after the removals, so names that were kept are
            ' not added a second time.
            For idx = 0 To Me.m_control.oRefCollection.Count - 1
                If Me.MustAdd(Me.m_control.oRefCollection(idx).Name) Then
                    oRef = Me.m_Ref.Add(Me.m_control.oRefCollection(idx).Name, Me.m_control.oRefCollection(idx).FullName, Me.m_control.oRefCollection(idx).GAC)
                End If
            Next

            oRef = Nothing
            oSel = Nothing

            Me.oRefCollection = Nothing
            ' Clearing the flag makes a further Save with no new edits a no-op.
            Me.m_control.RefsChanged = False
        End If
    End Sub

#End Region

#Region "Must Add"

    ''' <summary>
    ''' Returns False when any host reference has the same name ignoring case and surrounding
    ''' spaces; for example " a.dll" and "A.DLL " match.
    ''' </summary>
    Public Function MustAdd(ByVal strRefName As String) As Boolean
        Dim idx As Integer

        For idx = Me.m_Ref.Count - 1 To 0 Step -1
            If strRefName.Trim.ToUpper = Me.m_Ref.Item(idx).Name.Trim.ToUpper Then
                Return False
            End If
        Next

        Return True
    End Function

#End Region

#Region " Must Remove "

    ''' <summary>
    ''' Compares against each control entry's Name. When the control's list is empty, every
    ''' reference is reported for removal.
    ''' </summary>
    Public Function MustRemove(ByVal strRefName As String) As Boolean
        Dim idx As Integer

        For idx = Me.m_control.oRefCollection.Count - 1 To 0 Step -1
            If strRefName.Trim.ToUpper = Me.m_control.oRefCollection(idx).Name.Trim.ToUpper Then
                Return False
            End If
        Next

        Return True
    End Function

#End Region

#Region " Remove File "

    ''' <summary>
    ''' Joins folder and file with a backslash, so "Refs" and "a.dll" give "Refs\a.dll". Returns
    ''' True when the file was deleted or was not there. Returns False when deletion fails.
    ''' </summary>
    Public Function RemoveFile(ByVal strPath As String, ByVal strFile As String) As Boolean
        Dim path As String
        Dim oRef As System.IO.File

        path = strPath & "\" & strFile

        Try
            If File.Exists(path) Then
                ' Deletion errors are swallowed here without a message; only exceptions raised
                ' outside the delete reach the outer handler's message box.
                Try
                    File.Delete(path)
                    RemoveFile = True
                Catch
                    RemoveFile = False
                End Try
            Else
                RemoveFile = True
            End If
        Catch ex As System.Exception
            RemoveFile = False
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
        oRef = Nothing

    End Function

#End Region

    Public Sub Refresh(ByVal K2Ref As K2Studio.Reference) Implements K2PTI.IPTReferences.Refresh

    End Sub

End Class
