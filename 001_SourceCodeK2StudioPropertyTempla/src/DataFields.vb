' Copies a collection of K2Studio data fields into an editable grid control and writes the grid
' back into the collection. Initialize reads each field's name, type, value, metadata and three
' flags into the grid as text, with Y/N for the flags. GetControl hands out that grid, and Save
' rebuilds the collection from its rows. The grid in m_control is the state all three share, so
' Save writes back whatever Initialize loaded plus any edits made in between. Save removes the
' existing fields before adding rows, so during a save the grid holds the only copy of the data.
Imports System.Windows.Forms
Imports SourceCode.K2StudioPropertyTemplates.BelvoVan
Imports SourceCode.K2Utilities.GeneralMod

Public Class DataFields
    Implements SourceCode.K2PTI.IPTDataFields
    ''' <summary>
    ''' Set by Initialize and rewritten by Save. If Initialize has not run, this is Nothing and
    ''' Save's outer handler reports the resulting error.
    ''' </summary>
    Public m_data As K2Studio.DataFields
    ''' <summary>
    ''' Created with the object and never replaced, so GetControl and Save work on the same grid
    ''' Initialize filled.
    ''' </summary>
    Public m_control As New DataFieldControl()

    ''' <summary>
    ''' Adds one grid row per readable field, in collection order, and returns True unless an
    ''' exception escapes the row loop.
    ''' </summary>
    Public Function Initialize(ByVal data As K2Studio.DataFields, ByVal parent As K2PTI.IPTParent) As Boolean Implements SourceCode.K2PTI.IPTDataFields.Initialize
        m_data = data

        Dim i As Integer = 1
        Dim sKey As String
        Dim iItems As Integer
        Dim QRule As Boolean = False
        Dim oDataField As K2Studio.DataField
        Dim sName As String
        Dim sType As String
        Dim sValue As String
        Dim sMetaData As String
        Dim sHidden As String = "N"
        Dim sAudit As String = "N"
        Dim sOnDemand As String = "N"

        Try
            ' The grid receives the collection's parent before any rows are added.
            Me.m_control.oDataFieldParent = CType(m_data, K2Studio.IDataFields).Parent
            iItems = CType(m_data, K2Studio.IDataFields).Count
            For i = 0 To (CType(m_data, K2Studio.IDataFields).Count - 1)
                QRule = False
                oDataField = Nothing
                ' QRule is reset for each row and set when fetching the item throws; such a row is
                ' skipped.
                Try
                    oDataField = CType(m_data, K2Studio.IDataFields).Item(i)
                Catch ex As Exception
                    If oDataField Is Nothing Then
                        QRule = True
                    End If
                End Try
                If QRule = False Then
                    sName = CType(oDataField, K2Studio.IDataField).Name
                    ' This holds the enum's numeric text. The mapping below replaces it with a
                    ' name for the eight listed types, so any other type value reaches the grid as
                    ' its number.
                    sType = CStr(CType(oDataField, K2Studio.IDataField).Type)
                    Select Case CType(oDataField, K2Studio.IDataField).Type
                        Case Is = K2Studio.EnumDataType.dtDate
                            ' Only month, day and year are compared, without zero padding. A value
                            ' on 12/30/1899 at any time of day therefore matches and is shown as
                            ' an empty cell.
                            Select Case CStr("#" & _
                            CType(CType(oDataField, K2Studio.IDataField).Value, Date).Month & _
                            "/" & _
                            CType(CType(oDataField, K2Studio.IDataField).Value, Date).Day & _
                            "/" & _
                            CType(CType(oDataField, K2Studio.IDataField).Value, Date).Year & _
                            "#")
                                Case Is = "#12/30/1899#"
                                    sValue = ""
                                Case Else
                                    sValue = CStr(CType(oDataField, K2Studio.IDataField).Value)
                            End Select
                        ' Binary contents are never put in the grid, and Save does not write a
                        ' value back for binary rows.
                        Case Is = K2Studio.EnumDataType.dtBinary
                            sValue = ""
                        Case Else
                            sValue = CStr(CType(oDataField, K2Studio.IDataField).Value)
                    End Select
                    sMetaData = CType(oDataField, K2Studio.IDataField).MetaData


                    Select Case CType(oDataField, K2Studio.IDataField).Type
                        Case Is = K2Studio.EnumDataType.dtBoolean
                            sType = "Boolean"
                        Case Is = K2Studio.EnumDataType.dtDate
                            sType = "Date"
                        Case Is = K2Studio.EnumDataType.dtDecimal
                            sType = "Decimal"
                        Case Is = K2Studio.EnumDataType.dtDouble
                            sType = "Double"
                        Case Is = K2Studio.EnumDataType.dtInteger
                            sType = "Integer"

                        Case Is = K2Studio.EnumDataType.dtLong
                            sType = "Long"

                        Case Is = K2Studio.EnumDataType.dtString
                            sType = "String"
                        Case Is = K2Studio.EnumDataType.dtBinary
                            sType = "Binary"

                    End Select
                    ' The flags are written as Y or N. Save reads them back by comparing the
                    ' trimmed text with Y.
                    If CType(oDataField, K2Studio.IDataField).Hidden = True Then
                        sHidden = "Y"
                    Else
                        sHidden = "N"
                    End If
                    If CType(oDataField, K2Studio.IDataField).Audit = True Then
                        sAudit = "Y"
                    Else
                        sAudit = "N"
                    End If
                    If CType(oDataField, K2Studio.IDataField).OnDemand = True Then
                        sOnDemand = "Y"
                    Else
                        sOnDemand = "N"
                    End If
                    ' Save reads these values back from sub-items 0 to 6 in this same order: name,
                    ' type, value, metadata, hidden, audit, on-demand.
                    m_control.addToGrid(sName, sType, sValue, sMetaData, sHidden, sAudit, sOnDemand)
                End If

            Next
        Catch ex As Exception
            ' Any failure here stops loading the remaining rows, and the page reports failure.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
            Return False
        End Try

        Return True
    End Function

    Public Function GetControl() As System.Windows.Forms.UserControl Implements SourceCode.K2PTI.IPTDataFields.GetControl
        Return m_control
    End Function

    ''' <summary>
    ''' Accepts any grid contents. Text that does not parse for its type surfaces only as a
    ''' conversion error inside Save.
    ''' </summary>
    Public Function Validate() As Boolean Implements SourceCode.K2PTI.IPTDataFields.Validate
        Return True
    End Function

    Public Sub Save() Implements SourceCode.K2PTI.IPTDataFields.Save
        Dim iItems As Integer
        Dim i As Integer = 1
        Dim item As System.Windows.Forms.ListViewItem
        Dim sName As String
        Dim oDataField As K2Studio.DataField
        Dim sDate As Date = CDate(Nothing)
        Try
            iItems = CType(m_data, K2Studio.IDataFields).Count
            ' Removing index 0 once per original item empties the collection. A failed removal
            ' shows its message and the loop continues, so that field may remain alongside the
            ' re-added ones.
            For i = 0 To (CType(m_data, K2Studio.IDataFields).Count - 1)
                Try
                    CType(m_data, K2Studio.IDataFields).Remove(0)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
                End Try
            Next
            ' Rows are added in grid order. Only the name is trimmed; the type, value and metadata
            ' text are used as shown.
            For Each item In m_control.lstData.Items
                sName = item.Text
                oDataField = CType(m_data, K2Studio.IDataFields).Add(item.SubItems(0).Text.Trim)
                If Not (oDataField Is Nothing) Then
                    ' i is reused to hold the code returned for the type column's text, which is
                    ' then cast to the enumeration.
                    i = CInt(SourceCode.K2Utilities.GeneralMod.GetK2DataType(item.SubItems(1).Text))
                    CType(oDataField, K2Studio.IDataField).Type = CType(i, K2Studio.EnumDataType)
                    Select Case CType(oDataField, K2Studio.IDataField).Type
                        Case Is = K2Studio.EnumDataType.dtDate
                            ' An empty date cell leaves Value unassigned, so a date that
                            ' Initialize blanked is not given a value on the way back.
                            If item.SubItems(2).Text.Length = 0 Then
                            Else
                                CType(oDataField, K2Studio.IDataField).Value = CStr(item.SubItems(2).Text)
                            End If
                        Case Is = K2Studio.EnumDataType.dtBoolean
                            ' These conversions throw on text that does not parse, for example an
                            ' empty Integer cell or a Boolean cell reading "Y". The outer handler
                            ' then shows the message, the remaining rows are not added, and the
                            ' fields already removed stay removed.
                            CType(oDataField, K2Studio.IDataField).Value = CBool(item.SubItems(2).Text)
                        Case Is = K2Studio.EnumDataType.dtDecimal
                            CType(oDataField, K2Studio.IDataField).Value = CDec(item.SubItems(2).Text)
                        Case Is = K2Studio.EnumDataType.dtDouble
                            CType(oDataField, K2Studio.IDataField).Value = CDbl(item.SubItems(2).Text)
                        Case Is = K2Studio.EnumDataType.dtInteger
                            CType(oDataField, K2Studio.IDataField).Value = CInt(item.SubItems(2).Text)
                        Case Is = K2Studio.EnumDataType.dtLong
                            CType(oDataField, K2Studio.IDataField).Value = CLng(item.SubItems(2).Text)
                        Case Is = K2Studio.EnumDataType.dtString
                            CType(oDataField, K2Studio.IDataField).Value = CStr(item.SubItems(2).Text)
                        ' Binary rows get no value, since Initialize never loaded one.
                        Case Is = K2Studio.EnumDataType.dtBinary
                        Case Else
                            CType(oDataField, K2Studio.IDataField).Value = CStr(item.SubItems(2).Text)
                    End Select
                    CType(oDataField, K2Studio.IDataField).MetaData = item.SubItems(3).Text
                    ' Any text other than Y after trimming, including an empty cell, clears the
                    ' flag.
                    If item.SubItems(4).Text.Trim = "Y" Then
                        CType(oDataField, K2Studio.IDataField).Hidden = True
                    Else
                        CType(oDataField, K2Studio.IDataField).Hidden = False
                    End If
                    If item.SubItems(5).Text.Trim = "Y" Then
                        CType(oDataField, K2Studio.IDataField).Audit = True
                    Else
                        CType(oDataField, K2Studio.IDataField).Audit = False
                    End If
                    If item.SubItems(6).Text.Trim = "Y" Then
                        CType(oDataField, K2Studio.IDataField).OnDemand = True
                    Else
                        CType(oDataField, K2Studio.IDataField).OnDemand = False
                    End If

                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub
    ''' <summary>
    ''' Leaves both the grid and the collection unchanged.
    ''' </summary>
    Public Sub Refresh(ByVal K2DF As K2Studio.DataFields)
    End Sub
End Class
