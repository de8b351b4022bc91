' Generates VB and C# source text that reads or writes process and activity data fields, XML
' fields and the folio, starting from a field's display string. GetFieldType is the central
' parser: it optionally resolves a bracketed "[{...}]" reference through GetFieldLabelK2String,
' using the process given to the constructor. It then classifies the text by substring and splits
' XML references into field name, XPath, end node, namespace prefix and attribute. The Set and
' GetSet methods branch on that result to emit one statement. The Combined methods instead hand
' the display to GetK2Str/GetK2StrCSharp and the GenerateXMLCode helpers, then join the returned
' code lines with indentation.
Imports SourceCode.K2Utilities.GeneralMod

Namespace TemplateFunctions
Public Class FieldHelper
    ''' <summary>
    ''' A single double-quote character; field names are read from between the first and last
    ''' occurrence of it in the display text.
    ''' </summary>
    Const Q = """"
    ''' <summary>
    ''' Stays Nothing when the parameterless constructor is used. GetFieldType then skips label
    ''' resolution, and the Combined methods pass Nothing on to their helpers.
    ''' </summary>
    Dim m_K2Process As K2Studio.Process

    Public Sub New()
    End Sub
    Public Sub New(ByVal K2Process As K2Studio.Process)
        m_K2Process = K2Process
    End Sub
   
    ''' <summary>
    ''' Searches case-insensitively in a fixed order and returns the first match, so a display
    ''' containing several prefixes gets the earliest-checked type. Text with no known prefix is
    ''' Other.
    ''' </summary>
    Private Function GetK2FieldType(ByVal Display As String) As K2FieldType
        Dim nLoc As Integer
        nLoc = Display.ToLower.IndexOf("K2.ProcessInstance.DataFields".ToLower)
        If nLoc <> -1 Then
            Return K2FieldType.ProcData
        End If

        nLoc = Display.ToLower.IndexOf("K2.ProcessInstance.XmlFields".ToLower)
        If nLoc <> -1 Then
            Return K2FieldType.ProcXml
        End If

        nLoc = Display.ToLower.IndexOf("K2.ActivityInstanceDestination.DataFields".ToLower)
        If nLoc <> -1 Then
            Return K2FieldType.ActData
        End If

        nLoc = Display.ToLower.IndexOf("K2.ActivityInstanceDestination.XmlFields".ToLower)
        If nLoc <> -1 Then
            Return K2FieldType.ActXml
        End If


        nLoc = Display.ToLower.IndexOf("K2.StringTable".ToLower)
        If nLoc <> -1 Then
            Return K2FieldType.StringTable
        End If

        nLoc = Display.ToLower.IndexOf("K2.ProcessInstance.Folio".ToLower)
        If nLoc <> -1 Then
            Return K2FieldType.Folio
        End If
        Return K2FieldType.Other
    End Function

    ''' <summary>
    ''' Parsed form of a field reference. XPath, endNodeName, endNodeNameSpace and Attribute carry
    ''' content only for XML fields that have a path after the field name.
    ''' </summary>
    Public Structure DataType
        Public FieldName As String
        Public FieldType As K2FieldType
        Public XPath As String
        Public endNodeName As String
        Public endNodeNameSpace As String
        Public Attribute As String
    End Structure

    Public Enum K2FieldType
        Other
        ProcData
        ProcXml
        ActData
        ActXml
        Folio
        StringTable
    End Enum


    ''' <summary>
    ''' Chooses whether the GetSetXmlFieldCode methods emit a read into a variable or a write from
    ''' it.
    ''' </summary>
    Public Enum Operation
        [Get]
        [Set]
    End Enum

    Public Function GetFieldType(ByVal FieldDisplay As String) As DataType
        Dim aType As New DataType
        Dim sTmp As String

        ' Label resolution happens only when a process is available and the text is bracketed. The
        ' brackets are stripped first so the helper receives the bare key.
        If Not m_K2Process Is Nothing AndAlso FieldDisplay.IndexOf("[{") >= 0 Then
            FieldDisplay = FieldDisplay.Replace("[{", "")
            FieldDisplay = FieldDisplay.Replace("}]", "")
            FieldDisplay = GetFieldLabelK2String(m_K2Process, FieldDisplay, False)
        End If

        ' Stripping again lets bracketed text that was not resolved (no process) still be parsed
        ' as plain display text.
        FieldDisplay = FieldDisplay.Replace("[{", "")
        FieldDisplay = FieldDisplay.Replace("}]", "")
        ' Any exception here, such as Substring receiving a negative length when the display lacks
        ' two quotes, falls through to the Catch and yields Other with an empty name.
        Try
            aType.FieldType = GetK2FieldType(FieldDisplay)

            If aType.FieldType = K2FieldType.ActXml Or aType.FieldType = K2FieldType.ProcXml Then
                ' sTmp is the text between the outer quotes, and the field name is everything
                ' before the first slash.
                sTmp = FieldDisplay.Substring(FieldDisplay.IndexOf(Q) + 1, FieldDisplay.LastIndexOf(Q) - FieldDisplay.IndexOf(Q) - 1)

                aType.FieldName = sTmp.Split("/")(0)

                ' The test is > 0, so a path starting with "/" takes the no-path branch, and the
                ' field name then comes out empty.
                If sTmp.IndexOf("/") > 0 Then

                    aType.FieldName = sTmp.Split("/")(0)

                    ' A trailing "@name" segment is an attribute. It is cut from sTmp so that
                    ' XPath and the end node refer to the owning element.
                    If sTmp.Substring(sTmp.LastIndexOf("/") + 1).StartsWith("@") Then
                        aType.Attribute = sTmp.Substring(sTmp.LastIndexOf("/") + 2)
                        sTmp = sTmp.Substring(0, sTmp.LastIndexOf("/"))
                    Else
                        aType.Attribute = ""
                    End If

                    ' XPath is everything after the field name, and the end node is the last
                    ' segment. Its namespace prefix is whatever precedes a colon, if the colon is
                    ' not at position 0.
                    aType.XPath = sTmp.Substring(sTmp.IndexOf("/") + 1)
                    aType.endNodeName = sTmp.Substring(sTmp.LastIndexOf("/") + 1)
                    If aType.endNodeName.IndexOf(":") > 0 Then
                        aType.endNodeNameSpace = aType.endNodeName.Substring(0, aType.endNodeName.IndexOf(":"))
                    Else
                        aType.endNodeNameSpace = ""
                    End If
                Else
                    aType.FieldName = sTmp.Split("/")(0)
                    aType.XPath = ""
                    aType.endNodeName = ""
                    aType.endNodeNameSpace = ""
                    aType.Attribute = ""

                End If
            ElseIf aType.FieldType = K2FieldType.Folio Then
                ' obviously no name
                aType.FieldName = ""
                aType.XPath = ""
                aType.endNodeName = ""
                aType.endNodeNameSpace = ""
                aType.Attribute = ""
            Else
                ' Data fields, string-table entries and Other displays use the whole quoted text
                ' as the name, without any path splitting.
                sTmp = FieldDisplay.Substring(FieldDisplay.IndexOf(Q) + 1, FieldDisplay.LastIndexOf(Q) - FieldDisplay.IndexOf(Q) - 1)
                aType.FieldName = sTmp
                aType.XPath = ""
                aType.endNodeName = ""
                aType.endNodeNameSpace = ""
                aType.Attribute = ""

            End If
        Catch ex As Exception
            ' Fallback result for unparseable input; callers treat Other as "not a field".
            aType.FieldType = K2FieldType.Other
            aType.FieldName = ""
            aType.XPath = ""
            aType.endNodeNameSpace = ""
            aType.Attribute = ""
        End Try
        Return aType
    End Function

    ''' <summary>
    ''' Converts the display with GetK2Str using the stored process, then asks GenerateXMLCodeVB for
    ''' code lines that assign to TargetField, starting at StartTab indentation. Each returned
    ''' CodeLine is formatted by CodeLineItem at its own tab depth.
    ''' </summary>
    Public Function GetCombinedFieldCodeVB(ByVal FieldDisplay As String, ByVal TargetField As String, ByVal StartTab As Integer) As String
        Dim CodeList As New Collection
        Dim sb As New System.Text.StringBuilder

        Dim cline As New CodeLine
        Dim i As Integer

        ' The Collection created in the declaration is replaced by the helper's result.
        CodeList = GenerateXMLCodeVB(GetK2Str(FieldDisplay, m_K2Process), TargetField & " = ", StartTab)

        ' Collection indexes start at 1, hence the loop bounds.
        For i = 1 To CodeList.Count
            cline = CodeList(i)
            sb.Append(CodeLineItem(cline.Code, CInt(cline.Tabs)))
        Next
        Return sb.ToString
    End Function

    Public Function SetFieldCodeVB(ByVal FieldDisplay As String, ByVal Value As String) As String
        Dim sb As New System.Text.StringBuilder
        Dim FieldTypeDef As DataType

        Dim Part As String

        FieldTypeDef = GetFieldType(FieldDisplay)

        If FieldTypeDef.FieldType = K2FieldType.Other Then
            sb.Append(Q & FieldDisplay & Q)
            Return sb.ToString
        End If

        If (FieldTypeDef.FieldType = K2FieldType.ProcData) Or (FieldTypeDef.FieldType = K2FieldType.ActData) Then
            If FieldTypeDef.FieldType = K2FieldType.ProcData Then
                sb.Append("K2.ProcessInstance.DataFields(""" & FieldTypeDef.FieldName & """).Value = " & Value)
            ElseIf FieldTypeDef.FieldType = K2FieldType.ActData Then
                sb.Append("K2.ActivityInstanceDestination.DataFields(""" & FieldTypeDef.FieldName & """).Value = " & Value)
            End If
            Return sb.ToString
        End If

        If (FieldTypeDef.FieldType = K2FieldType.ProcXml) Or (FieldTypeDef.FieldType = K2FieldType.ActXml) Then
            ' Re-attaches the attribute that GetFieldType split off, giving the full path passed
            ' to SetXMLValue.
            If FieldTypeDef.Attribute.Trim <> "" Then
                Part = FieldTypeDef.XPath & "/@" & FieldTypeDef.Attribute
            Else
                Part = FieldTypeDef.XPath
            End If

            ' With no XPath, the whole XML field value is replaced directly rather than patched.
            If FieldTypeDef.XPath.Trim <> "" Then
                If FieldTypeDef.FieldType = K2FieldType.ProcXml Then
                    sb.Append( _
                    ((("K2.ProcessInstance.XmlFields(""" & FieldTypeDef.FieldName & """).Value = ") + _
                    ("SourceCode.K2Utilities.XMLFieldMod.SetXMLValue(K2.ProcessInstance.XmlFields(""" & FieldTypeDef.FieldName) + """).Value, """ & Part) + """, " & Value & ")"))
                ElseIf FieldTypeDef.FieldType = K2FieldType.ActXml Then
                    sb.Append( _
                    ((("K2.ActivityInstanceDestination.XmlFields(""" & FieldTypeDef.FieldName & """).Value = ") + _
                    ("SourceCode.K2Utilities.XMLFieldMod.SetXMLValue(K2.ActivityInstanceDestination.XmlFields(""" & FieldTypeDef.FieldName) + """).Value, """ & Part) + """, " & Value & ")"))
                End If
            Else
                If FieldTypeDef.FieldType = K2FieldType.ProcXml Then
                    sb.Append("K2.ProcessInstance.XmlFields(""" & FieldTypeDef.FieldName & """).Value = " & Value)
                ElseIf FieldTypeDef.FieldType = K2FieldType.ActXml Then
                    sb.Append("K2.ActivityInstanceDestination.XmlFields(""" & FieldTypeDef.FieldName & """).Value = " & Value)
                End If
            End If
            Return sb.ToString
        End If

        ' A StringTable field matches none of the branches, so it yields an empty string.
        If FieldTypeDef.FieldType = K2FieldType.Folio Then
            sb.Append("K2.ProcessInstance.Folio = " & Value)
        End If
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Only XML field types produce output; every other type returns an empty string. Get copies
    ''' the entire XML value into Variable, and Set writes Variable back. Any XPath in the display
    ''' is ignored.
    ''' </summary>
    Public Function GetSetXmlFieldCodeVB(ByVal FieldDisplay As String, ByVal Variable As String, ByVal CodeOption As Operation) As String
        Dim sb As New System.Text.StringBuilder
        Dim FieldTypeDef As DataType

        FieldTypeDef = GetFieldType(FieldDisplay)

        If CodeOption = Operation.Get Then
            If FieldTypeDef.FieldType = K2FieldType.ProcXml Then
                sb.Append(Variable & " = K2.ProcessInstance.XmlFields(""" & FieldTypeDef.FieldName & """).Value")
            ElseIf FieldTypeDef.FieldType = K2FieldType.ActXml Then
                sb.Append(Variable & " = K2.ActivityInstanceDestination.XmlFields(""" & FieldTypeDef.FieldName & """).Value")
            End If
        End If

        If CodeOption = Operation.Set Then
            If FieldTypeDef.FieldType = K2FieldType.ProcXml Then
                sb.Append("K2.ProcessInstance.XmlFields(""" & FieldTypeDef.FieldName & """).Value = " & Variable)
            ElseIf FieldTypeDef.FieldType = K2FieldType.ActXml Then
                sb.Append("K2.ActivityInstanceDestination.XmlFields(""" & FieldTypeDef.FieldName & """).Value = " & Variable)
            End If
        End If
        Return sb.ToString
    End Function

    ''' <summary>
    ''' C# counterpart of GetCombinedFieldCodeVB, using GetK2StrCSharp and GenerateXMLCodeCSharp.
    ''' </summary>
    Public Function GetCombinedFieldCodeCSharp(ByVal FieldDisplay As String, ByVal TargetField As String, ByVal StartTab As Integer) As String
        Dim CodeList As New Collection
        Dim sb As New System.Text.StringBuilder

        Dim cline As New CodeLine
        Dim i As Integer

        CodeList = GenerateXMLCodeCSharp(GetK2StrCSharp(FieldDisplay, m_K2Process), TargetField & " = ", StartTab)

        For i = 1 To CodeList.Count
            cline = CodeList(i)
            sb.Append(CodeLineItem(cline.Code, CInt(cline.Tabs)))
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Same branching as SetFieldCodeVB, but with square-bracket indexers and a terminating
    ''' semicolon on every emitted statement. Other still returns the quoted display, and
    ''' StringTable still returns an empty string.
    ''' </summary>
    Public Function SetFieldCodeCSharp(ByVal FieldDisplay As String, ByVal Value As String) As String
        Dim sb As New System.Text.StringBuilder
        Dim FieldTypeDef As DataType
        Dim Part As String

        FieldTypeDef = GetFieldType(FieldDisplay)

        If FieldTypeDef.FieldType = K2FieldType.Other Then
            sb.Append(Q & FieldDisplay & Q)
            Return sb.ToString
        End If


        If (FieldTypeDef.FieldType = K2FieldType.ProcData) Or (FieldTypeDef.FieldType = K2FieldType.ActData) Then
            If FieldTypeDef.FieldType = K2FieldType.ProcData Then
                sb.Append("K2.ProcessInstance.DataFields[""" & FieldTypeDef.FieldName & """].Value = " & Value & ";")
            ElseIf FieldTypeDef.FieldType = K2FieldType.ActData Then
                sb.Append("K2.ActivityInstanceDestination.DataFields[""" & FieldTypeDef.FieldName & """].Value = " & Value & ";")
            End If
            Return sb.ToString
        End If


        If (FieldTypeDef.FieldType = K2FieldType.ProcXml) Or (FieldTypeDef.FieldType = K2FieldType.ActXml) Then
            If FieldTypeDef.Attribute.Trim <> "" Then
                Part = FieldTypeDef.XPath & "/@" & FieldTypeDef.Attribute
            Else
                Part = FieldTypeDef.XPath
            End If

            ' Wraps the existing XML value in SetXMLValue so that only the node or attribute at
            ' Part changes.
            If FieldTypeDef.XPath.Trim <> "" Then
                If FieldTypeDef.FieldType = K2FieldType.ProcXml Then
                    sb.Append( _
                    ((("K2.ProcessInstance.XmlFields[""" & FieldTypeDef.FieldName & """].Value = ") + _
                    ("SourceCode.K2Utilities.XMLFieldMod.SetXMLValue(K2.ProcessInstance.XmlFields[""" & FieldTypeDef.FieldName) + """].Value, """ & Part) + """, " & Value & ");"))

                ElseIf FieldTypeDef.FieldType = K2FieldType.ActXml Then
                    sb.Append( _
                    ((("K2.ActivityInstanceDestination.XmlFields[""" & FieldTypeDef.FieldName & """].Value = ") + _
                    ("SourceCode.K2Utilities.XMLFieldMod.SetXMLValue(K2.ActivityInstanceDestination.XmlFields[""" & FieldTypeDef.FieldName) + """].Value, """ & Part) + """, " & Value & ");"))
                End If

            Else

                If FieldTypeDef.FieldType = K2FieldType.ProcXml Then
                    sb.Append("K2.ProcessInstance.XmlFields[""" & FieldTypeDef.FieldName & """].Value = " & Value & ";")
                ElseIf FieldTypeDef.FieldType = K2FieldType.ActXml Then
                    sb.Append("K2.ActivityInstanceDestination.XmlFields[""" & FieldTypeDef.FieldName & """].Value = " & Value & ";")
                End If
            End If
            Return sb.ToString
        End If

        ' The folio is a single property, so no field name is involved.
        If FieldTypeDef.FieldType = K2FieldType.Folio Then
            sb.Append("K2.ProcessInstance.Folio = " & Value & ";")
        End If
        Return sb.ToString
    End Function

    ''' <summary>
    ''' C# counterpart of GetSetXmlFieldCodeVB, with the same rule that only XML types produce
    ''' output.
    ''' </summary>
    Public Function GetSetXmlFieldCodeCSharp(ByVal FieldDisplay As String, ByVal Variable As String, ByVal CodeOption As Operation) As String
        Dim sb As New System.Text.StringBuilder
        Dim FieldTypeDef As DataType

        FieldTypeDef = GetFieldType(FieldDisplay)

        If CodeOption = Operation.Get Then
            If FieldTypeDef.FieldType = K2FieldType.ProcXml Then
                sb.Append(Variable & " = K2.ProcessInstance.XmlFields[""" & FieldTypeDef.FieldName & """].Value;")
            ElseIf FieldTypeDef.FieldType = K2FieldType.ActXml Then
                sb.Append(Variable & " = K2.ActivityInstanceDestination.XmlFields[""" & FieldTypeDef.FieldName & """].Value;")
            End If
        End If

        If CodeOption = Operation.Set Then
            If FieldTypeDef.FieldType = K2FieldType.ProcXml Then
                sb.Append("K2.ProcessInstance.XmlFields[""" & FieldTypeDef.FieldName & """].Value = " & Variable & ";")
            ElseIf FieldTypeDef.FieldType = K2FieldType.ActXml Then
                sb.Append("K2.ActivityInstanceDestination.XmlFields[""" & FieldTypeDef.FieldName & """].Value = " & Variable & ";")
            End If
        End If
        Return sb.ToString
    End Function

End Class
End Namespace
