' Shared helpers for code that edits K2Studio projects and processes. They turn field text
' containing [{...}] placeholders into VB or C# string expressions, and they generate assignment
' lines that read values out of XmlFields. They also keep wizard data and field labels inside a
' process template's Data string. Placeholder text first passes through ReplaceLabels, which uses
' GetFieldLabelK2String to swap label placeholders for their stored K2 strings; GetK2Str or
' GetK2StrCSharp then emits the concatenation of literals and expressions. Field labels are a
' K2FieldLabels element that SetProcessWizardData wraps in a FieldLabels section under a
' ProcessData root and GetProcessWizardData unwraps again, so every label read or write goes
' through that pair. Other members resolve string-table variables across export servers, build
' process paths from the folder tree, read K2Server.Config beside the assembly, and add assembly
' references to a project.
Option Explicit On 

Imports SourceCode.K2Utilities.XMLFieldMod
Imports System.xml
Imports System
Imports System.Collections
Imports System.IO
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports System.Text
Imports System.Runtime.InteropServices

Public Module GeneralMod
    ''' <summary>
    ''' Module-wide switches that CreateClientEventXML writes out as Execute attributes; nothing in
    ''' this module assigns them, so callers must set them before building that XML.
    ''' </summary>
    Public bClientEventFunction As Boolean
    Public bHTTPFunction As Boolean
    Public bMSNFunction As Boolean
    Public bSMTPFunction As Boolean
    Public bOfficeFunction As Boolean
    Public bExchangeFunction As Boolean
    Public Const TABCONST As Integer = -1
    ''' <summary>
    ''' Caption used by every message box this module shows.
    ''' </summary>
    Public Const K2STUDIOHEADING As String = "K2.net Studio"
    Public Const PORTALSITE As String = "Portal Site"


    ''' <summary>
    ''' Win32 entry points for the shell folder picker: SHBrowseForFolder returns an item-ID list
    ''' handle, SHGetPathFromIDList writes that list's path into a caller-sized string buffer, and
    ''' CoTaskMemFree releases the list.
    ''' </summary>
    Private Declare Sub CoTaskMemFree Lib "ole32.dll" (ByVal hMem As Integer)
    Private Declare Function lstrcat Lib "kernel32" Alias "lstrcatA" (ByVal lpString1 As String, ByVal lpString2 As String) As Integer
    Private Declare Function SHBrowseForFolder Lib "shell32" (ByRef lpbi As BrowseInfo) As Integer
    Private Declare Function SHGetPathFromIDList Lib "shell32" (ByVal pidList As Integer, ByVal lpBuffer As String) As Integer
    ''' <summary>
    ''' BIF_RETURNONLYFSDIRS limits the picker to file-system folders, and MAX_PATH is the buffer
    ''' length a path from SHGetPathFromIDList needs.
    ''' </summary>
    Private Const BIF_RETURNONLYFSDIRS As Short = 1
    Private Const MAX_PATH As Short = 260
    ''' <summary>
    ''' Mirrors the shell's BROWSEINFO structure field by field, with each handle and pointer held
    ''' as an Integer, so the field order must match the native layout that SHBrowseForFolder reads.
    ''' </summary>
    Private Structure BrowseInfo
        Dim hWndOwner As Integer
        Dim pIDLRoot As Integer
        Dim pszDisplayName As Integer
        Dim lpszTitle As Integer
        Dim ulFlags As Integer
        Dim lpfnCallback As Integer
        Dim lParam As Integer
        Dim iImage As Integer
    End Structure


    ''' <summary>
    ''' One generated statement: its source text plus the indent level that the GenerateXMLCode
    ''' functions set from their StartTab argument.
    ''' </summary>
    Public Class CodeLine
        Private mCode As String
        Private mTabs As Integer

        Property Code() As String
            Get
                Return mCode
            End Get
            Set(ByVal Value As String)
                mCode = Value
            End Set
        End Property

        Property Tabs() As String
            Get
                Return mTabs
            End Get
            Set(ByVal Value As String)
                mTabs = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Concatenating a Boolean gives "True" or "False", so each Execute attribute holds one of
    ''' those words. The element names and order are fixed and are not the same as the ones in
    ''' SetupXMLString.
    ''' </summary>
    Function CreateClientEventXML() As String
        Dim strXMLString As String = ""
        strXMLString += "<ClientEvent>"
        strXMLString += "<ClientEventFunction Execute='" & bClientEventFunction & "'/>"
        strXMLString += "<HTTPFunction Execute='" & bHTTPFunction & "'/>"
        strXMLString += "<MSNFunction Execute='" & bMSNFunction & "'/>"
        strXMLString += "<SMTPFunction Execute='" & bSMTPFunction & "'/>"
        strXMLString += "<OfficeFunction Execute='" & bOfficeFunction & "'/>"
        strXMLString += "<ExchangeFunction Execute='" & bExchangeFunction & "'/>"
        strXMLString += "</ClientEvent>"
        Return strXMLString
    End Function

    ''' <summary>
    ''' Resolves a text box's field text through DesignField, using the XPath kept in the control's
    ''' Tag, and returns the resulting DesignValue.
    ''' </summary>
    Function ResolveSTField(ByVal Control As TextBox, ByVal oProcess As K2Studio.Process) As String
        Dim skParentField As DesignField
        Dim strXPath As String

        Try
            ' A Nothing control skips all the work, so the function returns Nothing.
            If Not (IsNothing(Control)) Then
                skParentField = New DesignField(Control.Text, oProcess)
                ' The Tag holds the field's XPath; if it can't be converted to a string, the field
                ' is still resolved, with an empty XPath.
                Try
                    strXPath = CStr(Control.Tag)
                    skParentField.XPath = strXPath
                Catch ex As Exception
                    skParentField.XPath = ""
                End Try

                Return skParentField.DesignValue
            End If
        Catch oExcept As Exception
            ' Errors are shown to the user and swallowed, so the caller gets Nothing instead of an
            ' exception.
            MsgBox(oExcept.Message, MsgBoxStyle.ApplicationModal Or MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, K2STUDIOHEADING)
        End Try
    End Function


    ''' <summary>
    ''' Turns field text into a VB string expression. Plain characters go into double-quoted
    ''' literals, each [{expr}] is spliced in as a bare expression joined with &amp;, and each CRLF
    ''' becomes System.Environment.NewLine. For example, Hello [{K2.ProcessInstance.Folio}] gives
    ''' "Hello " &amp; K2.ProcessInstance.Folio. The function's own name is the accumulator. It
    ''' starts as Nothing, which VB compares equal to "", so the first piece takes the opening
    ''' branches. Errors are shown in a message box and are not rethrown.
    ''' </summary>
    Function GetK2Str(ByVal strIn As String, Optional ByVal oProcess As K2Studio.Process = Nothing) As String
        Dim c As CodeLine
        Dim i, j As Integer
        Dim tmp, strChar As String

        Try
            ' Label placeholders become their stored K2 strings first, so the loop below sees only
            ' [{expression}] parts; without a process this step is skipped.
            If Not IsNothing(oProcess) Then strIn = ReplaceLabels(strIn, oProcess)

            ' Input made only of whitespace is returned at once as a quoted literal; three spaces,
            ' for example, give a literal holding three spaces.
            If strIn <> "" Then
                If strIn.Trim = vbNullString Then
                    Return Chr(34) & strIn & Chr(34)
                End If
            End If

            ' i walks the characters from 1. Reading two characters at a time lets the loop spot
            ' the two-character markers [{ and CRLF; the cases below move i onto the last
            ' character of a marker, so Next lands on the first unread character. At the last
            ' position Mid returns a single character, which falls to Case Else.
            For i = 1 To Len(strIn)
                strChar = Mid(strIn, i, 2)
                Select Case strChar
                    Case "[{"
                        ' j is the start of the first }] at or after i. If there is none, j is 0
                        ' and Mid receives a negative length, which the Catch reports as a format
                        ' error.
                        j = InStr(i, strIn, "}]")
                        ' A placeholder at the very start opens the result as a bare expression;
                        ' otherwise the open literal is closed first with " & . Both branches
                        ' leave & " behind, ready for the next literal text.
                        If GetK2Str = "" Then
                            GetK2Str = Mid(strIn, i + 2, j - i - 2) & " & """
                        Else
                            GetK2Str = GetK2Str & """ & " & Mid(strIn, i + 2, j - i - 2) & " & """
                        End If
                        ' Moves i onto the ] of }], and Next steps past it.
                        i = InStr(i, strIn, "}]") + 1
                    ' A CRLF pair becomes System.Environment.NewLine in the expression. A lone CR
                    ' or LF falls to Case Else and stays inside the literal.
                    Case vbCrLf
                        If GetK2Str = "" Then
                            GetK2Str = "System.Environment.NewLine & """
                        Else
                            GetK2Str = GetK2Str & """ & System.Environment.NewLine & """
                        End If
                        i = InStr(i, strIn, vbCrLf) + 1
                    Case Else
                        tmp = Left(strChar, 1)
                        ' A double quote is written twice, which is VB's escape inside a literal.
                        ' When it is the first character, the opening quote is written before it,
                        ' so an input that starts with a quote produces three quote characters.
                        If tmp = """" Then
                            If GetK2Str = "" Then GetK2Str = Chr(34)
                            GetK2Str = GetK2Str & """"
                        End If
                        ' The first ordinary character opens the literal with a quote; later
                        ' characters are appended as they are.
                        If GetK2Str = "" Then
                            GetK2Str = Chr(34) & Mid(strIn, i, 1)
                        Else
                            GetK2Str = GetK2Str & Mid(strIn, i, 1)
                        End If
                End Select
            Next i

            If Len(GetK2Str) Then
                If GetK2Str.Trim = Chr(34) Then GetK2Str = """"""
                ' A trailing CRLF leaves " & System.Environment.NewLine & " at the end. The 34
                ' characters removed are those 30 plus the " & in front of them. So ab followed by
                ' CRLF becomes "ab, and the closing quote added below gives "ab": the trailing
                ' newline is dropped.
                If Right(GetK2Str, 30) = "System.Environment.NewLine & """ Then
                    GetK2Str = Left(GetK2Str, Len(GetK2Str) - 34)
                ElseIf Right(GetK2Str, 4) = " & """ Then
                    GetK2Str = Left(GetK2Str, Len(GetK2Str) - 4)
                End If

                ' A result ending in a .Value, .Folio, .Email or .Name reference of K2., or in a
                ' K2.StringTable(...) or K2_InvalidLabel(...) call, is already a complete
                ' expression and gets no closing quote. Every other result still has an open
                ' literal. So abc gives "abc" here, while the Folio example above stays as it is.
                If (InStr(GetK2Str, "K2.") > 0 And Right(GetK2Str.Trim, 6) = ".Value") Or _
                    (InStr(GetK2Str, "K2.") > 0 And Right(GetK2Str.Trim, 6) = ".Folio") Or _
                    (InStr(GetK2Str, "K2.") > 0 And Right(GetK2Str.Trim, 6) = ".Email") Or _
                    (InStr(GetK2Str, "K2.") > 0 And Right(GetK2Str.Trim, 5) = ".Name") Or _
                    (InStr(GetK2Str, "K2.StringTable") > 0 And Right(GetK2Str.Trim, 2) = Chr(34) & ")") Or _
                    (InStr(GetK2Str, "K2_InvalidLabel") > 0 And Right(GetK2Str.Trim, 2) = Chr(34) & ")") Then
                    Exit Function
                Else
                    GetK2Str = GetK2Str & """"
                End If
            Else
                GetK2Str = ""
            End If
        Catch ex As Exception
            ' The message compared is the one the VB runtime raises when Mid or Left gets a
            ' negative length, as happens with a [{ that has no closing }]. That case is shown as
            ' a plainer format message. Either way the error is swallowed, and the function
            ' returns whatever it had built so far.
            If ex.Message.ToLower = "Argument 'Length' must be greater or equal to zero.".ToLower Then
                MsgBox("Input field in incorrect format.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, K2STUDIOHEADING)
            Else
                MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, K2STUDIOHEADING)
            End If
        End Try
    End Function

    ''' <summary>
    ''' C# form of GetK2Str. Parts are joined with +, and quotes and backslashes are escaped with a
    ''' backslash. Within each placeholder, the parentheses in every +-separated part containing K2.
    ''' become square brackets, so K2.StringTable("A") becomes K2.StringTable["A"].
    ''' </summary>
    Function GetK2StrCSharp(ByVal strIn As String, Optional ByVal oProcess As K2Studio.Process = Nothing) As String
        Dim c As CodeLine
        Dim i, j As Integer
        Dim tmp, strChar, strReturn As String
        Dim ii As Integer
        Dim strArray() As String
        Dim s As String

        Try
            ' Same label substitution and whitespace shortcut as GetK2Str, so both versions see
            ' the same placeholder text.
            If Not IsNothing(oProcess) Then strIn = ReplaceLabels(strIn, oProcess)

            If strIn <> "" Then
                If strIn.Trim = vbNullString Then
                    Return Chr(34) & strIn & Chr(34)
                End If
            End If

            For i = 1 To Len(strIn)
                strChar = Mid(strIn, i, 2)
                Select Case strChar
                    Case "[{"
                        ' As in GetK2Str, a missing }] makes j 0, and the Mid below fails with a
                        ' negative length that the Catch reports.
                        j = InStr(i, strIn, "}]")
                        strReturn = ""
                        s = Mid(strIn, i + 2, j - i - 2)
                        ' The placeholder body is split on + (Chr 43). Each part is trimmed and
                        ' the parts are joined again with " + ", so spacing around + is
                        ' normalised. For example, K2.ProcessInstance.DataFields("A").Value+x
                        ' becomes K2.ProcessInstance.DataFields["A"].Value + x.
                        strArray = s.Split(New [Char]() {Chr(43)})


                        If strArray.Length > 0 Then
                            For ii = 0 To strArray.Length - 1
                                ' Only parts that mention K2. have their parentheses turned into
                                ' brackets; every other part keeps its parentheses, so a call such
                                ' as x.ToString() is left as it is.
                                If strArray.GetValue(ii).ToString().Trim.IndexOf("K2.") > -1 Then
                                    strArray.SetValue(strArray.GetValue(ii).ToString().Replace("(", "["), ii)
                                    strArray.SetValue(strArray.GetValue(ii).ToString().Replace(")", "]"), ii)
                                End If
                                strReturn += strArray.GetValue(ii).ToString().Trim & " + "
                            Next
                            ' Removes the " + " that was appended after the last part.
                            s = Left(strReturn, strReturn.Length - 3)
                        End If
                        If GetK2StrCSharp = "" Then
                            GetK2StrCSharp = s & " + """
                        Else
                            GetK2StrCSharp = GetK2StrCSharp & """ + " & s & " + """
                        End If

                        i = InStr(i, strIn, "}]") + 1
                    Case vbCrLf
                        If GetK2StrCSharp = "" Then
                            GetK2StrCSharp = "System.Environment.NewLine + """
                        Else
                            GetK2StrCSharp = GetK2StrCSharp & """ + System.Environment.NewLine + """
                        End If
                        i = InStr(i, strIn, vbCrLf) + 1
                    Case Else
                        tmp = Left(strChar, 1)
                        ' A quote or a backslash gets a leading backslash, which is C#'s escape.
                        ' If it is the very first character, the opening quote has not been
                        ' written yet; the Left check after the loop repairs that.
                        If tmp = """" Then
                            GetK2StrCSharp = GetK2StrCSharp & "\"
                        ElseIf tmp = "\" Then
                            GetK2StrCSharp = GetK2StrCSharp & "\"
                        End If

                        If GetK2StrCSharp = "" Then
                            GetK2StrCSharp = Chr(34) & Mid(strIn, i, 1)
                        Else
                            GetK2StrCSharp = GetK2StrCSharp & Mid(strIn, i, 1)
                        End If
                End Select
            Next i

            If Len(GetK2StrCSharp) Then

                ' Restores the opening quote that a leading escape displaced. Input \x builds \
                ' then \\x, gains the quote here as "\\x, and gets its closing quote below as
                ' "\\x".
                If Left(GetK2StrCSharp, 1) = "\" Then GetK2StrCSharp = Chr(34) & GetK2StrCSharp

                ' Same trailing-newline trim as GetK2Str: 30 characters of
                ' System.Environment.NewLine + " plus the four-character " + before them, so a
                ' trailing CRLF is dropped.
                If Right(GetK2StrCSharp, 30) = "System.Environment.NewLine + """ Then
                    GetK2StrCSharp = Left(GetK2StrCSharp, Len(GetK2StrCSharp) - 34)
                ElseIf Right(GetK2StrCSharp, 4) = " + """ Then
                    GetK2StrCSharp = Left(GetK2StrCSharp, Len(GetK2StrCSharp) - 4)
                End If

                ' Same completeness test as in GetK2Str, except that the StringTable and
                ' InvalidLabel calls now end in "] because their parentheses were turned into
                ' brackets.
                If (InStr(GetK2StrCSharp, "K2.") > 0 And Right(GetK2StrCSharp.Trim, 6) = ".Value") Or _
                    (InStr(GetK2StrCSharp, "K2.") > 0 And Right(GetK2StrCSharp.Trim, 6) = ".Folio") Or _
                    (InStr(GetK2StrCSharp, "K2.") > 0 And Right(GetK2StrCSharp.Trim, 6) = ".Email") Or _
                    (InStr(GetK2StrCSharp, "K2.") > 0 And Right(GetK2StrCSharp.Trim, 5) = ".Name") Or _
                    (InStr(GetK2StrCSharp, "K2.StringTable") > 0 And Right(GetK2StrCSharp.Trim, 2) = Chr(34) & "]") Or _
                    (InStr(GetK2StrCSharp, "K2_InvalidLabel") > 0 And Right(GetK2StrCSharp.Trim, 2) = Chr(34) & "]") Then
                    Exit Function
                Else
                    GetK2StrCSharp = GetK2StrCSharp & """"
                End If
            Else
                GetK2StrCSharp = ""
            End If
        Catch ex As Exception
            If ex.Message.ToLower = "Argument 'Length' must be greater or equal to zero.".ToLower Then
                MsgBox("Input field in incorrect format.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, K2STUDIOHEADING)
            Else
                MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, K2STUDIOHEADING)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Replaces each [{Label}] placeholder whose label maps to a stored K2 string, using
    ''' GetFieldLabelK2String. The scan collects candidates and their replacements in two parallel
    ''' lists, then rewrites a copy of the input. For example, when label data exists but has no
    ''' Manager entry, [{Manager}] becomes [{K2_InvalidLabel("Manager")}]. When the process has no
    ''' label data at all, the lookup returns the candidate unchanged, so the text passes through as
    ''' it was.
    ''' </summary>
    Function ReplaceLabels(ByVal strIn As String, ByVal oProcess As K2Studio.Process) As String
        Dim strTemp, strBuffer, strSubString, strLabel, strChar As String
        Dim alString, alLabel As ArrayList
        Dim ii As Short

        Try
            strBuffer = ""
            strLabel = ""
            alString = New ArrayList
            strSubString = ""
            alLabel = New ArrayList
            strTemp = strIn

            For ii = 0 To strIn.Length - 1 Step 1
                strChar = strIn(ii)
                Select Case strChar
                    Case "["
                        ' A [ opens a candidate only when none is open; a second [ inside an open
                        ' candidate is dropped, not added to it.
                        If strBuffer.Trim.Length = 0 Then
                            strBuffer &= strChar
                        End If
                    Case "]"
                        ' A ] closes the candidate only if the text so far ends in }, that is
                        ' [{...}]. Any other ] discards the candidate, so [x] stays untouched.
                        If (strBuffer.Trim.Length > 0) And strBuffer.EndsWith("}") Then
                            strBuffer &= strChar
                            strLabel = GetFieldLabelK2String(oProcess, strBuffer, False)
                            ' A blank result, or one equal to the candidate, means there is
                            ' nothing to substitute, so only real changes are queued.
                            If (strLabel.Trim.Length > 0) And (strLabel.Trim <> strBuffer.Trim) Then
                                alString.Add(strBuffer)
                                alLabel.Add(strLabel)
                            End If
                            strLabel = ""
                            strBuffer = ""
                        Else
                            strLabel = ""
                            strBuffer = ""
                        End If
                    Case Else
                        If strBuffer.Length >= 1 Then
                            strBuffer &= strChar
                        End If
                End Select
            Next

            ' The replacements run only after the scan, so the scan reads unchanged input.
            ' String.Replace swaps every occurrence, so a label used twice is replaced everywhere
            ' by its first queued entry.
            For ii = 0 To alString.Count - 1 Step 1
                strTemp = strTemp.Replace(alString(ii), alLabel(ii))
            Next

            Return strTemp
        Catch ex As Exception
            ' Rethrown as a plain Exception that carries only the original message.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds VB assignment statements for a field expression as a Collection of CodeLine, each
    ''' indented by StartTab. strVariableString is the assignment prefix such as "s = ". Each
    ''' XmlFields read is rewritten as a call to XMLFieldMod.GetXMLValue on the first node of its
    ''' XPath, with the rest of the XPath passed as a path. A concatenation yields one statement per
    ''' segment, and each of those statements appends to the variable.
    ''' </summary>
    Function GenerateXMLCodeVB(ByVal strK2Field As String, ByVal strVariableString As String, ByVal StartTab As Integer) As Collection
        Dim c As CodeLine
        Dim i, n As Integer
        Dim tmp(), tmp1, a1() As String
        Dim strSubString, strParentNode, strChildNode, strChildEle, strNameSpace As String
        Dim strString, s, strTemp As String
        Dim code As New Collection
        Dim ii As Integer

        c = New CodeLine

        ' Only text that mentions XmlFields needs GetXMLValue rewriting; everything else becomes
        ' one plain assignment below.
        If InStr(strK2Field, "XmlFields") > 0 Then

            ' Resolve K2 Standard Fields

            ' Get all spparate segments seperated by &
            a1 = SplitOutsideQuotes(strK2Field, Chr(38))
            ' More than one segment means a concatenation, so each generated line appends to the
            ' variable instead of replacing it.
            If a1.GetUpperBound(0) > 0 Then
                For i = 0 To a1.GetUpperBound(0)
                    If InStr(CType(a1.GetValue(i), String), "XmlFields") > 0 Then
                        strSubString = ""
                        strNameSpace = ""
                        ' Splitting on the quote character gives the text before the first quote,
                        ' the quoted XPath, and the text after it. For example,
                        ' K2.ProcessInstance.XmlFields("my:root/my:a").Value yields
                        ' K2.ProcessInstance.XmlFields( then my:root/my:a then ).Value.
                        tmp = a1.GetValue(i).Split(Chr(34))
                        If tmp.GetUpperBound(0) > 0 Then  ' Must at least have two quotes
                            strSubString = tmp.GetValue(0)
                            strNameSpace = tmp.GetValue(2)
                            strString = ""
                            strParentNode = ""
                            tmp1 = tmp.GetValue(1)
                            ' The XPath is cut at each /: the first step is the node the field is
                            ' read at, and the remaining steps are joined back into the relative
                            ' path for GetXMLValue, here my:root and my:a.
                            tmp = tmp1.Split(Chr(47))
                            If tmp.GetUpperBound(0) > 0 Then
                                strParentNode = tmp.GetValue(0)
                                For n = 1 To tmp.GetUpperBound(0)
                                    strString = strString + tmp.GetValue(n) + "/"
                                Next n
                                ' Drops the / that was appended after the last step.
                                If strString.Length > 1 Then
                                    strString = Left(strString, strString.Length - 1)
                                End If

                                c = New CodeLine
                                ' Left(..., Length - 2).Trim recovers the variable name from the
                                ' prefix. With "s = " the line reads s = s &
                                ' SourceCode.K2Utilities.XMLFieldMod.GetXMLValue(K2.ProcessInstance.XmlFields("my:root").Value,"my:a").
                                c.Code = strVariableString & Left(strVariableString, strVariableString.Length - 2).Trim & _
                                        " & SourceCode.K2Utilities.XMLFieldMod.GetXMLValue(" & strSubString.Trim & Chr(34) & _
                                         strParentNode.Trim & Chr(34) & strNameSpace.Trim & ",""" & strString & """)"
                                c.Tabs = StartTab
                                code.Add(c)
                            Else
                                ' A one-step XPath needs no GetXMLValue call; the segment is
                                ' rebuilt from its three parts and appended as it was.
                                strString = ""
                                strParentNode = tmp.GetValue(0)
                                c = New CodeLine
                                c.Code = strVariableString & Left(strVariableString, strVariableString.Length - 2).Trim & _
                                        " & " & strSubString.Trim & Chr(34) & strParentNode.Trim & Chr(34) & strNameSpace.Trim
                                c.Tabs = StartTab
                                code.Add(c)
                            End If
                        End If
                    ElseIf (a1.GetValue(i).ToString.Trim.Length > 0) And (a1.GetValue(i).ToString.Trim <> """""") Then
                        c = New CodeLine
                        c.Code = strVariableString & Left(strVariableString, strVariableString.Length - 2).Trim & " & " & a1.GetValue(i).trim
                        c.Tabs = StartTab
                        code.Add(c)
                    End If
                Next i
            Else
                ' A lone XmlFields expression is assigned directly, with no appending, so the line
                ' starts with the prefix alone.
                strSubString = ""
                strNameSpace = ""
                tmp = strK2Field.Split(Chr(34))
                If tmp.GetUpperBound(0) > 0 Then  ' Must at least have two quotes
                    strSubString = tmp.GetValue(0).trim
                    strNameSpace = tmp.GetValue(2).trim
                    strTemp = ""
                    strTemp = ""
                    strChildNode = ""
                    tmp1 = tmp.GetValue(1)
                    a1 = tmp1.Split(Chr(47))
                    If a1.GetUpperBound(0) > 0 Then
                        strTemp = a1.GetValue(0).trim
                        For ii = 1 To a1.GetUpperBound(0)
                            strChildNode = strChildNode + a1.GetValue(ii) + "/"
                        Next ii
                        If strChildNode.Length > 1 Then
                            strChildNode = Left(strChildNode, strChildNode.Length - 1)
                        End If
                        c = New CodeLine
                        c.Code = strVariableString & "SourceCode.K2Utilities.XMLFieldMod.GetXMLValue(" & strSubString.Trim & Chr(34) & _
                                strTemp.Trim & Chr(34) & strNameSpace.Trim & ",""" & strChildNode.Trim & """)"
                        c.Tabs = StartTab
                        code.Add(c)
                    Else
                        strChildNode = ""
                        strTemp = a1.GetValue(0).trim
                        c = New CodeLine
                        c.Code = strVariableString & strSubString.Trim & Chr(34) & strTemp.Trim & Chr(34) & strNameSpace.Trim
                        c.Tabs = StartTab
                        code.Add(c)
                    End If
                End If
            End If
        Else
            ' Empty field text still yields a valid statement that assigns an empty literal.
            If strK2Field.Length = 0 Then
                c.Code = strVariableString & Chr(34) & Chr(34)
            Else
                c.Code = strVariableString & strK2Field
            End If
            c.Tabs = StartTab
            code.Add(c)
        End If

        GenerateXMLCodeVB = code
        code = Nothing
        c = Nothing
    End Function

    ''' <summary>
    ''' Splits strIn on chSep, ignoring separators inside double-quoted runs. VB's doubled quotes
    ''' need no special rule, because "" toggles the quote state twice and leaves it unchanged.
    ''' </summary>
    Private Function SplitOutsideQuotes(ByVal strIn As String, ByVal chSep As Char, Optional ByVal bBackslashEscapes As Boolean = False) As String()
        Dim alParts As New ArrayList
        Dim bInQuote As Boolean = False
        Dim iStart As Integer = 0
        Dim ix As Integer

        For ix = 0 To strIn.Length - 1
            ' With bBackslashEscapes set, a backslash inside quotes skips the next character, so
            ' C#'s \" does not end the literal.
            If bBackslashEscapes AndAlso bInQuote AndAlso strIn.Chars(ix) = "\"c Then
                ix += 1
            ElseIf strIn.Chars(ix) = Chr(34) Then
                bInQuote = Not bInQuote
            ElseIf strIn.Chars(ix) = chSep AndAlso Not bInQuote Then
                alParts.Add(strIn.Substring(iStart, ix - iStart))
                iStart = ix + 1
            End If
        Next
        ' The tail after the last separator is always added, so n separators outside quotes give n
        ' + 1 parts and empty input gives one empty part. For example, "a & b" & x split on &
        ' gives "a & b" and x, each with its surrounding spaces.
        alParts.Add(strIn.Substring(iStart))
        Return CType(alParts.ToArray(GetType(String)), String())
    End Function

    ''' <summary>
    ''' C# twin of GenerateXMLCodeVB. Segments are split on + outside quotes, honouring backslash
    ''' escapes; each statement ends with ; and appends with +. XmlFields reads become the same
    ''' GetXMLValue calls, so with prefix "s = " the example gives s = s +
    ''' SourceCode.K2Utilities.XMLFieldMod.GetXMLValue(K2.ProcessInstance.XmlFields("my:root").Value,"my:a");.
    ''' </summary>
    Function GenerateXMLCodeCSharp(ByVal strK2Field As String, ByVal strVariableString As String, ByVal StartTab As Integer) As Collection
        Dim c As CodeLine
        Dim i, n As Integer
        Dim tmp(), tmp1, a1() As String
        Dim strSubString, strParentNode, strChildNode, strChildEle, strNameSpace As String
        Dim strString, s, strTemp As String
        Dim code As New Collection
        Dim ii As Integer

        c = New CodeLine

        If InStr(strK2Field, "XmlFields") > 0 Then

            ' Resolve K2 Standard Fields

            ' Get all spparate segments seperated by +
            a1 = SplitOutsideQuotes(strK2Field, Chr(43), True)
            If a1.GetUpperBound(0) > 0 Then
                For i = 0 To a1.GetUpperBound(0)
                    If InStr(CType(a1.GetValue(i), String), "XmlFields") > 0 Then
                        strSubString = ""
                        strNameSpace = ""
                        tmp = a1.GetValue(i).Split(Chr(34))
                        If tmp.GetUpperBound(0) > 0 Then  ' Must at least have two quotes
                            strSubString = tmp.GetValue(0)
                            strNameSpace = tmp.GetValue(2)
                            tmp1 = tmp.GetValue(1)
                            strString = ""
                            strParentNode = ""
                            tmp = tmp1.Split(Chr(47))
                            If tmp.GetUpperBound(0) > 0 Then
                                strParentNode = tmp.GetValue(0)
                                For n = 1 To tmp.GetUpperBound(0)
                                    strString = strString + tmp.GetValue(n) + "/"
                                Next n
                                If strString.Length > 1 Then
                                    strString = Left(strString, strString.Length - 1)
                                End If

                                c = New CodeLine
                                c.Code = strVariableString & Left(strVariableString, strVariableString.Length - 2).Trim & _
                                        " + SourceCode.K2Utilities.XMLFieldMod.GetXMLValue(" & strSubString.Trim & Chr(34) & _
                                         strParentNode.Trim & Chr(34) & strNameSpace.Trim & ",""" & strString.Trim & """);"
                                c.Tabs = StartTab
                                code.Add(c)
                            Else
                                strParentNode = tmp.GetValue(0).trim
                                c = New CodeLine
                                ' Segments that aren't GetXMLValue calls are appended after an
                                ' empty literal, so with "s = " the line becomes s = s +  "" +
                                ' followed by the segment and ;.
                                c.Code = strVariableString & Left(strVariableString, strVariableString.Length - 2).Trim & _
                                        " +  """" + " & strSubString.Trim & Chr(34) & strParentNode.Trim & Chr(34) & strNameSpace.Trim & ";"
                                c.Tabs = StartTab
                                code.Add(c)
                            End If
                        End If
                    ElseIf (a1.GetValue(i).ToString.Trim.Length > 0) And (a1.GetValue(i).ToString.Trim <> """""") Then
                        c = New CodeLine
                        ' Same " + "" + " form for literal segments; blank ones and an empty
                        ' literal are skipped as in the VB version.
                        c.Code = strVariableString & Left(strVariableString, strVariableString.Length - 2).Trim & " +  """" + " & a1.GetValue(i).trim & ";"
                        c.Tabs = StartTab
                        code.Add(c)
                    End If
                Next i
            Else
                strSubString = ""
                strNameSpace = ""
                ' A lone XmlFields expression is assigned directly, as in GenerateXMLCodeVB but
                ' ending with ;.
                tmp = strK2Field.Split(Chr(34))
                If tmp.GetUpperBound(0) > 0 Then  ' Must at least have two quotes
                    strSubString = tmp.GetValue(0)
                    strNameSpace = tmp.GetValue(2)
                    tmp1 = tmp.GetValue(1)
                    strTemp = ""
                    strChildNode = ""
                    a1 = tmp1.Split(Chr(47))
                    If a1.GetUpperBound(0) > 0 Then
                        strTemp = a1.GetValue(0)
                        For ii = 1 To a1.GetUpperBound(0)
                            strChildNode = strChildNode + a1.GetValue(ii) + "/"
                        Next ii
                        If strChildNode.Length > 1 Then
                            strChildNode = Left(strChildNode, strChildNode.Length - 1)
                        End If
                        c = New CodeLine
                        c.Code = strVariableString & "SourceCode.K2Utilities.XMLFieldMod.GetXMLValue(" & strSubString.Trim & Chr(34) & _
                                strTemp.Trim & Chr(34) & strNameSpace.Trim & ",""" & strChildNode.Trim & """);"
                        c.Tabs = StartTab
                        code.Add(c)
                    Else
                        strTemp = a1.GetValue(0).trim
                        c = New CodeLine
                        c.Code = strVariableString & strSubString.Trim & Chr(34) & strTemp.Trim & Chr(34) & strNameSpace.Trim & ";"
                        c.Tabs = StartTab
                        code.Add(c)
                    End If
                End If
            End If
        Else
            ' Empty field text assigns an empty C# literal, so the statement still compiles.
            If strK2Field.Length = 0 Then
                c.Code = strVariableString & Chr(34) & Chr(34) & ";"
            Else
                c.Code = strVariableString & strK2Field & ";"
            End If
            c.Tabs = StartTab
            code.Add(c)
        End If

        GenerateXMLCodeCSharp = code
        code = Nothing
        c = Nothing
    End Function


    ''' <summary>
    ''' Indents with iTab - 1 tabs and ends the line with CRLF, so iTab 1 means no indent and 3
    ''' means two tabs. iTab 0 asks StringBuilder for -1 repeats, which throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Function CodeLineItem(ByVal strCode As String, ByVal iTab As Integer) As String
        Dim str As New StringBuilder

        str.Append(vbTab, -1 + iTab)
        str.Append(strCode & vbCrLf)
        Return str.ToString
    End Function

    ''' <summary>
    ''' Reads K2InfoPathProperties.xml from the current working directory, not from the assembly's
    ''' folder. A missing property element makes SelectSingleNode return Nothing, and reading
    ''' InnerText then throws.
    ''' </summary>
    Private Function GetProperties(ByVal PropertyName As String) As String
        Dim CurrentPath As String = System.Environment.CurrentDirectory
        Dim xmlPropertiesDoc As XmlDocument = New XmlDocument()
        xmlPropertiesDoc.Load(CurrentPath & "\K2InfoPathProperties.xml")

        Return xmlPropertiesDoc.SelectSingleNode("properties/" & PropertyName).InnerText
    End Function

    ''' <summary>
    ''' Default client-event settings, with only ClientScript checked. The Checked attributes and
    ''' element names differ from the Execute form written by CreateClientEventXML.
    ''' </summary>
    Function SetupXMLString() As String
        Dim strWork As String = ""
        strWork += "<ClientEvent>"
        strWork += "<ClientScript Checked='True'></ClientScript>"
        strWork += "<HTTP Checked='False'></HTTP>"
        strWork += "<Mobile Checked='False'></Mobile>"
        strWork += "<SMTP Checked='False'></SMTP>"
        strWork += "<Exchange Checked='False'></Exchange>"
        strWork += "<MSN Checked='False'></MSN>"
        strWork += "<Office Checked='False'></Office>"
        strWork += "</ClientEvent>"

        Return strWork
    End Function

    ''' <summary>
    ''' Adds the framework and bundled assemblies to the project in a fixed order; bundled DLLs are
    ''' copied from the executing assembly's folder before they are referenced. Any failure shows a
    ''' message box and skips every later reference, so the project can end up with only some of
    ''' them.
    ''' </summary>
    Sub AddInfoPathReferences(ByVal oK2Proj As K2Studio.Project)
        Dim strAssemblies(6) As String
        Dim AddReference As New AddReference

        Dim strProjectPath As String = AddReference.GetExecutingAssemblyPath

        ' Add System.XML
        Try
            AddReference.AddReference("System.XML.dll", oK2Proj, True, "")

            ' Add System.Web.dll 
            AddReference.AddReference("System.Web.dll", oK2Proj, True, "")

            ' Add K2SPSList.dll
            AddReference.CopyFilesToBin(strProjectPath, "K2SPSList.dll", oK2Proj)
            AddReference.AddReference("K2SPSList.dll", oK2Proj, False, "")

            ' Add K2SpUtilities.dll
            AddReference.RemoveReference("K2SpUtilities.dll", oK2Proj)
            AddReference.CopyFilesToBin(strProjectPath, "K2SpUtilities.dll", oK2Proj, True)
            AddReference.AddReference("K2SpUtilities.dll", oK2Proj, False, "")

            ' Add System.Web.Services
            AddReference.AddReference("System.Web.Services.dll", oK2Proj, True, "")

            AddReference.AddReference("System.DirectoryServices.dll", oK2Proj, True, "")


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, K2STUDIOHEADING)
        End Try
    End Sub

    ''' <summary>
    ''' References System.Web before System.XML; if the first call fails, the second is skipped and
    ''' the error is shown in a message box.
    ''' </summary>
    Sub AddSMTPMailReferences(ByVal oK2Proj As K2Studio.Project)
        Dim strAssemblies(3) As String
        Dim AddReference As New AddReference

        Dim strProjectPath As String = AddReference.GetExecutingAssemblyPath

        ' Add System.Web, System.XML
        Try
            AddReference.AddReference("System.Web.dll", oK2Proj, True, "")
            AddReference.AddReference("System.XML.dll", oK2Proj, True, "")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, K2STUDIOHEADING)
        End Try
    End Sub

    Friend Function NotAvailableMessage() As String
        Return "This function is not available in this Beta Build version of K2.net™ Studio 2003."
    End Function

    ''' <summary>
    ''' Returns True as soon as strValue contains any of the twelve characters listed in
    ''' strErrorMessage; otherwise it runs off the end and returns False. The message is assigned on
    ''' every call, even when nothing is found, so callers should use it only after a True result.
    ''' </summary>
    Function CheckForK2InvalidChar(ByVal strValue As String, ByRef strErrorMessage As String) As Boolean
        strErrorMessage = "None of the following Characters may be used in a name: \ / : * ? "" < > , | ( )"

        ' Reserved Chars
        ' \ / : * ? " < > , |
        If InStr(strValue, "\") > 0 Then Return True
        If InStr(strValue, "/") > 0 Then Return True
        If InStr(strValue, ":") > 0 Then Return True
        If InStr(strValue, "*") > 0 Then Return True
        If InStr(strValue, "?") > 0 Then Return True
        If InStr(strValue, Chr(34)) > 0 Then Return True
        If InStr(strValue, "<") > 0 Then Return True
        If InStr(strValue, ">") > 0 Then Return True
        If InStr(strValue, ",") > 0 Then Return True
        If InStr(strValue, "|") > 0 Then Return True
        If InStr(strValue, "(") > 0 Then Return True
        If InStr(strValue, ")") > 0 Then Return True

    End Function

    Function ReplaceStringTable(ByVal strURL As String) As String
        Dim strTemp, strBuffer, strSubString, strChar As String
        Dim alString, alLabel As ArrayList
        Dim ii As Short

        strBuffer = ""
        strSubString = ""
        alString = New ArrayList
        strSubString = ""
        alLabel = New ArrayList
        strTemp = strURL

        For ii = 0 To strURL.Length - 1
            strChar = strURL(ii)
            ' Every [ restarts the buffer, so in [a[b] only [b] is captured.
            If strChar = "[" Then
                strBuffer = ""
                strSubString = ""
                strBuffer &= strChar
            ElseIf strChar = "]" And strBuffer.EndsWith("}") = False Then
                strBuffer &= strChar
                alString.Add(strBuffer)
                alLabel.Add("[{K2.StringTable(""" & strSubString & """)}]")
                strBuffer = ""
                strSubString = ""
            ElseIf strBuffer.Length >= 1 Then
                strSubString &= strChar
                strBuffer &= strChar
            End If
        Next

        For ii = 0 To alString.Count - 1
            strTemp = strTemp.Replace(alString(ii), alLabel(ii))
        Next

        Return strTemp
    End Function

    ''' <summary>
    ''' Reads the whole file with one Read call into an array sized to the file's length; an empty
    ''' file gives a zero-length array.
    ''' </summary>
    Public Function ReturnFileBytes(ByVal FilePath As String) As Byte()
        Dim myFile As System.IO.FileInfo = New System.IO.FileInfo(FilePath)

        Dim myFileStream As System.IO.FileStream = myFile.OpenRead()

        Dim FileBytes(myFileStream.Length() - 1) As Byte

        myFileStream.Read(FileBytes, 0, myFileStream.Length())

        myFileStream.Close()

        If Not IsNothing(FileBytes) Then
            Return FileBytes
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Reports whether a space lies outside [{...}] placeholders, or whether the placeholder
    ''' markers are left unbalanced. For example, [{A B}] gives False, while A B and [{A}] B both
    ''' give True. bStart and bEnd record whether the current placeholder has been opened and
    ''' closed.
    ''' </summary>
    Public Function K2FieldDoesContainSpaces(ByVal strK2Field As String) As Boolean
        Dim bStart, bEnd As Boolean
        Dim i As Integer
        Dim tmp As String

        bStart = False
        bEnd = False

        For i = 0 To strK2Field.Length - 1
            tmp = Mid(strK2Field, i + 1, 1)
            If (i + 2) <= strK2Field.Length Then
                ' A finished placeholder, with both flags set, is cleared one step after its }, so
                ' the text that follows is checked for spaces again.
                If (bStart = True) And (bEnd = True) Then
                    bStart = False
                    bEnd = False
                End If
                ' Markers are recognised by looking one character ahead with Mid, which is
                ' 1-based; hence i + 1 for the current character and i + 2 for the next.
                If (tmp = "[") And (Mid(strK2Field, i + 2, 1) = "{") Then bStart = True
                If (tmp = "}") And (Mid(strK2Field, i + 2, 1) = "]") Then bEnd = True
                If (tmp = " ") And (bStart = False) And (bEnd = False) Then
                    Return True
                End If
            End If
        Next i

        If (bStart = True) And (bEnd = False) Then
            ' An Error should be raised here.... but this doent really matter because it will be
            ' already be done in the parse method.
            Return True
        ElseIf (bStart = False) And (bEnd = True) Then
            ' An Error must be raised here
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Returns the process path as project\folder...\process by walking the project's folder tree
    ''' by name. It uses GetNextFolderName and the TreeView FullPath to join the names.
    ''' </summary>
    Public Function GetFullProcessFolderName(ByVal oK2Process As K2Studio.Process) As String
        Dim strTemp As String = ""
        Dim strK2Proc, strProcName, tmp1, tmp2 As String
        Dim i As Integer
        ' The TreeView is used only to join names: a node's FullPath gives its ancestors' texts
        ' joined by the default \ separator.
        Dim tvTree As New TreeView
        Dim trStart, trTree As TreeNode

        trStart = tvTree.Nodes.Add(oK2Process.Project.Name)

        ' A process whose folder is named Processes is treated as sitting at the project root, so
        ' the result is project\process.
        If oK2Process.ProcessFolder.Name = "Processes" Then
            strTemp = oK2Process.Project.Name & "/" & oK2Process.Name
            Return strTemp.Replace("/", "\")
        Else
            strTemp = oK2Process.Project.Name
            ' Each top-level folder becomes a child of the project node, and the search recurses
            ' into it; the first match ends the search.
            For i = 0 To oK2Process.Project.ProcessFolder.ProcessFolders.Count - 1
                trTree = trStart.Nodes.Add(oK2Process.Project.ProcessFolder.ProcessFolders.Item(i).Name)
                If GetNextFolderName(strTemp, oK2Process.Project.ProcessFolder.ProcessFolders.Item(i), oK2Process, trTree) = True Then
                    Return strTemp.Replace("/", "\")
                End If
            Next

        End If
    End Function

    ''' <summary>
    ''' Depth-first search that finds the process in ProcessFolder or below and writes its path into
    ''' FullFolderName. Folder and process are matched by trimmed names, not by reference, so the
    ''' first folder reached with the same folder name and process name wins.
    ''' </summary>
    Private Function GetNextFolderName(ByRef FullFolderName As String, ByVal ProcessFolder As K2Studio.ProcessFolder, ByVal oK2Process As K2Studio.Process, ByVal oTreeNode As TreeNode) As Boolean
        Dim i As Integer
        Dim trTree As TreeNode
        Dim strFullFolderList As String

        For i = 0 To ProcessFolder.Processes.Count - 1
            If ProcessFolder.Name.Trim = oK2Process.ProcessFolder.Name.Trim And ProcessFolder.Processes.Item(i).Name.Trim = oK2Process.Name.Trim Then
                ' For project P with folder A holding subfolder B that contains process X, the
                ' FullPath is P\A\B, giving P\A\B/X here; the caller's Replace then makes it
                ' P\A\B\X.
                FullFolderName = oTreeNode.FullPath & "/" & ProcessFolder.Processes.Item(i).Name.Trim()
                Return True
            End If
        Next
        For i = 0 To ProcessFolder.ProcessFolders.Count - 1
            trTree = oTreeNode.Nodes.Add(ProcessFolder.ProcessFolders.Item(i).Name)
            If GetNextFolderName(FullFolderName, ProcessFolder.ProcessFolders.Item(i), oK2Process, trTree) = True Then Return True
        Next
    End Function
    ''' <summary>
    ''' Each member picks one section element in the ProcessData XML: SP, IP, FieldLabels, CMS and
    ''' BizTalkOrc respectively.
    ''' </summary>
    Public Enum ProcessWizardType
        SharePoint
        InfoPath
        FieldLabels
        CMS
        BizTalkOrc
    End Enum

    ''' <summary>
    ''' Extracts one wizard's section from a process template's Data string. Data with a ProcessData
    ''' root returns the inner XML of the matching section, or an empty string when there is none.
    ''' Data whose first node is anything else is treated as the older single-wizard layout and
    ''' returned whole. Empty data gives an empty string, and parse errors are rethrown with their
    ''' message only.
    ''' </summary>
    Public Function GetProcessWizardData(ByVal CurrentProcessData As String, ByVal ProcessWizardType As ProcessWizardType, Optional ByVal ProcessWizardKey As String = "") As String
        Dim xmlProcessDataDoc As XmlDocument
        Dim xmlProcessDataNode As XmlNode
        Dim xmlProcessDataNodeList As XmlNodeList
        Dim xmlNodeAttribute As XmlAttribute
        Dim strXPath As String = ""


        Try

            If (CurrentProcessData.Trim.Length = 0) Then
                Return ""
            End If

            xmlProcessDataDoc = New XmlDocument
            xmlProcessDataDoc.LoadXml(CurrentProcessData)

            ' Find out of root node is ProcessData as previous version of K2.net Studio do not have this node. 
            ' This was introduced when adding two Process Wizards Forms.


            Dim strProcessWizard As String = "" 'gets the Process Wizard type that is applicable to the current child node

            ' Check if Process Wizard data has a root node
            If xmlProcessDataDoc.ChildNodes.Count > 0 Then
                ' If root node ProcessData then find the first relevant node
                If xmlProcessDataDoc.ChildNodes(0).Name = "ProcessData" Then

                    ' Maps the wizard type to its section element name; the // XPath finds the
                    ' element at any depth.
                    Select Case ProcessWizardType
                        Case GeneralMod.ProcessWizardType.SharePoint
                            strXPath = "//SP"
                        Case GeneralMod.ProcessWizardType.InfoPath
                            strXPath = "//IP"
                        Case GeneralMod.ProcessWizardType.FieldLabels
                            strXPath = "//FieldLabels"
                        Case GeneralMod.ProcessWizardType.CMS
                            strXPath = "//CMS"
                        Case GeneralMod.ProcessWizardType.BizTalkOrc
                            strXPath = "//BizTalkOrc"
                        Case Else
                            Return ""
                    End Select

                    ' Without a key the first section of that type is returned; with a key, the
                    ' section whose Name attribute equals the trimmed key, compared
                    ' case-sensitively.
                    If ProcessWizardKey.Trim.Length = 0 Then
                        xmlProcessDataNode = xmlProcessDataDoc.SelectSingleNode(strXPath)
                        If Not (xmlProcessDataNode Is Nothing) Then
                            ' InnerXml drops the section wrapper, so for FieldLabels the caller
                            ' gets back the K2FieldLabels element that SetProcessWizardData
                            ' stored.
                            Return xmlProcessDataNode.InnerXml
                        Else
                            Return ""
                        End If
                    Else
                        xmlProcessDataNodeList = xmlProcessDataDoc.SelectNodes(strXPath)
                        If Not IsNothing(xmlProcessDataNodeList) Then
                            If xmlProcessDataNodeList.Count > 0 Then
                                For Each xmlProcessDataNode In xmlProcessDataNodeList
                                    xmlNodeAttribute = xmlProcessDataNode.Attributes("Name")
                                    If Not IsNothing(xmlNodeAttribute) Then
                                        If xmlNodeAttribute.Value = ProcessWizardKey.Trim Then
                                            Return (xmlProcessDataNode.InnerXml)
                                        End If
                                    End If
                                Next
                                Return ""
                            Else
                                Return ""
                            End If

                        Else
                            Return ""
                        End If
                    End If

                Else ' root node is not ProcessData
                    ' Data in the older layout is returned whole, whatever type or key was asked
                    ' for.
                    Return CurrentProcessData
                End If
            Else
                Return ""
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try


    End Function


    ''' <summary>
    ''' Stores NewData as one wizard's section and returns the whole ProcessData XML, which the
    ''' caller writes back to the template. Each section is an element named for the wizard type
    ''' with a Name attribute that holds the key, or is empty. For example, empty CurrentData plus
    ''' FieldLabels data gives &lt;ProcessData&gt;&lt;FieldLabels
    ''' Name=""&gt;&lt;K2FieldLabels&gt;…&lt;/K2FieldLabels&gt;&lt;/FieldLabels&gt;&lt;/ProcessData&gt;.
    ''' Other sections already present are kept unchanged.
    ''' </summary>
    Public Function SetProcessWizardData(ByVal CurrentData As String, ByVal NewData As String, ByVal ProcessWizardType As ProcessWizardType, Optional ByVal ProcessWizardKey As String = "") As String
        Dim xmlProcessDataDoc As XmlDocument
        Dim xmlProcessDataNode As XmlNode
        Dim xmlParentNode As XmlNode
        Dim xmlProcessDataNodeList As XmlNodeList
        Dim xmlNodeAttribute As XmlAttribute

        Dim strXPath As String = ""
        Dim strProcessDataNode As String = ""
        Dim bCreateNewRoot As Boolean = False


        Try
            xmlProcessDataDoc = New XmlDocument

            ' Empty NewData is refused. Otherwise NewData is reduced to its root element's markup,
            ' which drops any XML declaration or comment so that it can be set as a section's
            ' InnerXml.
            If NewData.Trim.Length = 0 Then
                Throw New Exception("The ProcessWizard Data is empty")
            Else
                xmlProcessDataDoc.LoadXml(NewData)
                For Each xmlNode As XmlNode In xmlProcessDataDoc.ChildNodes
                    If xmlNode.NodeType = XmlNodeType.Element Then
                        NewData = xmlNode.OuterXml
                    End If
                Next
                xmlProcessDataDoc = Nothing
                xmlProcessDataDoc = New XmlDocument
            End If

            ' Empty CurrentData means a fresh ProcessData root is built below.
            If CurrentData.Trim.Length = 0 Then
                bCreateNewRoot = True
            Else
                xmlProcessDataDoc.LoadXml(CurrentData)
                For Each xmlNode As XmlNode In xmlProcessDataDoc.ChildNodes
                    If xmlNode.NodeType = XmlNodeType.Element Then
                        If xmlNode.Name = "ProcessData" Then
                            xmlParentNode = xmlNode
                        Else
                            ' Root element is not ProcessData - This is the first time a ProcessWizard is used
                            bCreateNewRoot = True
                            ' Data in the older layout is replaced: a new, empty document is used,
                            ' and the old content is not carried into the result.
                            xmlProcessDataDoc = New XmlDocument
                        End If
                    End If
                Next
            End If

            Select Case ProcessWizardType
                Case GeneralMod.ProcessWizardType.SharePoint
                    strXPath = "//SP"
                    strProcessDataNode = "SP"
                Case GeneralMod.ProcessWizardType.InfoPath
                    strXPath = "//IP"
                    strProcessDataNode = "IP"
                Case GeneralMod.ProcessWizardType.FieldLabels
                    strXPath = "//FieldLabels"
                    strProcessDataNode = "FieldLabels"
                Case GeneralMod.ProcessWizardType.CMS
                    strXPath = "//CMS"
                    strProcessDataNode = "CMS"
                Case GeneralMod.ProcessWizardType.BizTalkOrc
                    strXPath = "//BizTalkOrc"
                    strProcessDataNode = "BizTalkOrc"
                Case Else
                    Throw New Exception("This Process Wizard Type is not supported")
            End Select

            ' The new ProcessData element is not attached to the document; its OuterXml is
            ' returned directly.
            If bCreateNewRoot Then
                xmlParentNode = xmlProcessDataDoc.CreateElement("ProcessData")
                xmlProcessDataNode = xmlProcessDataDoc.CreateElement(strProcessDataNode)
                xmlParentNode.AppendChild(xmlProcessDataNode)
                If Not IsNothing(xmlProcessDataNode) Then
                    xmlNodeAttribute = xmlProcessDataDoc.CreateAttribute("Name")
                    If Not IsNothing(xmlNodeAttribute) Then
                        If ProcessWizardKey.Trim.Length > 0 Then
                            xmlNodeAttribute.Value = ProcessWizardKey.Trim
                        End If
                    End If
                    xmlProcessDataNode.Attributes.Append(xmlNodeAttribute)
                    xmlProcessDataNode.InnerXml = NewData.Trim
                End If
                Return xmlParentNode.OuterXml
            Else
                ' Without a key, the first section of this type is overwritten, or a new one is
                ' added with an empty Name.
                If ProcessWizardKey.Trim.Length = 0 Then
                    xmlProcessDataNode = xmlProcessDataDoc.SelectSingleNode(strXPath)
                    If Not (xmlProcessDataNode Is Nothing) Then
                        xmlProcessDataNode.InnerXml = NewData
                    Else
                        xmlProcessDataNode = xmlProcessDataDoc.CreateElement(strProcessDataNode)
                        xmlParentNode.AppendChild(xmlProcessDataNode)
                        xmlNodeAttribute = xmlProcessDataDoc.CreateAttribute("Name")
                        xmlProcessDataNode.Attributes.Append(xmlNodeAttribute)
                        xmlProcessDataNode.InnerXml = NewData.Trim
                    End If
                    Return xmlParentNode.OuterXml
                Else
                    ' With a key, every section whose Name matches is overwritten; if none
                    ' matches, a new section is appended. Keys therefore work as section
                    ' identities.
                    xmlProcessDataNodeList = xmlProcessDataDoc.SelectNodes(strXPath)
                    If Not IsNothing(xmlProcessDataNodeList) Then
                        Dim bUpdateSuccessful As Boolean = False
                        For Each xmlProcessDataNode In xmlProcessDataNodeList
                            xmlNodeAttribute = xmlProcessDataNode.Attributes("Name")
                            If Not IsNothing(xmlNodeAttribute) Then
                                If xmlNodeAttribute.Value = ProcessWizardKey.Trim Then
                                    xmlProcessDataNode.InnerXml = NewData.Trim
                                    bUpdateSuccessful = True
                                End If
                            End If
                        Next
                        If Not bUpdateSuccessful Then
                            xmlProcessDataNode = xmlProcessDataDoc.CreateElement(strProcessDataNode)
                            xmlParentNode.AppendChild(xmlProcessDataNode)
                            If Not IsNothing(xmlProcessDataNode) Then
                                xmlNodeAttribute = xmlProcessDataDoc.CreateAttribute("Name")
                                If Not IsNothing(xmlNodeAttribute) Then
                                    If ProcessWizardKey.Trim.Length > 0 Then
                                        xmlNodeAttribute.Value = ProcessWizardKey.Trim
                                    End If
                                End If
                                xmlProcessDataNode.Attributes.Append(xmlNodeAttribute)
                                xmlProcessDataNode.InnerXml = NewData.Trim
                            End If
                        End If
                        Return xmlParentNode.OuterXml
                    Else ' XPath does not exist yet
                        xmlProcessDataNode = xmlProcessDataDoc.CreateElement(strProcessDataNode)
                        xmlParentNode.AppendChild(xmlProcessDataNode)
                        If Not IsNothing(xmlProcessDataNode) Then
                            xmlNodeAttribute = xmlProcessDataDoc.CreateAttribute("Name")
                            If Not IsNothing(xmlNodeAttribute) Then
                                If ProcessWizardKey.Trim.Length > 0 Then
                                    xmlNodeAttribute.Value = ProcessWizardKey.Trim
                                End If
                            End If
                            xmlProcessDataNode.Attributes.Append(xmlNodeAttribute)
                            xmlProcessDataNode.InnerXml = NewData.Trim
                        End If
                        Return xmlParentNode.OuterXml
                    End If
                End If
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Adds ServerName as an export server unless one with the same Server value already exists,
    ''' compared trimmed and case-insensitively. New entries use Windows authentication and an empty
    ''' connection string, and a Nothing project is ignored.
    ''' </summary>
    Public Sub AddExportServer(ByVal K2Project As K2Studio.Project, ByVal ServerName As String)
        Dim ix As Integer
        Dim bExists As Boolean
        Dim oExportServer As K2Studio.ExportServer

        Try
            bExists = False
            If Not (K2Project Is Nothing) Then
                For ix = 0 To K2Project.ExportServers.Count - 1
                    If K2Project.ExportServers.Item(ix).Server.Trim.ToLower = ServerName.Trim.ToLower Then
                        bExists = True
                        Exit For
                    End If
                Next
                If Not bExists Then
                    oExportServer = K2Project.ExportServers.Add(ServerName)
                    oExportServer.Server = ServerName
                    oExportServer.WindowsAuthentication = True
                    oExportServer.ConnectionString = ""
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts the data field's K2String, trimmed, at the caret, then puts the caret after it and
    ''' scrolls it into view. For example, text abcd with the caret at 2 becomes ab + K2String + cd.
    ''' TypeOf ... Is is False for Nothing, so a Nothing control is left alone.
    ''' </summary>
    Public Sub SetDataInControl(ByVal oDataField As SourceCode.K2Utilities.DataField, ByRef cControl As TextBox)
        If TypeOf cControl Is TextBox Then
            Dim strText As String
            Dim strLeft As String
            Dim strRight As String
            Dim iSelectionStart As Integer

            iSelectionStart = cControl.SelectionStart
            strLeft = Mid(cControl.Text, 1, iSelectionStart)
            strRight = Mid(cControl.Text, iSelectionStart + 1, (cControl.Text.Length - iSelectionStart + 1))
            cControl.Text = strLeft & oDataField.K2String.Trim & strRight
            cControl.SelectedText = ""
            cControl.SelectionStart = iSelectionStart + oDataField.K2String.Length
            cControl.Focus()
            cControl.ScrollToCaret()
        End If
    End Sub

    ''' <summary>
    ''' Inserts a field in label form at the caret. GetFieldLabel returns [{Label}] when the process
    ''' has a label for this K2String, and the K2String itself otherwise; the caret then moves past
    ''' the trimmed insert.
    ''' </summary>
    Public Sub SetDataInControl(ByVal oBrowserDataField As SourceCode.K2Utilities.DataBrowserField, ByRef cControl As TextBox)

        If TypeOf cControl Is TextBox Then
            Dim strText As String
            Dim strLeft As String
            Dim strRight As String
            Dim iSelectionStart As Integer
            Dim strNewString As String

            iSelectionStart = cControl.SelectionStart
            strNewString = ""
            strLeft = Mid(cControl.Text, 1, iSelectionStart)
            strRight = Mid(cControl.Text, iSelectionStart + 1, (cControl.Text.Length - iSelectionStart + 1))
            strNewString = GetFieldLabel(oBrowserDataField.K2Process, oBrowserDataField.K2String.Trim)
            cControl.Text = strLeft & strNewString & strRight
            cControl.SelectedText = ""
            cControl.SelectionStart = iSelectionStart + strNewString.Trim.Length
            cControl.Focus()
            cControl.ScrollToCaret()
        End If
    End Sub

    ''' <summary>
    ''' Returns the Server attribute of K2Server/DefaultSMTPServer in K2Server.Config beside this
    ''' assembly, or an empty string when the element or attribute is missing. A missing or
    ''' malformed file throws, and the error is rethrown as a plain Exception.
    ''' </summary>
    Function GetDefaultSMTPServer() As String
        Dim ix As Integer
        Dim xmlServerConfigDoc As XmlDocument
        Dim xmlNode As XmlNode
        Dim strFilePath As String
        Dim strSMTPServer As String

        Try
            strFilePath = ""
            strSMTPServer = ""

            ix = Len(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ".dll")
            ' The folder is found by cutting the assembly name plus .dll off the end of Location.
            ' For example, D:\Tools\Lib.dll with name Lib cuts 7 characters and leaves D:\Tools\.
            ' This relies on the file being named after the assembly.
            strFilePath = System.Reflection.Assembly.GetExecutingAssembly.Location.Substring(0, System.Reflection.Assembly.GetExecutingAssembly.Location.Length - ix)

            If strFilePath.Length > 0 Then
                strFilePath &= "K2Server.Config"
                xmlServerConfigDoc = New XmlDocument
                xmlServerConfigDoc.Load(strFilePath)
                If Not (xmlServerConfigDoc Is Nothing) Then
                    xmlNode = xmlServerConfigDoc.SelectSingleNode("K2Server/DefaultSMTPServer/@Server")
                    If Not (xmlNode Is Nothing) Then
                        strSMTPServer = xmlNode.Value
                    End If
                End If
                Return strSMTPServer
            Else
                Return ""
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds the credentials for requests to ServerURL. It starts from the default Negotiate and
    ''' NTLM credentials and switches to BASIC when K2Server.Config asks for it. An invalid URL
    ''' throws from the Uri constructor before any Try is reached.
    ''' </summary>
    Function GetCredentials(ByVal ServerURL As String) As System.Net.CredentialCache
        Dim objCredentialCache As New System.Net.CredentialCache
        Dim objNetworkCredential As System.Net.NetworkCredential
        Dim uSharePointSite As New Uri(ServerURL)

        ' Get Negotiate Credentials (KERBEROS/NTLM)
        Try
            ' Each scheme sits in its own Try, so a failure for one does not stop the other.
            objNetworkCredential = System.Net.CredentialCache.DefaultCredentials.GetCredential(uSharePointSite, "Negotiate")
            objCredentialCache.Add(uSharePointSite, "Negotiate", objNetworkCredential)
        Catch
        End Try

        ' Get NTLM Credentials
        Try
            objNetworkCredential = System.Net.CredentialCache.DefaultCredentials.GetCredential(uSharePointSite, "NTLM")
            objCredentialCache.Add(uSharePointSite, "NTLM", objNetworkCredential)
        Catch
        End Try

        'Attempt to read credentials from SharePoint Credentials
        Dim bHasCredentials As Boolean
        Dim strUsername As String
        Dim strPassword As String
        Dim strDomain As String

        ' When basic authentication is configured, the whole cache is replaced by one that holds
        ' only a BASIC entry, so the Negotiate and NTLM entries above are not returned.
        Try
            bHasCredentials = GetBasicCredentialDetail(strUsername, strPassword, strDomain)
            If bHasCredentials = True Then
                'create Networkcredentials object with username and password and also create credentialcache object
                Dim nwcBasic As System.Net.NetworkCredential
                Dim basicCredentialCache As System.Net.CredentialCache

                nwcBasic = New System.Net.NetworkCredential(strUsername, strPassword, strDomain)

                basicCredentialCache = New System.Net.CredentialCache()
                basicCredentialCache.Add(uSharePointSite, "BASIC", nwcBasic)

                objCredentialCache = basicCredentialCache

            End If
        Catch
        End Try

        Return objCredentialCache

    End Function

    ''' <summary>
    ''' Reads basic-auth settings from the //SharePoint element of K2Server.Config in the assembly's
    ''' folder, filling the ByRef arguments. Any missing element, unreadable file or conversion
    ''' error lands in the Catch and returns False.
    ''' </summary>
    Private Function GetBasicCredentialDetail(ByRef UserName As String, ByRef Password As String, ByRef Domain As String) As Boolean
        Dim xmlDoc As New XmlDocument

        Try
            Dim strAppDomain As String = System.Reflection.Assembly.GetExecutingAssembly.Location.ToString
            strAppDomain = strAppDomain.Substring(0, strAppDomain.LastIndexOf("\") + 1)
            strAppDomain &= "K2Server.Config"

            xmlDoc.Load(strAppDomain)
            Dim xmlNode As XmlNode
            Dim bBasicAuth As Boolean
            xmlNode = xmlDoc.SelectSingleNode("//SharePoint")
            If xmlNode Is Nothing Then Return False

            ' InnerText is converted to Boolean by VB's rules; text that can't be converted
            ' throws, which the Catch turns into False.
            bBasicAuth = xmlNode.SelectSingleNode("./BasicAuthentication").InnerText
            If bBasicAuth = False Then Return False

            UserName = xmlNode.SelectSingleNode("./UserName").InnerText
            Password = xmlNode.SelectSingleNode("./Password").InnerText
            Domain = xmlNode.SelectSingleNode("./Domain").InnerText

            ' The user name and domain must be non-blank, while the password may be empty. The
            ' ByRef values may already be filled when False is returned here.
            If UserName.Trim = "" Or Domain.Trim = "" Then Return False

            xmlDoc = Nothing

        Catch
            xmlDoc = Nothing
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Returns project\folder...\process by matching folders by reference, unlike
    ''' GetFullProcessFolderName, which matches by name. A process in the project's root folder
    ''' gives project\process.
    ''' </summary>
    Function DetermineProcessFullName(ByVal Process As K2Studio.Process) As String
        Dim i As Integer
        Dim ProcessName As String

        Try
            ProcessName = ""
            If Process.Project.ProcessFolder Is Process.ProcessFolder Then
                Return Process.Project.Name & "\" & Process.Name
            Else
                For i = 0 To Process.Project.ProcessFolder.ProcessFolders.Count - 1
                    ' ProcessName is reset for each top-level folder, because a failed search
                    ' leaves that folder's name appended.
                    ProcessName = Process.Project.Name
                    If SearchProcessFoldersForProcess(ProcessName, Process.Project.ProcessFolder.ProcessFolders.Item(i), Process) Then
                        Return ProcessName
                    End If
                Next i
            End If
        Catch e As Exception
            Throw New Exception(e.Message)
        End Try
    End Function

    ''' <summary>
    ''' Appends folder names to ProcessName while it descends and returns True once oProcess's own
    ''' folder is reached. For project P, folder A and subfolder B holding process X, the result is
    ''' P\A\B\X.
    ''' </summary>
    Private Function SearchProcessFoldersForProcess(ByRef ProcessName As String, ByVal oParentProcessFolder As K2Studio.ProcessFolder, ByVal oProcess As K2Studio.Process) As Boolean
        Dim temp As String
        Dim i As Integer

        Try
            If (oParentProcessFolder Is oProcess.ProcessFolder) Then
                ProcessName = ProcessName & "\" & oParentProcessFolder.Name & "\" & oProcess.Name
                Return True
            Else
                ProcessName = ProcessName & "\" & oParentProcessFolder.Name
                temp = ProcessName

                If oParentProcessFolder.ProcessFolders.Count > 0 Then
                    For i = 0 To oParentProcessFolder.ProcessFolders.Count - 1
                        If SearchProcessFoldersForProcess(ProcessName, oParentProcessFolder.ProcessFolders.Item(i), oProcess) Then
                            Return True
                        End If
                        ' Undoes the name a failed subfolder search appended, so the next sibling
                        ' starts from this folder's path.
                        ProcessName = temp
                    Next
                Else
                    Return False
                End If
            End If
        Catch e As Exception
            Throw New Exception(e.Message)
        End Try
    End Function

    ''' <summary>
    ''' Looks up the label stored for a K2String in the process's FieldLabels data, a K2FieldLabels
    ''' element whose K2Label children carry K2String and Label attributes. A match returns
    ''' [{Label}], or the bare label when ReturnEmpty is set. No match returns K2String, or an empty
    ''' string when ReturnEmpty is set.
    ''' </summary>
    Public Function GetFieldLabel(ByVal oProcess As K2Studio.Process, ByVal K2String As String, Optional ByVal ReturnEmpty As Boolean = False) As String
        Dim strData As String
        Dim xmlDataDoc As XmlDocument
        Dim xmlDataNode As XmlNode

        Try
            strData = GetProcessWizardData(oProcess.Template.Data, ProcessWizardType.FieldLabels)
            If strData.Trim.Length > 0 Then
                xmlDataDoc = New XmlDocument
                xmlDataDoc.LoadXml(strData)
                For Each xmlDataNode In xmlDataDoc.FirstChild.ChildNodes
                    ' K2String is matched exactly: the stored value is trimmed but the argument is
                    ' not, and the comparison is case-sensitive.
                    If xmlDataNode.Attributes("K2String").Value.Trim = K2String Then
                        If ReturnEmpty Then
                            Return xmlDataNode.Attributes("Label").Value.Trim
                        Else
                            Return "[{" & xmlDataNode.Attributes("Label").Value.Trim & "}]"
                        End If
                    End If
                Next
                If ReturnEmpty Then
                    Return ""
                Else
                    Return K2String
                End If
            Else
                If ReturnEmpty Then
                    Return ""
                Else
                    Return K2String
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the K2Label elements of the process's label data, or Nothing when there is none. The
    ''' list belongs to a local document, so changes made through it are not written back to the
    ''' template.
    ''' </summary>
    Public Function GetFieldLabels(ByVal oProcess As K2Studio.Process) As XmlNodeList
        Dim strData As String
        Dim xmlDataDoc As XmlDocument
        Dim xmlDataNode As XmlNode

        Try
            strData = GetProcessWizardData(oProcess.Template.Data, ProcessWizardType.FieldLabels)
            If strData.Trim.Length > 0 Then
                xmlDataDoc = New XmlDocument
                xmlDataDoc.LoadXml(strData)
                Return xmlDataDoc.FirstChild.ChildNodes
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Removes the first label entry whose Label matches, trimmed and case-insensitively, and saves
    ''' the FieldLabels section back to the template. With no label data at all it returns True; if
    ''' no label matches, control reaches the end and the function returns False.
    ''' </summary>
    Public Function DeleteFieldLabel(ByVal oProcess As K2Studio.Process, ByVal K2Label As String) As Boolean
        Dim strData As String
        Dim xmlDataDoc As XmlDocument
        Dim xmlDataNode As XmlNode

        Try
            strData = GetProcessWizardData(oProcess.Template.Data, ProcessWizardType.FieldLabels)
            If strData.Trim.Length > 0 Then
                xmlDataDoc = New XmlDocument
                xmlDataDoc.LoadXml(strData)
                For Each xmlDataNode In xmlDataDoc.FirstChild.ChildNodes
                    If xmlDataNode.Attributes("Label").Value.Trim.ToUpper = K2Label.Trim.ToUpper Then
                        xmlDataDoc.FirstChild.RemoveChild(xmlDataNode)
                        oProcess.Template.Data = SetProcessWizardData(oProcess.Template.Data, xmlDataDoc.OuterXml, ProcessWizardType.FieldLabels)
                        Return True
                    End If
                Next
            Else
                Return True
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Maps a label, given bare or as [{Label}], to its stored K2String. The label comparison is
    ''' trimmed and case-insensitive. The fallbacks below decide what unknown text becomes.
    ''' </summary>
    Public Function GetFieldLabelK2String(ByVal oProcess As K2Studio.Process, ByVal K2Label As String, Optional ByVal ReturnEmpty As Boolean = False) As String
        Dim strData As String
        Dim xmlDataDoc As XmlDocument
        Dim xmlDataNode As XmlNode
        Dim strLabel As String

        Try
            strData = GetProcessWizardData(oProcess.Template.Data, ProcessWizardType.FieldLabels)
            strLabel = K2Label
            ' When both markers appear, the first two and last two characters are cut, so
            ' [{Manager}] becomes Manager.
            If (InStr(K2Label, "[{") > 0) And (InStr(K2Label, "}]") > 0) Then
                strLabel = Left(K2Label, K2Label.Length - 2)
                strLabel = Right(strLabel, strLabel.Length - 2)
            End If
            If strData.Trim.Length > 0 Then
                xmlDataDoc = New XmlDocument
                xmlDataDoc.LoadXml(strData)
                For Each xmlDataNode In xmlDataDoc.FirstChild.ChildNodes
                    If xmlDataNode.Attributes("Label").Value.Trim.ToUpper = strLabel.Trim.ToUpper Then
                        Return xmlDataNode.Attributes("K2String").Value.Trim
                    End If
                Next
                If ReturnEmpty Then
                    Return ""
                Else
                    ' Unknown text without K2. becomes [{K2_InvalidLabel("Manager")}] for Manager,
                    ' which GetK2Str and GetK2StrCSharp then leave unquoted as a call. Text that
                    ' contains K2. is taken to be a field reference already and is returned as
                    ' given.
                    If InStr(K2Label, "K2.") <= 0 Then
                        Return "[{K2_InvalidLabel(""" & strLabel & """)}]"
                    Else
                        Return K2Label
                    End If
                End If
            Else
                If ReturnEmpty Then
                    Return ""
                Else
                    ' With no label data at all, the input is returned unchanged, which
                    ' ReplaceLabels reads as "nothing to substitute".
                    Return K2Label
                End If
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Binds Label to K2String in the process's label data and saves the data through
    ''' SetProcessWizardData. It asks the user before overwriting an existing binding of either
    ''' value and returns False when the user declines. When there is no label data yet, it creates
    ''' the K2FieldLabels root with a single entry.
    ''' </summary>
    Public Function SetFieldLabel(ByVal oProcess As K2Studio.Process, ByVal K2String As String, ByVal K2Label As String) As Boolean
        Dim strData As String
        Dim xmlDataDoc As XmlDocument
        Dim xmlDataNode As XmlNode
        Dim xmlChildNode As XmlElement
        Dim xmlParentNode As XmlElement
        Dim xmlAttribute As XmlAttribute
        Dim iReturn As MsgBoxResult
        Dim oChildNode As Object
       
        Try
            strData = GetProcessWizardData(oProcess.Template.Data, ProcessWizardType.FieldLabels)
            xmlDataDoc = New XmlDocument
            If strData.Trim.Length > 0 Then
                xmlDataDoc.LoadXml(strData)
                For Each xmlDataNode In xmlDataDoc.FirstChild.ChildNodes
                    ' First pass: the K2String already has a label. The same label, compared
                    ' case-insensitively, needs no change; a different label is renamed if the
                    ' user agrees.
                    If xmlDataNode.Attributes("K2String").Value.Trim = K2String Then
                        If xmlDataNode.Attributes("Label").Value.Trim.ToUpper = K2Label.Trim.ToUpper Then
                            Return True
                        Else
                            iReturn = MsgBox("The Label (""" & xmlDataNode.Attributes("Label").Value.Trim & """) already exists with the selected datafield," _
                                & vbNewLine & "would you like to replace this Label with """ & K2Label & """?", MsgBoxStyle.YesNo, K2STUDIOHEADING)
                            If iReturn = MsgBoxResult.Yes Then
                                ' Before renaming, any other entry that already holds the new
                                ' label is offered for removal, so the rename does not leave two
                                ' entries with the same label; declining cancels the whole change.
                                For Each oChildNode In xmlDataDoc.FirstChild.ChildNodes
                                    If oChildNode.Attributes("Label").Value.Trim = K2Label Then
                                        iReturn = MsgBox("The K2String (""" & oChildNode.Attributes("K2String").Value.Trim _
                                                        & """) already exists with the Label: """ & K2Label & """," & vbNewLine _
                                                        & "would you like to replace this K2String with Label """ & K2Label & """?", MsgBoxStyle.YesNo, K2STUDIOHEADING)
                                        If iReturn = MsgBoxResult.Yes Then
                                            xmlDataDoc.FirstChild.RemoveChild(oChildNode)
                                        Else
                                            Return False
                                        End If
                                    End If
                                Next
                                xmlDataNode.Attributes("K2String").Value = K2String.Trim
                                xmlDataNode.Attributes("Label").Value = K2Label.Trim
                                oProcess.Template.Data = SetProcessWizardData(oProcess.Template.Data, xmlDataDoc.OuterXml, ProcessWizardType.FieldLabels)
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    End If
                Next
                ' Second pass: the label is already bound to a different K2String, which is
                ' replaced if the user agrees.
                For Each xmlDataNode In xmlDataDoc.FirstChild.ChildNodes
                    If xmlDataNode.Attributes("Label").Value.Trim = K2Label Then
                        If xmlDataNode.Attributes("K2String").Value.Trim.ToUpper = K2String.Trim.ToUpper Then
                            Return True
                        Else
                            If MsgBox("The K2String (""" & xmlDataNode.Attributes("K2String").Value.Trim _
                                & """) already exists with the Label: """ & K2Label & """," & vbNewLine _
                                & "would you like to replace this K2String with Label """ & K2Label & """?", MsgBoxStyle.YesNo, K2STUDIOHEADING) = MsgBoxResult.Yes Then
                                xmlDataNode.Attributes("K2String").Value = K2String.Trim
                                xmlDataNode.Attributes("Label").Value = K2Label.Trim
                                oProcess.Template.Data = SetProcessWizardData(oProcess.Template.Data, xmlDataDoc.OuterXml, ProcessWizardType.FieldLabels)
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    End If
                Next
                ' Neither value is known yet, so a new K2Label entry is appended.
                xmlChildNode = xmlDataDoc.CreateElement("K2Label")
                xmlAttribute = xmlDataDoc.CreateAttribute("K2String")
                xmlAttribute.Value = K2String.Trim
                xmlChildNode.Attributes.Append(xmlAttribute)
                xmlAttribute = xmlDataDoc.CreateAttribute("Label")
                xmlAttribute.Value = K2Label.Trim
                xmlChildNode.Attributes.Append(xmlAttribute)
                xmlDataDoc.FirstChild.AppendChild(xmlChildNode)
                oProcess.Template.Data = SetProcessWizardData(oProcess.Template.Data, xmlDataDoc.OuterXml, ProcessWizardType.FieldLabels)
                Return True
            Else
                xmlParentNode = xmlDataDoc.CreateElement("K2FieldLabels")
                xmlDataDoc.AppendChild(xmlParentNode)
                xmlChildNode = xmlDataDoc.CreateElement("K2Label")
                xmlAttribute = xmlDataDoc.CreateAttribute("K2String")
                xmlAttribute.Value = K2String.Trim
                xmlChildNode.Attributes.Append(xmlAttribute)
                xmlAttribute = xmlDataDoc.CreateAttribute("Label")
                xmlAttribute.Value = K2Label.Trim
                xmlChildNode.Attributes.Append(xmlAttribute)
                xmlParentNode.AppendChild(xmlChildNode)
                oProcess.Template.Data = SetProcessWizardData(oProcess.Template.Data, xmlDataDoc.OuterXml, ProcessWizardType.FieldLabels)
                Return True
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the value of variable Name from the string table of the export server whose Name
    ''' matches Server, both compared case-insensitively. When nothing matches, control reaches the
    ''' end and the result is Nothing; ResolveStringTableValue relies on that.
    ''' </summary>
    Public Function GetStringTableValue(ByRef K2Process As K2Studio.Process, ByVal Server As String, ByVal Name As String) As String
        Dim st As K2Studio.StringTable
        Dim es As K2Studio.ExportServer
        Dim i, ii As Integer

        If K2Process.Project.ExportServers.Count > 0 Then
            For ii = 0 To K2Process.Project.ExportServers.Count - 1
                If K2Process.Project.ExportServers.Item(ii).Name.ToUpper = Server.ToUpper Then
                    es = K2Process.Project.ExportServers.Item(ii)
                    st = es.StringTable
                    For i = 0 To st.Count - 1
                        If st.Item(i).Name.ToUpper = Name.ToUpper Then
                            Return st.Item(i).Value
                        End If
                    Next
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Adds one entry per export server whose string table has Name, mapping the server name to
    ''' that value, and raises Count for each. Count is only incremented, so callers pass 0. Only
    ''' the first match per server is taken; StringDictionary.Add throws on a duplicate server name.
    ''' </summary>
    Public Sub GetStringTableVariables(ByRef K2Process As K2Studio.Process, ByVal Name As String, ByRef Count As Integer, ByRef Servers As Specialized.StringDictionary)
        Dim st As K2Studio.StringTable
        Dim es As K2Studio.ExportServer
        Dim i, ix As Integer

        If K2Process.Project.ExportServers.Count > 0 Then
            For ix = 0 To K2Process.Project.ExportServers.Count - 1
                es = K2Process.Project.ExportServers.Item(ix)
                st = es.StringTable
                For i = 0 To st.Count - 1
                    If st.Item(i).Name.ToUpper = Name.ToUpper Then
                        Count += 1
                        Servers.Add(es.Name, st.Item(i).Value)
                        Exit For
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Resolves Display to a concrete Value and the xPath that records where the value came from.
    ''' Text that isn't a string-table reference is passed through as Value. A reference is first
    ''' looked up with the server and name from ServerUrlxPath; when that fails, the variable is
    ''' searched across all export servers, and xPath is rebuilt from the server found.
    ''' </summary>
    Function ResolveStringTableValue(ByVal K2Process As K2Studio.Process, ByVal Display As String, ByVal ServerUrlxPath As String, ByRef Value As String, ByRef xPath As String)
        Dim AssignItem As String = GetFieldLabelK2String(K2Process, Display)
        Dim CurrentString As String
        Dim sCount As Integer
        Dim kv As Collections.DictionaryEntry
        Dim dictServerValues As Specialized.StringDictionary
        Dim sEntryValue As String
        Dim End1, Start As Integer
        Dim sServerName As String

        ' A mapped string of two characters or fewer can't be a placeholder, so Display is taken
        ' literally.
        If (AssignItem.Length <= 2) Then
            Value = Display
        ElseIf (AssignItem.Substring(0, 2) = "[{" AndAlso Mid(AssignItem, 3, 14).ToUpper <> "K2.StringTable".ToUpper) Then
            Value = Display
        Else
            Try
                Dim sArr() As String
                If Display <> "" Then
                    If Display.IndexOf("[{") >= 0 Then
                        ' The path has the form that the Catch below builds:
                        ' StringTable/dev/SiteUrl gives server dev and variable SiteUrl.
                        sArr = ServerUrlxPath.Split("/")
                        Value = GetStringTableValue(K2Process, sArr(1), sArr(2))
                        xPath = ServerUrlxPath
                    Else
                        Value = Display
                        xPath = ""
                    End If
                End If

                ' Throwing here sends a failed lookup into the fallback below. A path with fewer
                ' than three / parts also ends up there, through the index error it raises.
                If Value Is Nothing Then
                    Throw New Exception("")
                End If
            Catch e As Exception
                CurrentString = Display
                ' The variable name is the text between the first and the last quote of Display,
                ' so [{K2.StringTable("SiteUrl")}] gives SiteUrl.
                Start = CurrentString.IndexOf("""") + 1
                End1 = CurrentString.LastIndexOf("""")
                CurrentString = CurrentString.Substring(Start, End1 - Start)
                dictServerValues = New Specialized.StringDictionary
                GetStringTableVariables(K2Process, CurrentString, sCount, dictServerValues)

                ' With one server, its value and name are used directly. With none, the error is
                ' thrown to the caller.
                If sCount = 1 Then
                    For Each kv In dictServerValues
                        sEntryValue = kv.Value
                        sServerName = kv.Key
                        Exit For
                    Next
                Else
                    If sCount = 0 Then
                        Throw New Exception("String table variable not found." & vbCrLf & "Please reselect a string table variable.")

                    Else
                        ' With several servers, the value is accepted only if every server holds
                        ' the same text, compared case-insensitively; the first entry's server
                        ' goes into the path.
                        Dim bFirst As Boolean = False
                        For Each kv In dictServerValues
                            If bFirst = False Then
                                bFirst = True
                                sEntryValue = kv.Value
                                sServerName = kv.Key
                            End If
                            If (sEntryValue.ToLower <> kv.Value.ToLower) Then
                                Throw New Exception("Unable to resolve string table variable." & vbCrLf & "Please reselect a string table variable.")
                            End If
                        Next
                    End If
                End If
                ' sServerName comes from the StringDictionary, which stores its keys in lower case, so the
                ' server part of the path is lower-cased. For example, server "Dev" and variable
                ' SiteUrl give "StringTable/dev/SiteUrl".
                xPath = "StringTable/" & sServerName & "/" & CurrentString
                Value = sEntryValue
            End Try
        End If
    End Function

    ''' <summary>
    ''' Maps EnumDataType to the type names that GetK2DataType parses, so the two round-trip for
    ''' these eight types; any other value gives Undefined.
    ''' </summary>
    Public Function GetK2DataTypeString(ByVal DataType As K2Studio.EnumDataType) As String
        Select Case DataType
            Case K2Studio.EnumDataType.dtBoolean
                Return "Boolean"
            Case K2Studio.EnumDataType.dtDate
                Return "Date"
            Case K2Studio.EnumDataType.dtDecimal
                Return "Decimal"
            Case K2Studio.EnumDataType.dtDouble
                Return "Double"
            Case K2Studio.EnumDataType.dtInteger
                Return "Integer"
            Case K2Studio.EnumDataType.dtLong
                Return "Long"
            Case K2Studio.EnumDataType.dtString
                Return "String"
            Case K2Studio.EnumDataType.dtBinary
                Return "Binary"
            Case Else
                Return "Undefined"
        End Select
    End Function

    ''' <summary>
    ''' The input is trimmed and compared case-insensitively, so " string " gives dtString. Unknown
    ''' names such as Undefined fall through and return the enum's default value.
    ''' </summary>
    Public Function GetK2DataType(ByVal DataType As String) As K2Studio.EnumDataType
        Select Case DataType.Trim.ToUpper
            Case "BOOLEAN"
                Return K2Studio.EnumDataType.dtBoolean
            Case "DATE"
                Return K2Studio.EnumDataType.dtDate
            Case "DECIMAL"
                Return K2Studio.EnumDataType.dtDecimal
            Case "DOUBLE"
                Return K2Studio.EnumDataType.dtDouble
            Case "INTEGER"
                Return K2Studio.EnumDataType.dtInteger
            Case "LONG"
                Return K2Studio.EnumDataType.dtLong
            Case "STRING"
                Return K2Studio.EnumDataType.dtString
            Case "BINARY"
                Return K2Studio.EnumDataType.dtBinary
        End Select
    End Function

    ''' <summary>
    ''' Decodes XML entities. Quotes come back backslash-escaped, so &amp;quot; becomes \" and
    ''' &amp;apos; becomes \'. This reverses EscapeXML, and the input and output are both trimmed.
    ''' </summary>
    Public Function UnescapeXML(ByVal strXML As String)
        Dim strWork As String = ""

        strWork = Trim(strXML)
        strWork = strWork.Replace("&lt;", "<")
        strWork = strWork.Replace("&gt;", ">")
        ' Produces the backslash-escaped form that EscapeXML looks for, so an escape-then-unescape
        ' round trip keeps \" intact.
        strWork = strWork.Replace("&quot;", "\""")
        strWork = strWork.Replace("&apos;", "\'")
        ' &amp; is decoded last so an escaped entity stays one: &amp;lt; gives &lt;, not <.
        strWork = strWork.Replace("&amp;", "&")

        Return Trim(strWork)
    End Function

    ''' <summary>
    ''' Encodes &amp;, &lt; and &gt;, and turns the backslash-escaped quotes \" and \' into
    ''' &amp;quot; and &amp;apos;. A quote without a backslash is left as it is. For example, say
    ''' \"hi\" &amp; &lt;b&gt; becomes say &amp;quot;hi&amp;quot; &amp;amp; &amp;lt;b&amp;gt;.
    ''' </summary>
    Public Function EscapeXML(ByVal strXML As String)
        Dim strWork As String = ""

        strWork = Trim(strXML)
        ' & is encoded first, otherwise the & of the entities made below would be encoded again.
        ' So a<b gives a&lt;b rather than a&amp;lt;b.
        strWork = strWork.Replace("&", "&amp;")
        strWork = strWork.Replace("<", "&lt;")
        strWork = strWork.Replace(">", "&gt;")
        strWork = strWork.Replace("\""", "&quot;")
        strWork = strWork.Replace("\'", "&apos;")

        Return Trim(strWork)
    End Function


End Module
