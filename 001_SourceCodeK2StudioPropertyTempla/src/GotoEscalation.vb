''' <summary>
''' Plugs a goto-or-expire escalation action into the studio's property-template interface.
''' Initialize loads the saved settings into a GotoEscalationObject and hands it, with the activity,
''' code item and parent, to the GotoEscalationItem control that GetControl returns. Validate and
''' Save then read that control back. Save writes the generated VB or C# escalation code and the
''' settings XML into the code item, so Initialize has to run first.
''' </summary>
Public Class GotoEscalation
    Implements SourceCode.K2PTI.IPTEscalationAction

    ''' <summary>
    ''' Editing control that GetControl returns; Initialize assigns its references before calling
    ''' InitializeForm.
    ''' </summary>
    Public m_control As New GotoEscalationItem
    Dim oEscalations As K2Studio.CodeItem
    Private oGotoEscalation As New GotoEscalationObject
    Private x As K2Studio.Escalation

    Public Function Initialize(ByVal K2Escalations As K2Studio.CodeItem, ByVal K2Parent As SourceCode.K2PTI.IPTParent) As Boolean Implements SourceCode.K2PTI.IPTEscalationAction.Initialize
        Try
            oEscalations = K2Escalations
            m_control.oActivity = oEscalations.Parent.Activity
            ' The activity name is set before the XML is loaded, so saved settings replace it only
            ' when there are any; empty data keeps this default.
            oGotoEscalation.ActivityName = oEscalations.Parent.Activity.name

            oGotoEscalation.XML = K2Escalations.PropertyTemplate.Data

            m_control.oGotoEscalation = oGotoEscalation
            m_control.oK2CodeItem = oEscalations
            m_control.oParent = K2Parent
            m_control.InitializeForm()

        Catch ex As Exception
            ' A failure is shown to the user and returned to the host as False, not thrown.
            MsgBox(ex.Message, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "K2.net Studio")
            Return False
        End Try
        Return True
    End Function

    Public Function GetControl() As System.Windows.Forms.UserControl Implements SourceCode.K2PTI.IPTEscalationAction.GetControl
        ' Reassigned on each call so the control points at the code item from Initialize.
        m_control.oK2CodeItem = oEscalations
        Return m_control
    End Function

    Public Function Validate() As Boolean Implements SourceCode.K2PTI.IPTEscalationAction.Validate
        Dim x As String

        ' Validation is skipped when optCode is checked; otherwise any non-blank text from
        ' ValidateForm is shown as the error and returns False.
        If Not m_control Is Nothing AndAlso Not m_control.optCode.Checked Then
            x = m_control.ValidateForm.Trim
            If x.Length <> 0 Then
                MsgBox(x, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "K2.net Studio")
                Return False
            End If
        End If

        Return True
    End Function

    Public Sub Save() Implements SourceCode.K2PTI.IPTEscalationAction.Save

        Try
            ' SaveForm runs first so that the settings object holds the form's values before code
            ' is generated and serialised.
            m_control.SaveForm()

            ' With optCode checked the existing Code stays as it is and only the settings XML is
            ' rewritten.
            If m_control.optCode.Checked = False Then
                oEscalations.Code = m_control.oGotoEscalation.GenerateCode(CType(oEscalations.Parent.Project, K2Studio.Project))
            End If
            oEscalations.PropertyTemplate.Data = oGotoEscalation.XML
            oEscalations.SaveCodeWindow()
        Catch ex As Exception
            ' Save has no return value, so the host only learns of a failure through this message.
            MsgBox(ex.Message, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "K2.net Studio")
        End Try

    End Sub

    Public Sub Refresh(ByVal K2EscAction As K2Studio.CodeItem) Implements SourceCode.K2PTI.IPTEscalationAction.Refresh

    End Sub
End Class

Public Class GotoEscalationObject
    Public GotoActivity As Boolean = False
    Public ExpireActivity As Boolean = False
    Public ActivityName As String = ""
    Public UseCode As Boolean = False

#Region "XML"
    Public Property XML() As String
        Get
            Dim x As New SourceCode.K2Utilities.XMLHelper
            Return x.XMLFromClass(Me, "Settings")
        End Get

        Set(ByVal Value As String)
            ' An empty string keeps the current field values, such as the ActivityName set
            ' beforehand.
            If Value.Length = 0 Then Exit Property

            Dim x As New SourceCode.K2Utilities.XMLHelper
            x.ClassFromXML(Me, Value)
            x = Nothing
        End Set
    End Property
#End Region

    Public Function GenerateCode(ByVal oProject As K2Studio.Project) As String
        ' Only CSharp gets C#. Every other language gets VB.
        If oProject.Language = K2Studio.EnumLanguage.CSharp Then
            Return GenerateCodeCSharp()
        Else
            Return GenerateCodeVB()
        End If
    End Function

    Public Function GenerateCodeVB() As String
        Dim oCode As New System.Text.StringBuilder

        oCode.Append(SourceCode.K2Utilities.CodeLineItem("Sub Main(Byval K2 as EscalationActionContext)", 1))

        ' GotoActivity wins when both flags are True; when neither is, Main has an empty body.
        ' With ActivityName "Review" and GotoActivity True, the body line is
        ' K2.GotoActivity("Review"), passed level 2 against level 1 for the frame lines.
        If GotoActivity Then
            oCode.Append(SourceCode.K2Utilities.CodeLineItem("K2.GotoActivity(""" & ActivityName & """)", 2))
        ElseIf ExpireActivity Then
            oCode.Append(SourceCode.K2Utilities.CodeLineItem("K2.ExpireActivity(""" & ActivityName & """)", 2))
        End If

        oCode.Append(SourceCode.K2Utilities.CodeLineItem("End sub", 1))

        Return oCode.ToString

    End Function

    Public Function GenerateCodeCSharp() As String
        Dim oCode As New System.Text.StringBuilder

        oCode.Append(SourceCode.K2Utilities.CodeLineItem("public void Main(EscalationActionContext K2)", 1))
        oCode.Append(SourceCode.K2Utilities.CodeLineItem("{", 1))

        If GotoActivity Then
            ' Same choice as the VB version, with semicolon statements inside braces.
            oCode.Append(SourceCode.K2Utilities.CodeLineItem("K2.GotoActivity(""" & ActivityName & """);", 2))
        ElseIf ExpireActivity Then
            oCode.Append(SourceCode.K2Utilities.CodeLineItem("K2.ExpireActivity(""" & ActivityName & """);", 2))
        End If

        oCode.Append(SourceCode.K2Utilities.CodeLineItem("}", 1))

        Return oCode.ToString
    End Function
End Class
