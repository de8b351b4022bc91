' An escalation-rule property template: EscalationRule connects a K2Studio code item to an
' EscalationRuleItem editor, and DefaultEscalationRuleObject holds the rule settings as XML and
' writes the rule's Main method as C# or VB source. Initialize must run first, because it stores
' the code item, loads its PropertyTemplate.Data into the settings object and fills the form. Save
' reads the form back, stores the settings XML on the code item, and regenerates Code unless the
' form's optCode option is checked. Errors in Initialize and Save are shown in a message box
' rather than thrown.
Imports SourceCode.K2Utilities

Public Class EscalationRule
    Implements SourceCode.K2PTI.IPTEscalationRule
    Public m_control As New EscalationRuleItem
    Dim oEscalationRule As K2Studio.CodeItem
    ''' <summary>
    ''' Initialize hands this object to m_control as oDefaultRule, and Save later reads it back
    ''' through m_control.oDefaultRule.
    ''' </summary>
    Dim oDefaultEscalationRule As New DefaultEscalationRuleObject

    Public Function Initialize(ByVal K2EscalationRule As K2Studio.CodeItem, _
                               ByVal K2Parent As SourceCode.K2PTI.IPTParent) As Boolean Implements SourceCode.K2PTI.IPTEscalationRule.Initialize
        Try
            oEscalationRule = K2EscalationRule
            m_control.oParent = K2Parent


            ' Empty template data leaves the object's defaults in place, because the XML setter
            ' returns early.
            oDefaultEscalationRule.XML = oEscalationRule.PropertyTemplate.Data
            m_control.oDefaultRule = oDefaultEscalationRule
            m_control.PopulateForm()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "K2.net Studio")
            ' Any exception here is reported to the user and turned into False instead of being
            ' propagated.
            Return False
        End Try
        Return True
    End Function

    Public Function GetControl() As System.Windows.Forms.UserControl Implements SourceCode.K2PTI.IPTEscalationRule.GetControl
        ' This is reassigned on every call, so the control sees the item stored by the latest
        ' Initialize.
        m_control.oK2CodeItem = oEscalationRule
        Return m_control
    End Function

    Public Function Validate() As Boolean Implements SourceCode.K2PTI.IPTEscalationRule.Validate
        If (Not m_control Is Nothing) Then
            ' When optCode is checked, Save generates no code from the form, so the form's fields
            ' are not validated.
            If (Not m_control.optCode.Checked) Then
                Dim strError As String = m_control.ValidateForm.Trim
                ' ValidateForm returns error text, and an empty or whitespace-only result means
                ' the form is valid.
                If (strError.Length > 0) Then
                    MsgBox(strError, MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "K2.net Studio")
                    Return False
                End If
            End If
        End If

        Return True
    End Function

    Public Sub Save() Implements SourceCode.K2PTI.IPTEscalationRule.Save
        Try
            ' SaveForm runs first so that the stored XML and the generated code reflect the
            ' current form values.
            m_control.SaveForm()
            oEscalationRule.PropertyTemplate.Data = m_control.oDefaultRule.XML
            If (Not m_control.optCode.Checked) Then
                ' When optCode is checked, the existing Code is left as it is.
                oEscalationRule.Code = m_control.oDefaultRule.GenerateCode(oEscalationRule.Parent.Project)
            End If

            ' This is called in both cases, after Code may have changed.
            oEscalationRule.SaveCodeWindow()

        Catch ex As Exception
            ' The message is shown but not rethrown, so the caller sees Save return normally.
            MsgBox(ex.Message, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "K2.net Studio")
        End Try
    End Sub

    Public Sub Refresh(ByVal K2CodeItem As K2Studio.CodeItem) Implements SourceCode.K2PTI.IPTEscalationRule.Refresh

    End Sub
End Class

