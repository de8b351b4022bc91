' Lets a user edit a K2Studio XML field collection in an XMLFieldControl grid. Initialize copies
' each field's name, schema, metadata, Hidden/Audit/OnDemand flags and XSL into grid rows.
' GetControl hands that grid to the host. Save clears the collection and rebuilds it from the grid
' rows. Initialize must run before Save, because it stores the collection that Save empties and
' refills.
Imports SourceCode.K2PTI

Public Class XMLFields
    Implements SourceCode.K2PTI.IPTXMLFields

    ''' <summary>
    ''' Collection stored by Initialize; Save later clears and repopulates it.
    ''' </summary>
    Public m_oXMLFields As K2Studio.XmlFields
    Public XML_Data As K2Studio.XmlFields
    Public m_control As New XMLFieldControl()

    ''' <summary>
    ''' Returns False only when an error escapes the per-item guard, after showing its message.
    ''' </summary>
    Public Function Initialize(ByVal oXMLFields As K2Studio.XmlFields, ByVal parent As IPTParent) As Boolean Implements SourceCode.K2PTI.IPTXMLFields.Initialize
        m_oXMLFields = oXMLFields
        Dim iDx As Integer = 1
        Dim iCount As Integer
        Dim oDataField As K2Studio.XmlField = Nothing
        Dim strMetaData As String = ""
        Dim strHidden, strShared, strAudit As String
        strHidden = "N"
        strAudit = "N"
        strShared = "N"
        Dim strName As String
        Dim strType As String
        Dim strXSL As String = ""

        Dim bError As Boolean = False
        Try
            ' The control receives the collection's parent before any rows are added.
            m_control.oDataFieldParent = oXMLFields.Parent
            iCount = m_oXMLFields.Count
            For iDx = 0 To m_oXMLFields.Count - 1
                bError = False
                oDataField = Nothing
                Try
                    ' If fetching an item throws, that field is skipped rather than aborting the
                    ' whole load.
                    oDataField = m_oXMLFields.Item(iDx)
                Catch ex As Exception
                    If oDataField Is Nothing Then
                        bError = True
                    End If
                End Try
                If bError = False Then
                    strName = oDataField.Name
                    strType = oDataField.Schema
                    strMetaData = oDataField.MetaData
                    ' Flags go to the grid as "Y" or "N" text, which Save reads back by comparing
                    ' to "Y".
                    If oDataField.Hidden Then
                        strHidden = "Y"
                    Else
                        strHidden = "N"
                    End If
                    If oDataField.Audit Then
                        strAudit = "Y"
                    Else
                        strAudit = "N"
                    End If
                    ' OnDemand is shown in the third flag column, after Hidden and Audit.
                    If oDataField.OnDemand Then
                        strShared = "Y"
                    Else
                        strShared = "N"
                    End If
                    strXSL = oDataField.Xsl
                    m_control.addToGrid(strName, strType, strMetaData, strHidden, strAudit, strShared, strXSL)
                End If

            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
            Return False
        End Try
        Return True
    End Function

    Public Function GetControl() As System.Windows.Forms.UserControl Implements SourceCode.K2PTI.IPTXMLFields.GetControl
        Return m_control
    End Function

    ''' <summary>
    ''' Every edit is accepted; no check is made before Save.
    ''' </summary>
    Public Function Validate() As Boolean Implements SourceCode.K2PTI.IPTXMLFields.Validate
        Return True
    End Function

    Public Sub Save() Implements SourceCode.K2PTI.IPTXMLFields.Save
        Dim iCount As Integer
        Dim iDx As Integer = 1
        Try
            iCount = m_oXMLFields.Count
            ' The loop bound is fixed at the starting count, and index 0 is removed each time. For
            ' example, 3 fields give 3 removals of the current first item, emptying the collection
            ' as the rest shift down.
            For iDx = 0 To m_oXMLFields.Count - 1
                Try
                    m_oXMLFields.Remove(0)
                Catch ex As Exception
                    ' A failed removal is reported, and clearing continues with the next pass.
                    MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
                End Try
            Next

            Dim item As ListViewItem
            Dim strName As String
            For Each item In Me.m_control.lstData.Items

                strName = item.Text.Trim()
                ' The new field is named from column 0. The columns that follow are schema,
                ' metadata, hidden, audit, OnDemand and XSL, in the order Initialize wrote them.
                Dim m_DataField As K2Studio.XmlField = m_oXMLFields.Add(item.SubItems.Item(0).Text)
                m_DataField.Schema = item.SubItems.Item(1).Text
                If item.SubItems.Count > 1 AndAlso Not IsNothing(item.SubItems.Item(2)) Then m_DataField.MetaData = item.SubItems.Item(2).Text
                ' Only a trimmed "Y" sets a flag; any other text clears it.
                If item.SubItems.Item(3).Text.Trim() = "Y" Then
                    m_DataField.Hidden = True
                Else
                    m_DataField.Hidden = False
                End If
                If item.SubItems.Item(4).Text.Trim() = "Y" Then
                    m_DataField.Audit = True
                Else
                    m_DataField.Audit = False
                End If
                If item.SubItems.Item(5).Text.Trim() = "Y" Then
                    m_DataField.OnDemand = True
                Else
                    m_DataField.OnDemand = False
                End If
                m_DataField.Xsl = item.SubItems.Item(6).Text

            Next

        Catch ex As Exception
            ' An error here stops rebuilding at the current row, so earlier rows stay added and
            ' later ones are lost.
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    Public Sub Refresh(ByVal K2DF As K2Studio.XmlFields)
    End Sub
End Class
