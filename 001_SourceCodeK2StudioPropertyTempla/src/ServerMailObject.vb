' Holds the settings of a mail-sending server event and turns them into event source code, in VB
' or C#, that builds and sends a System.Web.Mail message. The XML property saves and restores the
' public fields through XMLHelper under a "Settings" root. GenerateCode picks a generator by
' project language. Both generators copy the fields into locals, then emit the text in this order:
' an optional Main wrapper, the SMTPFunction header, declarations, value assignments, a recipient
' check, optional InfoPath URL handling, and finally the attachment and send steps. Each emitted
' line goes through CodeLineItem with a number that follows the nesting of the generated block.
Imports System
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Text
Imports SourceCode.K2Utilities
Imports SourceCode.K2Utilities.GeneralMod

Public Class ServerMailObject

''' <summary>
''' String settings start as "" so that unset values reach GetK2Str and the generators as empty
''' strings rather than Nothing.
''' </summary>
Public FromAddress As String = "", EmailAddress As String = "", Subject As String = "", Body As String = ""
''' <summary>
''' Attachment gates both UseFile and UseProcessData. UseFile is tested first in every branch, so if
''' both are set, the file path wins and the process-data settings are ignored.
''' </summary>
Public Attachment As Boolean = False, UseFile As Boolean = False, UseProcessData As Boolean = False
''' <summary>
''' AttachmentPath is read only on the UseFile path. ProcessDataField, TempDirectory and FileName
''' are read only on the UseProcessData path.
''' </summary>
Public AttachmentPath As String = "", ProcessDataField As String = "", TempDirectory As String = "", FileName As String = ""
Public FilePath As String = ""
''' <summary>
''' When UseDefaultMailServer is set, MailServer is ignored and the generated code asks
''' GetDefaultSMTPServer for the server at run time.
''' </summary>
Public UseDestination As Boolean = False, UseOriginator As Boolean = False, UseDefaultMailServer As Boolean = False
Public MailServer As String = ""

''' <summary>
''' Switches the generated context type to EscalationActionContext and makes the destination
''' recipient a loop over all activity destinations instead of a single one.
''' </summary>
Public EscalationMail As Boolean = False
Public UseCode As Boolean = False

''' <summary>
''' Kept out of the serialized settings, so it is not restored by the XML setter. Every GetK2Str
''' call during generation receives it, so it must be assigned before a generator runs.
''' </summary>
<XmlIgnoreAttribute()> _
Public K2Process As K2Studio.Process

''' <summary>
''' When set, no Main wrapper is emitted. SMTPFunction then takes a ClientEventContext plus two URL
''' strings, and subject and body get URL substitution.
''' </summary>
Public InfoPathEvent As Boolean = False
<XmlIgnoreAttribute()> _
Public oActivity As K2Studio.Activity

''' <summary>
''' Binds the process whose data the GetK2Str calls resolve against.
''' </summary>
Public Sub New(ByVal oProcess As K2Studio.Process)
    K2Process = oProcess
End Sub
''' <summary>
''' Leaves K2Process as Nothing; a caller using this form must assign it before generating code.
''' </summary>
Public Sub New()

End Sub

<XmlIgnoreAttribute()> _
Public Property XML() As String
    Get
        Dim oXML As New XMLHelper
        Return oXML.XMLFromClass(Me, "Settings")

    End Get
    Set(ByVal Value As String)
        ' An empty string leaves every field as it is instead of being handed to ClassFromXML.
        If Value.Length = 0 Then
            Exit Property
        End If
        Dim oXML As New XMLHelper
        ' Passes this instance, so the fields of the existing object are filled rather than a new
        ' object being returned.
        oXML.ClassFromXML(Me, Value)
        oXML = Nothing
    End Set
End Property

Public Function GenerateCode(ByVal oProject As K2Studio.Project) As String
    ' Any language other than CSharp, VB included, falls through to the VB generator.
    If oProject.Language = K2Studio.EnumLanguage.CSharp Then
        GenerateCode = GenerateCSharpCode()
    Else
        GenerateCode = GenerateVBCode()
    End If
