' Connects the host's reference list to an editing control where references are entered by name
' alone. Initialize copies each host reference into a ReferencesCollection and stages the files
' through SelectedList. It then gives the folder and that same collection to
' ReferencesManualControl and fills its list. Save calls CopyFilesToBin and rebuilds the host list
' from whatever the control's collection then holds. Initialize must run before Save, because Save
' reads m_Ref and the control's collection.
Option Explicit On 
Option Strict Off

#Region " Imports "

Imports System
Imports SourceCode.K2PTI
Imports K2Studio
Imports System.Windows.Forms
Imports System.Drawing
Imports System.DirectoryServices
Imports SourceCode.K2Utilities
Imports SourceCode.GACLib

#End Region

Public Class ReferencesManual
    Implements IPTReferences

#Region "Variables"

    ''' <summary>
    ''' Host reference list captured in Initialize; Save empties and refills this same object.
    ''' </summary>
    Public m_Ref As K2Studio.References
    Public m_control As ReferencesManualControl = New ReferencesManualControl
    Public oRefCollection As ReferencesCollection = New ReferencesCollection

#End Region

#Region "Initialize"

    ''' <summary>
    ''' Name, FullName and GAC are copied here. Save passes FullName for every
    ''' entry.
    ''' </summary>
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
        ' The control receives the same collection object, not a copy, so adds and removals made
        ' in the control are what Save later reads.
        Me.m_control.oRefCollection = Me.oRefCollection
        Me.m_control.PopulateList()

        Return True
    End Function

#End Region

    Public Function GetControl() As System.Windows.Forms.UserControl Implements K2PTI.IPTReferences.GetControl
        Return Me.m_control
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
        oSel.CopyFilesToBin(Me.m_Ref.ReferenceFolder)
        ' Removing from the highest index down keeps the unvisited indices valid; with Count 3 it
        ' removes 2, then 1, then 0.
        For idx = Me.m_Ref.Count - 1 To 0 Step -1
            Me.m_Ref.Remove(idx)
        Next
        ' The host list is rebuilt in the control's order with each entry's Name, FullName and
        ' GAC; entries typed in by hand carry only a Name.
        For idx = 0 To Me.m_control.oRefCollection.Count - 1
            oRef = Me.m_Ref.Add(Me.m_control.oRefCollection(idx).Name, Me.m_control.oRefCollection(idx).FullName, Me.m_control.oRefCollection(idx).GAC)
        Next
        oRef = Nothing
        oSel = Nothing

        Me.oRefCollection = Nothing
    End Sub

#End Region

    Public Sub Refresh(ByVal K2Ref As K2Studio.Reference) Implements K2PTI.IPTReferences.Refresh

    End Sub

End Class