''' <summary>
''' A settings holder whose state the XML property writes and reads through XMLHelper under a
''' "Settings" root. UseTimeSpan takes priority over UseDate when both are set.
''' </summary>
Public Class DefaultEscalationRuleObject

    Public UseTimeSpan As Boolean = False
    Public UseTimeSpanRepeat As Boolean
    Public UseDate As Boolean = False
    Public UseDateTimeSpan As Boolean = False
    Public UseDateTimeSpanRepeat As Boolean = False

    ''' <summary>
    ''' When code is generated, only the date of DatePart and only the time of day of TimePart are
    ''' used.
    ''' </summary>
    Public DatePart As DateTime = Nothing
    Public TimePart As DateTime = Nothing
    Public TimeSpanDays As Int32 = 0
    Public TimeSpanHours As Int32 = 0
    Public TimeSpanMinutes As Int32 = 0
    Public TimeSpanSeconds As Int32 = 0
    ''' <summary>
    ''' This is the repeat count passed as the last SetEscalationRule argument; 0 is emitted instead
    ''' when UseTimeSpanRepeat is False.
    ''' </summary>
    Public TimeSpanRepeat As Int32 = 0


    Public DateTimeSpanDays As Int32 = 0
    Public DateTimeSpanHours As Int32 = 0
    Public DateTimeSpanMinutes As Int32 = 0
    Public DateTimeSpanSeconds As Int32 = 0
    Public DateTimeSpanRepeat As Int32 = 0

    Public UseCode As Boolean = False

    Property XML() As String
        Get
            Dim objXML As New XMLHelper
            Return objXML.XMLFromClass(Me, "Settings")
        End Get
        Set(ByVal Value As String)

            ' An empty string keeps the current field values instead of being parsed.
            If (Value.Length = 0) Then
                Return
            End If

            Dim objXML As New XMLHelper
            objXML.ClassFromXML(Me, Value)
            objXML = Nothing

        End Set
    End Property

    Public Function GenerateCode(ByVal oProject As K2Studio.Project) As String
        ' Any language other than CSharp gets VB output.
        If (oProject.Language = K2Studio.EnumLanguage.CSharp) Then
            Return GenerateCodeCSharp()
        Else
            Return GenerateCodeVB()
        End If
    End Function

    Function GenerateCodeCSharp() As String
        Dim stb As New System.Text.StringBuilder

        Dim oDateTime As DateTime
        oDateTime = CType(Me.DatePart & " " & Format(TimePart, "hh:mm:ss tt"), DateTime)
        Dim ParamDate As DateTime = CType("" & Me.DatePart & " " & Format(TimePart, "hh:mm:ss tt") & "", DateTime)

        stb.Append(CodeLineItem("public void Main(EscalationRuleContext K2)", 1))
        stb.Append(CodeLineItem("{", 1))

        ' UseTimeSpan is checked before UseDate, and if neither is set the emitted method body is
        ' empty. Example: Days 1, Hours 2, other parts 0, and UseTimeSpanRepeat with
        ' TimeSpanRepeat 3 emits "K2.SetEscalationRule(Days, Hours, Minutes, Seconds,3);".
        If (Me.UseTimeSpan) Then
            stb.Append(CodeLineItem("int Days = " & Me.TimeSpanDays & ";", 2))
            stb.Append(CodeLineItem("int Hours = " & Me.TimeSpanHours & ";", 2))
            stb.Append(CodeLineItem("int Minutes = " & Me.TimeSpanMinutes & ";", 2))
            stb.Append(CodeLineItem("int Seconds = " & Me.TimeSpanSeconds & ";", 2))
            stb.Append(CodeLineItem("", 2))

            If (Me.UseTimeSpanRepeat) Then
                stb.Append(CodeLineItem("K2.SetEscalationRule(Days, Hours, Minutes, Seconds," & Me.TimeSpanRepeat & ");", 2))
            Else
                stb.Append(CodeLineItem("K2.SetEscalationRule(Days, Hours, Minutes, Seconds,0);", 2))
            End If

        ElseIf (Me.UseDate) Then

            ' The date is written into the source as text: DatePart through VB's default
            ' date-to-string conversion, plus TimePart as 12-hour time, so 14:05 becomes "02:05:00
            ' PM". The generated code parses that text again with Convert.ToDateTime.
            stb.Append(CodeLineItem("DateTime DateTime = System.Convert.ToDateTime(""" & Me.DatePart & " " & Format(TimePart, "hh:mm:ss tt") & """);", 2))

            ' The extra span applies only in date mode, and it uses the DateTimeSpan fields, not
            ' the TimeSpan ones.
            If (Me.UseDateTimeSpan) Then

                stb.Append(CodeLineItem("int Days = " & Me.DateTimeSpanDays & ";", 2))
                stb.Append(CodeLineItem("int Hours = " & Me.DateTimeSpanHours & ";", 2))
                stb.Append(CodeLineItem("int Minutes = " & Me.DateTimeSpanMinutes & ";", 2))
                stb.Append(CodeLineItem("int Seconds = " & Me.DateTimeSpanSeconds & ";", 2))
                stb.Append(CodeLineItem("", 2))

                If (Me.UseDateTimeSpanRepeat) Then
                    stb.Append(CodeLineItem("K2.SetEscalationRule(DateTime, Days, Hours, Minutes, Seconds," & Me.DateTimeSpanRepeat & ");", 2))
                Else
                    stb.Append(CodeLineItem("K2.SetEscalationRule(DateTime, Days, Hours, Minutes, Seconds,0);", 2))
                End If

            Else

                ' Without a span, only the fixed date and time is passed.
                stb.Append(CodeLineItem("K2.SetEscalationRule(DateTime);", 2))

            End If

        End If
        stb.Append(CodeLineItem("}", 1))

        Return stb.ToString
    End Function

    ''' <summary>
    ''' This mirrors GenerateCodeCSharp in VB syntax, with the same branch order and the same
    ''' values.
    ''' </summary>
    Function GenerateCodeVB() As String
        Dim stb As New System.Text.StringBuilder

        Dim oDateTime As DateTime
        oDateTime = CType(Me.DatePart & " " & Format(TimePart, "hh:mm:ss tt"), DateTime)
        Dim ParamDate As DateTime = CType("" & Me.DatePart & " " & Format(TimePart, "hh:mm:ss tt") & "", DateTime)

        stb.Append(CodeLineItem("Sub Main(Byval K2 as EscalationRuleContext)", 1))

        If (Me.UseTimeSpan) Then
            stb.Append(CodeLineItem("Dim Days as integer = " & Me.TimeSpanDays, 2))
            stb.Append(CodeLineItem("Dim Hours as integer = " & Me.TimeSpanHours, 2))
            stb.Append(CodeLineItem("Dim Minutes as integer = " & Me.TimeSpanMinutes, 2))
            stb.Append(CodeLineItem("Dim Seconds as integer = " & Me.TimeSpanSeconds, 2))
            stb.Append(CodeLineItem("", 2))

            If (Me.UseTimeSpanRepeat) Then
                stb.Append(CodeLineItem("K2.SetEscalationRule(Days, Hours, Minutes, Seconds," & Me.TimeSpanRepeat & ")", 2))
            Else
                stb.Append(CodeLineItem("K2.SetEscalationRule(Days, Hours, Minutes, Seconds,0)", 2))
            End If

        ElseIf (Me.UseDate) Then

            ' The quoted string is assigned straight to a DateTime variable, so the generated VB
            ' relies on implicit string-to-date conversion rather than Convert.ToDateTime.
            stb.Append(CodeLineItem("Dim DateTime as DateTime = """ & Me.DatePart & " " & Format(TimePart, "hh:mm:ss tt") & """", 2))

            If (Me.UseDateTimeSpan) Then

                stb.Append(CodeLineItem("Dim Days as integer = " & Me.DateTimeSpanDays, 2))
                stb.Append(CodeLineItem("Dim Hours as integer = " & Me.DateTimeSpanHours, 2))
                stb.Append(CodeLineItem("Dim Minutes as integer = " & Me.DateTimeSpanMinutes, 2))
                stb.Append(CodeLineItem("Dim Seconds as integer = " & Me.DateTimeSpanSeconds, 2))
                stb.Append(CodeLineItem("", 2))

                If (Me.UseDateTimeSpanRepeat) Then
                    stb.Append(CodeLineItem("K2.SetEscalationRule(DateTime, Days, Hours, Minutes, Seconds," & Me.DateTimeSpanRepeat & ")", 2))
                Else
                    stb.Append(CodeLineItem("K2.SetEscalationRule(DateTime, Days, Hours, Minutes, Seconds,0)", 2))
                End If

            Else

                stb.Append(CodeLineItem("K2.SetEscalationRule(DateTime)", 2))

            End If

        End If
        stb.Append(CodeLineItem("End sub", 1))

        Return stb.ToString
    End Function



End Class