End Function
''' <summary>
''' Returns VB source text for a Main and an SMTPFunction that read their values at run time and
''' send one message.
''' </summary>
Public Function GenerateVBCode() As String
    Dim bAttachment, bFile As Boolean
    Dim sAttachmentPath As String
    Dim strBuilder As New System.Text.StringBuilder
    Dim strFrom, strEmail, strSubject, strBody, strFilePath As String
    ' The fields are copied into locals once; the rest of the method reads the locals, except
    ' EscalationMail and InfoPathEvent, which are read from Me directly.
    strFrom = FromAddress
    strEmail = EmailAddress
    strSubject = Subject
    strBody = Body
    bAttachment = Attachment
    bFile = UseFile
    Dim bDataField As Boolean = UseProcessData
    sAttachmentPath = AttachmentPath
    strFilePath = FilePath
    Dim strDataField As String = ProcessDataField
    Dim strTempDir As String = TempDirectory
    Dim strFileName As String = FileName
    Dim bDest, bOriginator, bDefaultMailServer As Boolean
    Dim strMailServer As String
    bDest = UseDestination
    bOriginator = UseOriginator
    bDefaultMailServer = UseDefaultMailServer
    strMailServer = MailServer
    Dim oItem As New CodeLine
    ' Main only forwards its context to SMTPFunction. The InfoPath variant skips it because its
    ' SMTPFunction needs the two URL arguments that Main has no way to supply.
    If Not InfoPathEvent Then
        If Me.EscalationMail Then
            strBuilder.Append(CodeLineItem("Sub Main(Byval K2 as EscalationActionContext)", 1))
        Else
        strBuilder.Append(CodeLineItem("Sub Main(Byval K2 as ServerEventContext)", 1))
        End If
        strBuilder.Append(CodeLineItem("SMTPFunction(K2)", 2))
        strBuilder.Append(CodeLineItem("End sub", 1))
    End If
    If InfoPathEvent Then
        strBuilder.Append(CodeLineItem("Function SMTPFunction(Byval K2 as ClientEventContext,ByVal strUrl as String,ByVal strClientURL as string)", 1))
    Else
        If Me.EscalationMail Then
            strBuilder.Append(CodeLineItem("Function SMTPFunction(Byval K2 as EscalationActionContext)", 1))
        Else
            strBuilder.Append(CodeLineItem("Function SMTPFunction(Byval K2 as ServerEventContext)", 1))
        End If
    End If
    ' All declarations come before any assignment. The attachment branch below must declare
    ' exactly the variables that the later attachment branches assign, or the generated code would
    ' refer to undeclared names.
    strBuilder.Append(CodeLineItem("Dim objMsg As New System.Web.Mail.MailMessage()", 2))
    strBuilder.Append(CodeLineItem("Dim objAttachment As System.Web.Mail.MailAttachment", 2))
    strBuilder.Append(CodeLineItem("Dim objSender As System.Web.Mail.SmtpMail", 2))
    strBuilder.Append(CodeLineItem("Dim strFrom as String", 2))
    strBuilder.Append(CodeLineItem("Dim strEmail As String = """"", 2))
    strBuilder.Append(CodeLineItem("Dim strSubject As String", 2))
    strBuilder.Append(CodeLineItem("Dim strBody As String", 2))
    If bAttachment Then
        If bFile Then
            strBuilder.Append(CodeLineItem("Dim strAttachmentPath As String", 2))
        ElseIf bDataField Then
            ' This instance is used later by the generated code to call CreateTempFile for the
            ' process-data attachment.
            strBuilder.Append(CodeLineItem("Dim K2Utilities As New SourceCode.K2Utilities.AddReference()", 2))
            strBuilder.Append(CodeLineItem("Dim strFilePath As String", 2))
            strBuilder.Append(CodeLineItem("Dim strProcessField As String", 2))
            strBuilder.Append(CodeLineItem("Dim strTempDirectory As String", 2))
            strBuilder.Append(CodeLineItem("Dim strFileName As String", 2))
        End If
    End If
    ' Declared unconditionally, ahead of the snippets that GenerateXMLCodeVB emits.
    strBuilder.Append(CodeLineItem("Dim oXMLDoc As New System.Xml.XMLDocument()", 2))
    strBuilder.Append(CodeLineItem("Dim oNode As System.Xml.XMLNode", 2))
    Dim colCodeLines As New Collection
    ' In the VB form the server is assigned straight to objSender.SmtpServer. The C# form first
    ' routes it through a strMailServer variable.
    If Not (bDefaultMailServer) Then
        ' GenerateXMLCodeVB returns a Collection of CodeLine items, each with its own Code and
        ' Tabs. Collection is 1-based, so the loop runs from 1 to Count and appends the lines in
        ' order.
        colCodeLines = GenerateXMLCodeVB(GetK2Str(strMailServer, K2Process),"objSender.SmtpServer = ",2)
        For i = 1 To colCodeLines.Count
            oItem = colCodeLines.Item(i)
            strBuilder.Append(CodeLineItem(oItem.Code, CInt(oItem.Tabs)))
        Next
    Else
       strBuilder.Append(CodeLineItem("objSender.SmtpServer = SourceCode.K2Utilities.GeneralMod.GetDefaultSMTPServer()", 2))
    End If


    ' The sender goes through the same expansion as every other configurable value, prefixed with
    ' its target "strFrom = ".
    colCodeLines = GenerateXMLCodeVB(GetK2Str(strFrom, K2Process),"strFrom = ",2)
    For i = 1 To colCodeLines.Count
        oItem = colCodeLines.Item(i)
        strBuilder.Append(CodeLineItem(oItem.Code, CInt(oItem.Tabs)))
    Next


    ' The recipient is chosen in a fixed order: UseDestination wins over UseOriginator,
    ' and EmailAddress is used only when both are off. For an escalation every destination
    ' is appended with a trailing ";", so two users give "a@x;b@x;". strEmail is
    ' declared as "", so the concatenation starts from an empty string.
    If bDest Then
        If Me.EscalationMail Then
            strBuilder.Append(CodeLineItem("Dim oActDest As SourceCode.KO.ActivityInstanceDestination", 2))
            strBuilder.Append(CodeLineItem("For Each oActDest In K2.ActivityInstance.Destinations", 2))
            strBuilder.Append(CodeLineItem("strEmail = strEmail & oActDest.User.Email & "";""", 3))
            strBuilder.Append(CodeLineItem("Next", 2))
        Else
            ' Outside escalation there is only one destination for the activity instance, so its
            ' user's address is used as is.
            strBuilder.Append(CodeLineItem("strEmail = K2.ActivityInstanceDestination.User.Email", 2))
        End If

    ElseIf bOriginator Then
        strBuilder.Append(CodeLineItem("strEmail = K2.ProcessInstance.Originator.Email", 2))
    Else
        colCodeLines = GenerateXMLCodeVB(GetK2Str(strEmail, K2Process), "strEmail = ", 2)
        For i = 1 To colCodeLines.Count
            oItem = colCodeLines.Item(i)
            strBuilder.Append(CodeLineItem(oItem.Code, CInt(oItem.Tabs)))
        Next
    End If
    ' The generated check runs before subject and body are built. A recipient of "  " trims to
    ' length 0 and throws, so nothing is sent.
    strBuilder.Append(CodeLineItem("If strEmail.Trim().Length = 0 then", 2))
    strBuilder.Append(CodeLineItem("Throw New System.Exception(""No Email Address was supplied, please rectify and try again."")", 3))
    strBuilder.Append(CodeLineItem("End If", 2))
    colCodeLines = GenerateXMLCodeVB(GetK2Str(strSubject, K2Process),"strSubject = ",2)
    For i = 1 To colCodeLines.Count
        oItem = colCodeLines.Item(i)
        strBuilder.Append(CodeLineItem(oItem.Code, CInt(oItem.Tabs)))
    Next
    ' Only the body is passed through XmlConvert.DecodeName first, so an escaped sequence such as
    ' "_x0020_" in the stored body becomes a space before expansion. The subject is not decoded.
    colCodeLines = GenerateXMLCodeVB(GetK2Str(XmlConvert.DecodeName(strBody),K2Process),"strBody = ",2)
    For i = 1 To colCodeLines.Count
        oItem = colCodeLines.Item(i)
        strBuilder.Append(CodeLineItem(oItem.Code, CInt(oItem.Tabs)))
    Next
    If bAttachment Then
        If bFile Then
            colCodeLines = GenerateXMLCodeVB(GetK2Str(sAttachmentPath, K2Process), "strAttachmentPath = ", 2)
            For i = 1 To colCodeLines.Count
                oItem = colCodeLines.Item(i)
                strBuilder.Append(CodeLineItem(oItem.Code, CInt(oItem.Tabs)))
            Next
        ElseIf bDataField Then
            strBuilder.Append(CodeLineItem("Try", 2))
            ' InStr returns 0 when there is no "/". In that case a single assignment is built from
            ' the GetK2Str result. A value such as "Doc/Node" instead goes through
            ' GenerateXMLCodeVB at depth 3, which keeps the lines inside the emitted Try.
            If InStr(strDataField, "/") = 0 Then
                strBuilder.Append(CodeLineItem("strProcessField = " & GetK2Str(strDataField,K2Process), 3))
            Else
                colCodeLines = GenerateXMLCodeVB(GetK2Str(strDataField,K2Process),"strProcessField = ",3)
                For i = 1 To colCodeLines.Count
                    oItem = colCodeLines.Item(i)
                    strBuilder.Append(CodeLineItem(oItem.Code, CInt(oItem.Tabs)))
                Next
            End If
            ' At run time, Nothing or any failure while reading the field becomes "", so
            ' CreateTempFile always receives a string.
            strBuilder.Append(CodeLineItem("If Microsoft.VisualBasic.Isnothing(strProcessField) then", 3))
            strBuilder.Append(CodeLineItem("strProcessField = """"", 4))
            strBuilder.Append(CodeLineItem("End If", 3))
            strBuilder.Append(CodeLineItem("Catch", 2))
            strBuilder.Append(CodeLineItem("strProcessField = """"", 3))
            strBuilder.Append(CodeLineItem("End Try", 2))


            colCodeLines = GenerateXMLCodeVB(GetK2Str(strTempDir, K2Process), "strTempDirectory = ", 2)
            For i = 1 To colCodeLines.Count
                oItem = colCodeLines.Item(i)
                strBuilder.Append(CodeLineItem(oItem.Code, CInt(oItem.Tabs)))
            Next

            colCodeLines = GenerateXMLCodeVB(GetK2Str(strFileName, K2Process), "strFileName = ", 2)
            For i = 1 To colCodeLines.Count
                oItem = colCodeLines.Item(i)
                strBuilder.Append(CodeLineItem(oItem.Code, CInt(oItem.Tabs)))
            Next
        End If
    End If
    ' From and To are set before the InfoPath step, and Subject and Body after it, so the URL
    ' replacement ends up in the message.
    strBuilder.Append(CodeLineItem("objMsg.From = strFrom", 2))
    strBuilder.Append(CodeLineItem("objMsg.To = strEmail", 2))
    ' For example, strClientURL "Link" with body "Open [Link]" becomes "Open " & strUrl. If the
    ' token is missing or strClientURL is blank, the URL is appended after two newlines instead,
    ' so the body always carries the URL.
    If InfoPathEvent Then
        strBuilder.Append(CodeLineItem("If strClientURL.Trim.Length > 0 then", 2))
        strBuilder.Append(CodeLineItem("strSubject = strSubject.Replace(""["" & strClientURL & ""]"", strURL)", 3))
        strBuilder.Append(CodeLineItem("End If", 2))
        strBuilder.Append(CodeLineItem("If strClientURL.Trim.Length > 0 And Instr(strBody,""["" & strClientURL & ""]"") > 0 then", 2))
        strBuilder.Append(CodeLineItem("strBody = strBody.Replace(""["" & strClientURL & ""]"", strURL)", 3))
        strBuilder.Append(CodeLineItem("Else", 2))
        strBuilder.Append(CodeLineItem("strBody += System.Environment.NewLine & System.Environment.NewLine & ""HTTP InfoPath URL: "" & strUrl", 3))
        strBuilder.Append(CodeLineItem("End If", 2))
    End If
    strBuilder.Append(CodeLineItem("objMsg.Subject = strSubject", 2))
    strBuilder.Append(CodeLineItem("objMsg.Body = strBody", 2))
    ' There are three send paths: a file attachment followed by a send, a temp file built from
    ' process data, or a plain send. Exactly one Send is emitted on each path.
    If bAttachment Then
        If bFile Then
            strBuilder.Append(CodeLineItem("objAttachment = New System.Web.Mail.MailAttachment(strAttachmentPath)", 2))
            strBuilder.Append(CodeLineItem("objMsg.Attachments.Add(objAttachment)", 2))
            strBuilder.Append(CodeLineItem("objSender.Send(objMsg)", 2))
        ElseIf bDataField Then
            strBuilder.Append(CodeLineItem("Try", 2))
            ' The VB form passes a literal "" as the third argument. VB accepts this for a ByRef
            ' parameter by using a temporary, whereas the C# form must declare IEPath and pass it
            ' with ref.
            strBuilder.Append(CodeLineItem("strFilePath = K2Utilities.CreateTempFile(strTempDirectory, strProcessField, """", strFileName)", 3))
            strBuilder.Append(CodeLineItem("objAttachment = New System.Web.Mail.MailAttachment(strFilePath)", 3))
            strBuilder.Append(CodeLineItem("objMsg.Attachments.Add(objAttachment)", 3))
            strBuilder.Append(CodeLineItem("Catch Ex as System.Exception", 2))
            strBuilder.Append(CodeLineItem("Throw New System.Exception(ex.Message)", 3))
            strBuilder.Append(CodeLineItem("End Try", 2))
            ' The Finally block deletes the temp file whether Send succeeds or throws. Any failure
            ' here or in creating the attachment is rethrown as a new Exception that carries only
            ' the message.
            strBuilder.Append(CodeLineItem("Try", 2))
            strBuilder.Append(CodeLineItem("objSender.Send(objMsg)", 3))
            strBuilder.Append(CodeLineItem("Finally", 2))
            ' Delete is a shared method of File; the generated code calls it through this
            ' variable.
            strBuilder.Append(CodeLineItem("Dim oFile As System.IO.File", 3))
            strBuilder.Append(CodeLineItem("Try", 3))
            strBuilder.Append(CodeLineItem("oFile.Delete(strFilePath)", 4))
            strBuilder.Append(CodeLineItem("Catch Ex as System.Exception", 3))
            strBuilder.Append(CodeLineItem("Throw New System.Exception(ex.Message)", 4))
            strBuilder.Append(CodeLineItem("End Try", 3))
            strBuilder.Append(CodeLineItem("End Try", 2))
        End If
    Else
        strBuilder.Append(CodeLineItem("objSender.Send(objMsg)", 2))
    End If
    strBuilder.Append(CodeLineItem("End Function", 1))
    ' Returns the joined lines; nothing from the emitted code runs during generation.
    GenerateVBCode = strBuilder.ToString
End Function

''' <summary>
''' Mirrors GenerateVBCode but emits C#. It calls GenerateXMLCodeCSharp and GetK2StrCSharp, types
''' each emitted value local as object, and calls the shared SmtpMail.Send.
''' </summary>
Public Function GenerateCSharpCode() As String
    Dim strBuilder As New System.Text.StringBuilder
    Dim bAttachment, bFile As Boolean
    Dim strAttachmentPath As String
    Dim strFrom, strEmail, strSubject, strBody, strFilePath As String
    strFrom = FromAddress
    strEmail = EmailAddress
    strSubject = Subject
    strBody = Body
    bAttachment = Attachment
    bFile = UseFile
    Dim bDataField As Boolean = UseProcessData
    strAttachmentPath = AttachmentPath
    strFilePath = FilePath
    Dim strDataField As String = ProcessDataField
    Dim strTempDir As String = TempDirectory
    Dim strFileName As String = FileName
    Dim bDest, bOriginator, bDefaultMailServer As Boolean
    Dim strMailServer As String
    bDest = UseDestination
    bOriginator = UseOriginator
    bDefaultMailServer = UseDefaultMailServer
    strMailServer = MailServer
    Dim oItem As New CodeLine
    If Not InfoPathEvent Then
        If Me.EscalationMail Then
            ' C# braces are emitted as separate lines at the same depth as the header they belong
            ' to.
            strBuilder.Append(CodeLineItem("public void Main(EscalationActionContext K2)", 1))
        Else
            strBuilder.Append(CodeLineItem("public void Main(ServerEventContext K2)", 1))
        End If
        strBuilder.Append(CodeLineItem("{", 1))
        strBuilder.Append(CodeLineItem("SMTPFunction(K2);", 2))
        strBuilder.Append(CodeLineItem("}", 1))
    End If
    If InfoPathEvent Then
        strBuilder.Append(CodeLineItem("public void SMTPFunction(ClientEventContext K2, string strUrl, string strClientURL)", 1))
    Else
        If Me.EscalationMail Then
            strBuilder.Append(CodeLineItem("public void SMTPFunction(EscalationActionContext K2)", 1))
        Else
            strBuilder.Append(CodeLineItem("public void SMTPFunction(ServerEventContext K2)", 1))
        End If

    End If
    strBuilder.Append(CodeLineItem("{", 1))
    strBuilder.Append(CodeLineItem("System.Web.Mail.MailMessage objMsg = new System.Web.Mail.MailMessage();", 2))
    strBuilder.Append(CodeLineItem("System.Web.Mail.MailAttachment objAttachment;", 2))
    ' Each local is typed object and initialized to "" so C# sees it as definitely assigned before
    ' the later ToString calls. The "" start also gives the escalation loop something to append
    ' to.
    strBuilder.Append(CodeLineItem("object strFrom = """";", 2))
    strBuilder.Append(CodeLineItem("object strEmail = """";", 2))
    strBuilder.Append(CodeLineItem("object strSubject = """";", 2))
    strBuilder.Append(CodeLineItem("object strBody = """";", 2))
    If bAttachment Then
        If bFile Then
            strBuilder.Append(CodeLineItem("object strAttachmentPath = """";", 2))
        ElseIf bDataField Then
            strBuilder.Append(CodeLineItem("SourceCode.K2Utilities.AddReference K2Utilities = new SourceCode.K2Utilities.AddReference();", 2))
            strBuilder.Append(CodeLineItem("object strFilePath = """";", 2))
            strBuilder.Append(CodeLineItem("object strProcessField = """";", 2))
            strBuilder.Append(CodeLineItem("object strTempDirectory = """";", 2))
            strBuilder.Append(CodeLineItem("object strFileName = """";", 2))
        End If
    End If
    strBuilder.Append(CodeLineItem("System.Xml.XmlDocument oXMLDoc = new System.Xml.XmlDocument(); ",2))
    strBuilder.Append(CodeLineItem("System.Xml.XmlNode oNode = null;",2))
    Dim colCodeLines As New Collection
    If Not (bDefaultMailServer) Then
        ' strMailServer is declared only on this branch because only this branch reads it. It is
        ' converted with ToString when assigned to SmtpServer.
        strBuilder.Append(CodeLineItem("object strMailServer = """";", 2))
        colCodeLines = GenerateXMLCodeCSharp(GetK2StrCSharp(strMailServer, K2Process),"strMailServer = ",2)
        For i = 1 To colCodeLines.Count
            oItem = colCodeLines.Item(i)
            strBuilder.Append(CodeLineItem(oItem.Code, CInt(oItem.Tabs)))
        Next
        strBuilder.Append(CodeLineItem("System.Web.Mail.SmtpMail.SmtpServer = strMailServer.ToString();", 2))
    Else
        strBuilder.Append(CodeLineItem("System.Web.Mail.SmtpMail.SmtpServer = SourceCode.K2Utilities.GeneralMod.GetDefaultSMTPServer();", 2))
    End If

    colCodeLines = GenerateXMLCodeCSharp(GetK2StrCSharp(strFrom, K2Process), "strFrom = ", 2)
    For i = 1 To colCodeLines.Count
        oItem = colCodeLines.Item(i)
        strBuilder.Append(CodeLineItem(oItem.Code, CInt(oItem.Tabs)))
    Next

    If bDest Then
        If Me.EscalationMail Then
            ' The destinations are reached through an ActivityInstance local. Each address is
            ' appended with a trailing ";", in the same way as the VB form.
            strBuilder.Append(CodeLineItem("ActivityInstance oActInst = K2.ActivityInstance;", 2))
            strBuilder.Append(CodeLineItem("foreach(ActivityInstanceDestination oActDest in oActInst.Destinations)", 2))
            strBuilder.Append(CodeLineItem("{", 2))
            strBuilder.Append(CodeLineItem("strEmail = strEmail + oActDest.User.Email + "";"";", 3))
            strBuilder.Append(CodeLineItem("}", 2))
        Else
            strBuilder.Append(CodeLineItem("strEmail = K2.ActivityInstanceDestination.User.Email;", 2))
        End If

    ElseIf bOriginator Then
        strBuilder.Append(CodeLineItem("strEmail = K2.ProcessInstance.Originator.Email;", 2))
    Else
        colCodeLines = GenerateXMLCodeCSharp(GetK2StrCSharp(strEmail, K2Process), "strEmail = ", 2)
        For i = 1 To colCodeLines.Count
            oItem = colCodeLines.Item(i)
            strBuilder.Append(CodeLineItem(oItem.Code, CInt(oItem.Tabs)))
        Next
    End If
    ' strEmail is an object, so it is converted with ToString before Trim.
    strBuilder.Append(CodeLineItem("if(strEmail.ToString().Trim().Length == 0)", 2))
    strBuilder.Append(CodeLineItem("{", 2))
    strBuilder.Append(CodeLineItem("throw new System.Exception(""No Email Address was supplied, please rectify and try again."");", 3))
    strBuilder.Append(CodeLineItem("}", 2))

    colCodeLines = GenerateXMLCodeCSharp(GetK2StrCSharp(strSubject, K2Process),"strSubject = ",2)
    For i = 1 To colCodeLines.Count
        oItem = colCodeLines.Item(i)
        strBuilder.Append(CodeLineItem(oItem.Code, CInt(oItem.Tabs)))
    Next

    colCodeLines = GenerateXMLCodeCSharp(GetK2StrCSharp(XmlConvert.DecodeName(strBody),K2Process),"strBody = ",2)
    For i = 1 To colCodeLines.Count
        oItem = colCodeLines.Item(i)
        strBuilder.Append(CodeLineItem(oItem.Code, CInt(oItem.Tabs)))
    Next
    If bAttachment Then
        If bFile Then
            colCodeLines = GenerateXMLCodeCSharp(GetK2StrCSharp(strAttachmentPath, K2Process), "strAttachmentPath = ", 2)
            For i = 1 To colCodeLines.Count
                oItem = colCodeLines.Item(i)
                strBuilder.Append(CodeLineItem(oItem.Code, CInt(oItem.Tabs)))
            Next
        ElseIf bDataField Then
            strBuilder.Append(CodeLineItem("try", 2))
            strBuilder.Append(CodeLineItem("{", 2))
            If InStr(strDataField, "/") = 0 Then
                ' GetK2StrCSharp yields only an expression here, so the statement's ";" is
                ' appended by hand. Multi-line snippets from GenerateXMLCodeCSharp carry their own
                ' terminators.
                strBuilder.Append(CodeLineItem("strProcessField = " & GetK2StrCSharp(strDataField, K2Process) & ";", 3))
            Else
                colCodeLines = GenerateXMLCodeCSharp(GetK2StrCSharp(strDataField, K2Process), "strProcessField = ", 2)
                For i = 1 To colCodeLines.Count
                    oItem = colCodeLines.Item(i)
                    strBuilder.Append(CodeLineItem(oItem.Code, CInt(oItem.Tabs)))
                Next
            End If
            ' Compares the object against null. Together with the catch block, this makes
            ' strProcessField "" whenever the field cannot be read.
            strBuilder.Append(CodeLineItem("if(strProcessField == null)", 3))
            strBuilder.Append(CodeLineItem("{", 3))
            strBuilder.Append(CodeLineItem("strProcessField = """";", 4))
            strBuilder.Append(CodeLineItem("}", 3))
            strBuilder.Append(CodeLineItem("}", 2))
            strBuilder.Append(CodeLineItem("catch", 2))
            strBuilder.Append(CodeLineItem("{", 2))
            strBuilder.Append(CodeLineItem("strProcessField = """";", 3))
            strBuilder.Append(CodeLineItem("}", 2))


            colCodeLines = GenerateXMLCodeCSharp(GetK2StrCSharp(strTempDir, K2Process), "strTempDirectory = ", 2)
            For i = 1 To colCodeLines.Count
                oItem = colCodeLines.Item(i)
                strBuilder.Append(CodeLineItem(oItem.Code, CInt(oItem.Tabs)))
            Next

            colCodeLines = GenerateXMLCodeCSharp(GetK2StrCSharp(strFileName, K2Process), "strFileName = ", 2)
            For i = 1 To colCodeLines.Count
                oItem = colCodeLines.Item(i)
                strBuilder.Append(CodeLineItem(oItem.Code, CInt(oItem.Tabs)))
            Next
        End If

    End If
    strBuilder.Append(CodeLineItem("objMsg.From = strFrom.ToString();", 2))
    If InfoPathEvent Then
        strBuilder.Append(CodeLineItem("if(strClientURL.Trim().Length > 0)", 2))
        strBuilder.Append(CodeLineItem("{", 2))
        ' Replace works on the string form, and the result is stored back into the object
        ' variable. The body test uses IndexOf >= 0 where the VB form uses InStr > 0.
        strBuilder.Append(CodeLineItem("strSubject = strSubject.ToString().Replace(""["" + strClientURL + ""]"", strUrl);", 3))
        strBuilder.Append(CodeLineItem("}", 2))
        strBuilder.Append(CodeLineItem("if((strClientURL.Trim().Length > 0)&&(strBody.ToString().IndexOf(""["" + strClientURL + ""]"")>=0))", 2))
        strBuilder.Append(CodeLineItem("{", 2))
        strBuilder.Append(CodeLineItem("strBody = strBody.ToString().Replace(""["" + strClientURL + ""]"", strUrl);", 3))
        strBuilder.Append(CodeLineItem("}", 2))
        strBuilder.Append(CodeLineItem("else", 2))
        strBuilder.Append(CodeLineItem("{", 2))
        strBuilder.Append(CodeLineItem("strBody += System.Environment.NewLine + System.Environment.NewLine + ""HTTP InfoPath URL: "" + strUrl;", 3))
        strBuilder.Append(CodeLineItem("}", 2))
    End If
    strBuilder.Append(CodeLineItem("objMsg.Subject = strSubject.ToString();", 2))
    strBuilder.Append(CodeLineItem("objMsg.Body = strBody.ToString();", 2))
    ' In the C# form the recipient is assigned after subject and body. All of them are set before
    ' any Send call, so the order does not change the message.
    strBuilder.Append(CodeLineItem("objMsg.To = strEmail.ToString();", 2))
    strBuilder.Append(CodeLineItem("objMsg.Subject = strSubject.ToString();", 2))
    strBuilder.Append(CodeLineItem("objMsg.Body = strBody.ToString();", 2))
    If bAttachment Then
        If bFile Then
            strBuilder.Append(CodeLineItem("objAttachment = new System.Web.Mail.MailAttachment(strAttachmentPath.ToString());", 2))
            strBuilder.Append(CodeLineItem("objMsg.Attachments.Add(objAttachment);", 2))
            strBuilder.Append(CodeLineItem("System.Web.Mail.SmtpMail.Send(objMsg);", 2))
        ElseIf bDataField Then
            strBuilder.Append(CodeLineItem("try", 2))
            strBuilder.Append(CodeLineItem("{", 2))
            ' IEPath exists only because CreateTempFile's third parameter is passed by ref. Its
            ' value after the call is not read.
            strBuilder.Append(CodeLineItem("string IEPath = """";", 3))
            strBuilder.Append(CodeLineItem("strFilePath = K2Utilities.CreateTempFile(strTempDirectory.ToString(),strProcessField.ToString(),ref IEPath, strFileName.ToString());", 3))
            strBuilder.Append(CodeLineItem("objAttachment = new System.Web.Mail.MailAttachment(strFilePath.ToString());", 3))
            strBuilder.Append(CodeLineItem("objMsg.Attachments.Add(objAttachment);", 3))
            strBuilder.Append(CodeLineItem("}", 2))
            strBuilder.Append(CodeLineItem("catch (System.Exception ex)", 2))
            strBuilder.Append(CodeLineItem("{", 2))
            strBuilder.Append(CodeLineItem("throw new System.Exception(ex.Message);", 3))
            strBuilder.Append(CodeLineItem("}", 2))
            strBuilder.Append(CodeLineItem("try", 2))
            strBuilder.Append(CodeLineItem("{", 2))
            strBuilder.Append(CodeLineItem("System.Web.Mail.SmtpMail.Send(objMsg);", 3))
            strBuilder.Append(CodeLineItem("}", 2))
            ' As in VB, the temp file is deleted after Send whether it succeeds or throws, and a
            ' delete failure is rethrown as a new Exception with only the message.
            strBuilder.Append(CodeLineItem("finally", 2))
            strBuilder.Append(CodeLineItem("{", 2))
            strBuilder.Append(CodeLineItem("try", 3))
            strBuilder.Append(CodeLineItem("{", 3))
            strBuilder.Append(CodeLineItem("System.IO.File.Delete(strFilePath.ToString());", 4))
            strBuilder.Append(CodeLineItem("}", 3))
            strBuilder.Append(CodeLineItem("catch (System.Exception ex)", 3))
            strBuilder.Append(CodeLineItem("{", 3))
            strBuilder.Append(CodeLineItem("throw new System.Exception(ex.Message);", 4))
            strBuilder.Append(CodeLineItem("}", 3))
            strBuilder.Append(CodeLineItem("}", 2))
        End If
    Else
        strBuilder.Append(CodeLineItem("System.Web.Mail.SmtpMail.Send(objMsg);", 2))
    End If
    strBuilder.Append(CodeLineItem("}", 1))
    ' Closes SMTPFunction with a depth-1 brace that matches the opening brace emitted after the
    ' header.
    GenerateCSharpCode = strBuilder.ToString
End Function
End Class
