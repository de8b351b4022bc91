Imports System.Text
Imports SourceCode.K2Utilities.GeneralMod
Imports System.Reflection
Imports System.Xml
Imports System.IO
Imports K2Studio
Imports System.CodeDom

Public Class ClientEventObject

#Region " K2 Runtime Data "

    ''' <summary>
    ''' K2 Runtime Data
    ''' </summary>
    ''' <remarks>Do not Edit Contents of this region.  K2 Runtime Data, that gets updated.</remarks>
    <System.Xml.Serialization.XmlIgnore()> _
    Public K2Process As Process

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Constructor Undefined with Process
    ''' </summary>
    ''' <param name="oProcess"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal oProcess As Process)
        K2Process = oProcess
    End Sub

    ''' <summary>
    ''' Empty Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

    End Sub

#End Region

#Region " Writable Properties "

    Public ClientSideCode As Boolean = False
    Public HttpLink As Boolean = False
    Public HttpURL As String = ""
    Public MobileLink As Boolean = False
    Public MobileURL As String = ""
    Public SMTPNotification As Boolean = False
    Public Exchange As Boolean = False
    Public ExchangeForm As String = ""
    Public ExchangeProfile As String = ""
    Public SMTPNotificationObject As New ClientEventNotification
    Public UseCode As Boolean = False
    Public InfoPathExchangeEvent As Boolean = False
    Public VerifyCredentials As Boolean = True
#End Region

#Region " Public Properties "

    ''' <summary>
    ''' Property to Describe XML
    ''' </summary>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property XML() As String
        Get
            Dim ClientEventSerializerObject As New ClientEventSerializer
            Return ClientEventSerializerObject.SerializeData(Me)
        End Get
        Set(ByVal Value As String)
            Dim oClientEventObject As New ClientEventObject(Me.K2Process)
            If Value.Length = 0 Then
                Exit Property
            End If

            Dim ClientEventSerializerObject As New ClientEventSerializer
            ClientEventSerializerObject.DeSerializeData(oClientEventObject, Value)
            Me.ClientSideCode = oClientEventObject.ClientSideCode
            Me.HttpLink = oClientEventObject.HttpLink
            Me.HttpURL = oClientEventObject.HttpURL
            Me.MobileLink = oClientEventObject.MobileLink
            Me.MobileURL = oClientEventObject.MobileURL
            Me.SMTPNotification = oClientEventObject.SMTPNotification
            Me.Exchange = oClientEventObject.Exchange
            Me.ExchangeForm = oClientEventObject.ExchangeForm
            Me.ExchangeProfile = oClientEventObject.ExchangeProfile
            Me.SMTPNotificationObject = oClientEventObject.SMTPNotificationObject
            Me.UseCode = oClientEventObject.UseCode
            Me.InfoPathExchangeEvent = oClientEventObject.InfoPathExchangeEvent
            Me.VerifyCredentials = oClientEventObject.VerifyCredentials
            ClientEventSerializerObject = Nothing
        End Set
    End Property

#End Region

#Region " VB CodeGen Methods "

    ''' <summary>
    ''' Returns CodeString of the Code for a Client Event depending on Specific Property Values
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GenerateEventCode(ByVal oProject As Project) As String
        If oProject.Language = EnumLanguage.CSharp Then
            Return GenerateEventCodeCSharp(oProject)
        Else
            Return GenerateEventCodeVB(oProject)
        End If
    End Function

    Public Function GenerateEventCodeVB(ByVal oProject As Project) As String

        Dim strReturn As String

        Dim sbCode As New System.Text.StringBuilder

        Try
            sbCode.Append(Chr(9), 0)
            sbCode.Append("Sub Main(Byval K2 as ClientEventContext)" & vbCrLf)

            If Me.SMTPNotification = True Then
                sbCode.Append(Chr(9), 1)
                sbCode.Append("Try" & vbCrLf)

                sbCode.Append(Chr(9), 2)
                sbCode.Append("SMTPFunction(K2)" & vbCrLf)

                sbCode.Append(Chr(9), 1)
                sbCode.Append("Catch Ex as System.Exception" & vbCrLf)

                sbCode.Append(Chr(9), 2)
                sbCode.Append("Throw New System.Exception(ex.Message)" & vbCrLf)

                sbCode.Append(Chr(9), 1)
                sbCode.Append("End Try" & vbCrLf)

                AddSMTPMailReferences(oProject)

            End If

            If Me.HttpLink = True Then
                sbCode.Append(Chr(9), 1)
                sbCode.Append("Try" & vbCrLf)

                sbCode.Append(Chr(9), 2)
                sbCode.Append("HTTPFunction(K2)" & vbCrLf)

                sbCode.Append(Chr(9), 1)
                sbCode.Append("Catch Ex as System.Exception" & vbCrLf)

                sbCode.Append(Chr(9), 2)
                sbCode.Append("Throw New System.Exception(ex.Message)" & vbCrLf)

                sbCode.Append(Chr(9), 1)
                sbCode.Append("End Try" & vbCrLf)
            End If

            If Me.MobileLink = True Then
                sbCode.Append(Chr(9), 1)
                sbCode.Append("Try" & vbCrLf)

                sbCode.Append(Chr(9), 2)
                sbCode.Append("MobileFunction(K2)" & vbCrLf)

                sbCode.Append(Chr(9), 1)
                sbCode.Append("Catch Ex as System.Exception" & vbCrLf)

                sbCode.Append(Chr(9), 2)
                sbCode.Append("Throw New System.Exception(ex.Message)" & vbCrLf)

                sbCode.Append(Chr(9), 1)
                sbCode.Append("End Try" & vbCrLf)
            End If

            If Me.Exchange = True Then
                sbCode.Append(Chr(9), 1)
                sbCode.Append("Try" & vbCrLf)

                sbCode.Append(Chr(9), 2)
                sbCode.Append("ExchangeFunction(K2)" & vbCrLf)

                sbCode.Append(Chr(9), 1)
                sbCode.Append("Catch Ex as System.Exception" & vbCrLf)

                sbCode.Append(Chr(9), 2)
                sbCode.Append("Throw New System.Exception(ex.Message)" & vbCrLf)

                sbCode.Append(Chr(9), 1)
                sbCode.Append("End Try" & vbCrLf)
            End If

            'Adding False Here, otherwise the code to manually set False to Credentials just Grows
            If Me.VerifyCredentials = False Then
                sbCode.Append(Chr(9), 1)
                sbCode.Append("K2.VerifyCredentials = False" & vbCrLf)
            End If

            sbCode.Append(Chr(9), 0)
            sbCode.Append("End Sub" & vbCrLf)

            If Me.SMTPNotification = True Then
                sbCode.Append(Me.GenerateSMTPCodeVB & vbCrLf)
            End If

            If Me.HttpLink = True Then
                sbCode.Append(Me.GenerateHTTPCodeVB & vbCrLf)
            End If

            If Me.MobileLink = True Then
                sbCode.Append(Me.GenerateMobileCodeVB & vbCrLf)
            End If

            If Me.Exchange = True Then
                sbCode.Append(Me.GenerateExchangeCodeVB & vbCrLf)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "K2.net Studio")
        End Try

        strReturn = sbCode.ToString()

        Return strReturn

    End Function

    Friend Function GenerateSMTPCodeVB() As String

        Dim strReturn As String

        Dim sbCode As New System.Text.StringBuilder

        Dim oCodeLine As New CodeLine

        'Declare K2 Runtime Variables
        Dim strFrom As String
        Dim bDestination As Boolean
        Dim bUseEmail As Boolean
        Dim strEmailAddress As String
        Dim strSubject As String
        Dim strBody As String
        Dim bAttachment As Boolean
        Dim bfile As Boolean
        Dim strAttachmentPath As String
        Dim bProcessData As Boolean
        Dim strProcessField As String
        Dim strTempDirectory As String
        Dim strFileName As String
        Dim bDefaultMailServer As Boolean
        Dim strMailServer As String

        'Process Accordingly
        Try
            strFrom = XmlConvert.DecodeName(Me.SMTPNotificationObject.FromAddress)
            bDestination = Me.SMTPNotificationObject.UseDestination
            bUseEmail = Me.SMTPNotificationObject.UseEmail
            strEmailAddress = XmlConvert.DecodeName(Me.SMTPNotificationObject.EmailAddress)
            strSubject = XmlConvert.DecodeName(Me.SMTPNotificationObject.Subject)
            strBody = XmlConvert.DecodeName(Me.SMTPNotificationObject.Body)
            bAttachment = Me.SMTPNotificationObject.Attachment
            bfile = Me.SMTPNotificationObject.UseFile
            strAttachmentPath = XmlConvert.DecodeName(Me.SMTPNotificationObject.AttachmentPath)
            bProcessData = Me.SMTPNotificationObject.UseProcessData
            strProcessField = XmlConvert.DecodeName(Me.SMTPNotificationObject.ProcessDataField)
            strTempDirectory = XmlConvert.DecodeName(Me.SMTPNotificationObject.TempDirectory)
            strFileName = XmlConvert.DecodeName(Me.SMTPNotificationObject.FileName)
            bDefaultMailServer = Me.SMTPNotificationObject.UseDefaultMailServer
            strMailServer = XmlConvert.DecodeName(Me.SMTPNotificationObject.MailServer)
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "K2.net Studio")
            Exit Function
        End Try

        'Begin Building String
        sbCode.Append(CodeLineItem("Function SMTPFunction(Byval K2 as ClientEventContext)", 1))
        sbCode.Append(CodeLineItem("Dim objMsg As New System.Web.Mail.MailMessage()", 2))
        sbCode.Append(CodeLineItem("Dim objAttachment As System.Web.Mail.MailAttachment", 2))
        sbCode.Append(CodeLineItem("Dim objSender As System.Web.Mail.SmtpMail", 2))
        sbCode.Append(CodeLineItem("Dim strFrom as String", 2))
        sbCode.Append(CodeLineItem("Dim strEmail As String", 2))
        sbCode.Append(CodeLineItem("Dim strSubject As String", 2))
        sbCode.Append(CodeLineItem("Dim strBody As String", 2))
        If bAttachment = True Then
            If bfile = True Then
                sbCode.Append(CodeLineItem("Dim strAttachmentPath As String", 2))
            Else
                If bProcessData = True Then
                    sbCode.Append(CodeLineItem("Dim K2Utilities As New SourceCode.K2Utilities.AddReference()", 2))
                    sbCode.Append(CodeLineItem("Dim strFilePath As String", 2))
                    sbCode.Append(CodeLineItem("Dim strProcessField As String", 2))
                    sbCode.Append(CodeLineItem("Dim strTempDirectory As String", 2))
                    sbCode.Append(CodeLineItem("Dim strFileName As String", 2))
                End If
            End If

        End If

        'Declare XML Document Object for Later Usage
        sbCode.Append(CodeLineItem("Dim oXMLDoc As New System.Xml.XMLDocument()", 2))
        sbCode.Append(CodeLineItem("Dim oNode As System.Xml.XMLNode", 2))

        Dim colLineCodeNewItems As New Collection

        'Mail Server Needs Setting
        If bDefaultMailServer = False Then
            colLineCodeNewItems = GenerateXMLCodeVB(GetK2Str(strMailServer, Me.K2Process), "objSender.SmtpServer = ", 2)

            Dim i As Integer
            For i = 1 To colLineCodeNewItems.Count
                oCodeLine = colLineCodeNewItems(i)
                sbCode.Append(CodeLineItem(oCodeLine.Code, oCodeLine.Tabs))
            Next
        Else
            sbCode.Append(CodeLineItem("objSender.SmtpServer = SourceCode.K2Utilities.GeneralMod.GetDefaultSMTPServer()", 2))
        End If

        'From
        colLineCodeNewItems = GenerateXMLCodeVB(GetK2Str(strFrom, Me.K2Process), "strFrom = ", 2)

        Dim i2 As Integer
        For i2 = 1 To colLineCodeNewItems.Count
            oCodeLine = colLineCodeNewItems(i2)
            sbCode.Append(CodeLineItem(oCodeLine.Code, oCodeLine.Tabs))
        Next

        'Recipient
        If bDestination = True Then
            sbCode.Append(CodeLineItem("Dim oUser As User", 2))
            sbCode.Append(CodeLineItem("oUser = K2.ActivityInstanceDestination.User", 2))
            sbCode.Append(CodeLineItem("strEmail = oUser.Email", 2))
        Else
            colLineCodeNewItems = GenerateXMLCodeVB(GetK2Str(strEmailAddress, Me.K2Process), "strEmail = ", 2)

            Dim i3 As Integer
            For i3 = 1 To colLineCodeNewItems.Count
                oCodeLine = colLineCodeNewItems(i3)
                sbCode.Append(CodeLineItem(oCodeLine.Code, oCodeLine.Tabs))
            Next
        End If

        'Check Email Address and throw an error if it is empty
        sbCode.Append(CodeLineItem("If strEmail.Trim().Length = 0 then", 2))
        sbCode.Append(CodeLineItem("Throw New System.Exception(""No Email Address was supplied, please rectify and try again."")", 3))
        sbCode.Append(CodeLineItem("End If", 2))

        'Subject
        colLineCodeNewItems = GenerateXMLCodeVB(GetK2Str(strSubject, Me.K2Process), "strSubject = ", 2)

        Dim i4 As Integer
        For i4 = 1 To colLineCodeNewItems.Count
            oCodeLine = colLineCodeNewItems(i4)
            sbCode.Append(CodeLineItem(oCodeLine.Code, oCodeLine.Tabs))
        Next

        'Body
        colLineCodeNewItems = GenerateXMLCodeVB(GetK2Str(strBody, Me.K2Process), "strBody = ", 2)

        Dim i5 As Integer
        For i5 = 1 To colLineCodeNewItems.Count
            oCodeLine = colLineCodeNewItems(i5)
            sbCode.Append(CodeLineItem(oCodeLine.Code, oCodeLine.Tabs))
        Next
        sbCode.Append(vbCrLf + vbCrLf)

        'Append Client URL Or Mobile URL if appropriate     
        If Me.HttpLink = True Then
            sbCode.Append(CodeLineItem("Dim strURL as String", 2))
            Dim strURL As String = Me.HttpURL.Trim
            strURL = ReplaceStringTable(strURL)
            colLineCodeNewItems = GenerateXMLCodeVB(GetK2Str(strURL, Me.K2Process), "strURL = ", 2)

            Dim i11 As Integer
            For i11 = 1 To colLineCodeNewItems.Count
                oCodeLine = colLineCodeNewItems(i11)
                sbCode.Append(CodeLineItem(oCodeLine.Code, oCodeLine.Tabs))
            Next

            sbCode.Append(CodeLineItem("strURL = strURL.Replace(""{SERIALNO}"",K2.SerialNumber)", 2))

            sbCode.Append(CodeLineItem("If Instr(strBody,""[Web Page URL]"") > 0 then", 2))
            sbCode.Append(CodeLineItem("strBody = strBody.Replace(""[Web Page URL]"", strURL)", 3))
            sbCode.Append(CodeLineItem("Else", 2))
            sbCode.Append(CodeLineItem("strBody += System.Environment.NewLine() & System.Environment.NewLine() & ""HTTP URL: "" & strURL", 3))
            sbCode.Append(CodeLineItem("End If", 2))

        End If

        'Append Mobile URL If Necessary
        If Me.MobileLink = True Then
            sbCode.Append(CodeLineItem("Dim strMobileURL as String", 2))
            Dim strMobileURL As String = Me.MobileURL.Trim
            strMobileURL = ReplaceStringTable(strMobileURL)
            colLineCodeNewItems = GenerateXMLCodeVB(GetK2Str(strMobileURL, Me.K2Process), "strMobileURL = ", 2)

            Dim i12 As Integer
            For i12 = 1 To colLineCodeNewItems.Count
                oCodeLine = colLineCodeNewItems(i12)
                sbCode.Append(CodeLineItem(oCodeLine.Code, oCodeLine.Tabs))
            Next

            sbCode.Append(CodeLineItem("strMobileURL = strMobileURL.Replace(""{SERIALNO}"",K2.SerialNumber)", 2))

            sbCode.Append(CodeLineItem("If Instr(strBody,""[Mobile URL]"") > 0 then", 2))
            sbCode.Append(CodeLineItem("strBody = strBody.Replace(""[Mobile URL]"", strMobileURL)", 3))
            sbCode.Append(CodeLineItem("Else", 2))
            sbCode.Append(CodeLineItem("strBody += System.Environment.NewLine() & System.Environment.NewLine() & ""Mobile URL: "" & strMobileURL", 3))
            sbCode.Append(CodeLineItem("End If", 2))

        End If

        'Attachments
        If bAttachment = True Then
            If bfile = True Then
                colLineCodeNewItems = GenerateXMLCodeVB(GetK2Str(strAttachmentPath, Me.K2Process), "strAttachmentPath = ", 2)

                Dim i6 As Integer
                For i6 = 1 To colLineCodeNewItems.Count
                    oCodeLine = colLineCodeNewItems(i6)
                    sbCode.Append(CodeLineItem(oCodeLine.Code, oCodeLine.Tabs))
                Next
            Else
                If bProcessData = True Then
                    sbCode.Append(CodeLineItem("Try", 3))
                    If InStr(strProcessField, "/") = 0 Then
                        sbCode.Append(CodeLineItem("strProcessField = " & GetK2Str(strProcessField, Me.K2Process), 4))
                    Else
                        colLineCodeNewItems = GenerateXMLCodeVB(GetK2Str(strProcessField, Me.K2Process), "strProcessField = ", 2)

                        Dim i7 As Integer
                        For i7 = 1 To colLineCodeNewItems.Count
                            oCodeLine = colLineCodeNewItems(i7)
                            sbCode.Append(CodeLineItem(oCodeLine.Code, oCodeLine.Tabs))
                        Next
                    End If

                    sbCode.Append(CodeLineItem("If Microsoft.VisualBasic.Isnothing(strProcessField) then", 4))
                    sbCode.Append(CodeLineItem("strProcessField = """"", 5))
                    sbCode.Append(CodeLineItem("End If", 4))
                    sbCode.Append(CodeLineItem("Catch", 3))
                    sbCode.Append(CodeLineItem("strProcessField = """"", 4))
                    sbCode.Append(CodeLineItem("End Try", 3))

                    colLineCodeNewItems = GenerateXMLCodeVB(GetK2Str(strTempDirectory, Me.K2Process), "strTempDirectory = ", 2)

                    Dim i8 As Integer
                    For i8 = 1 To colLineCodeNewItems.Count
                        oCodeLine = colLineCodeNewItems(i8)
                        sbCode.Append(CodeLineItem(oCodeLine.Code, oCodeLine.Tabs))
                    Next

                    colLineCodeNewItems = GenerateXMLCodeVB(GetK2Str(strFileName, Me.K2Process), "strFileName = ", 2)

                    Dim i9 As Integer
                    For i9 = 1 To colLineCodeNewItems.Count
                        oCodeLine = colLineCodeNewItems(i9)
                        sbCode.Append(CodeLineItem(oCodeLine.Code, oCodeLine.Tabs))
                    Next

                End If
            End If
        End If

        sbCode.Append(CodeLineItem("objMsg.From = strFrom", 2))
        sbCode.Append(CodeLineItem("objMsg.To = strEmail", 2))
        sbCode.Append(CodeLineItem("objMsg.Subject = strSubject", 2))
        sbCode.Append(CodeLineItem("objMsg.Body = strBody", 2))
        If bAttachment = True Then
            If bfile = True Then
                sbCode.Append(CodeLineItem("objAttachment = New System.Web.Mail.MailAttachment(strAttachmentPath)", 2))
                sbCode.Append(CodeLineItem("objMsg.Attachments.Add(objAttachment)", 2))
                sbCode.Append(CodeLineItem("objSender.Send(objMsg)", 2))
            Else
                If bProcessData = True Then
                    sbCode.Append(CodeLineItem("Try", 2))
                    sbCode.Append(CodeLineItem("strFilePath = K2Utilities.CreateTempFile(strTempDirectory, strProcessField, """", strFileName)", 3))
                    sbCode.Append(CodeLineItem("objAttachment = New System.Web.Mail.MailAttachment(strFilePath)", 3))
                    sbCode.Append(CodeLineItem("objMsg.Attachments.Add(objAttachment)", 3))
                    sbCode.Append(CodeLineItem("Catch Ex as System.Exception", 2))
                    sbCode.Append(CodeLineItem("Throw New System.Exception(ex.Message)", 3))
                    sbCode.Append(CodeLineItem("End Try", 2))
                    sbCode.Append(CodeLineItem("objSender.Send(objMsg)", 2))

                    sbCode.Append(CodeLineItem("Dim oFile As System.IO.File", 2))
                    sbCode.Append(CodeLineItem("Try", 2))
                    sbCode.Append(CodeLineItem("oFile.Delete(strFilePath)", 3))
                    sbCode.Append(CodeLineItem("Catch Ex as System.Exception", 2))
                    sbCode.Append(CodeLineItem("Throw New System.Exception(ex.Message)", 3))
                    sbCode.Append(CodeLineItem("End Try", 2))
                End If
            End If
        Else
            sbCode.Append(CodeLineItem("objSender.Send(objMsg)", 2))
        End If

        sbCode.Append(CodeLineItem("End Function", 1))

        oCodeLine = Nothing
        colLineCodeNewItems = Nothing
        strReturn = sbCode.ToString
        sbCode = Nothing

        Return strReturn

    End Function

    Friend Function GenerateHTTPCodeVB() As String

        Dim strReturn As String
        Dim i As Integer
        Dim sbCode As New System.Text.StringBuilder
        Dim oCodeLine As New CodeLine
        Dim colLineCodeNewItems As New Collection

        Dim strURL As String = Me.HttpURL.Trim

        'Begin Building String
        sbCode.Append(CodeLineItem("Function HTTPFunction(Byval K2 as ClientEventContext)", 1))
        sbCode.Append(CodeLineItem("Dim strURL as String", 2))
        strURL = ReplaceStringTable(strURL)
        colLineCodeNewItems = GenerateXMLCodeVB(GetK2Str(strURL, Me.K2Process), "strURL = ", 2)

        For i = 1 To colLineCodeNewItems.Count
            oCodeLine = colLineCodeNewItems(i)
            sbCode.Append(CodeLineItem(oCodeLine.Code, oCodeLine.Tabs))
        Next

        sbCode.Append(CodeLineItem("strURL = strURL.Replace(""{SERIALNO}"",K2.SerialNumber)", 2))
        sbCode.Append(CodeLineItem("K2.AddWorklist(""ASP"",strURL)", 2))
        sbCode.Append(CodeLineItem("End Function", 1))

        strReturn = Trim(sbCode.ToString)
        sbCode = Nothing
        Return strReturn

    End Function

    Friend Function GenerateMobileCodeVB() As String

        Dim strReturn As String
        Dim i As Integer
        Dim sbCode As New System.Text.StringBuilder
        Dim oCodeLine As New CodeLine
        Dim colLineCodeNewItems As New Collection

        Dim strURL As String = Me.MobileURL.Trim

        'Begin Building String
        sbCode.Append(CodeLineItem("Function MobileFunction(Byval K2 as ClientEventContext)", 1))
        sbCode.Append(CodeLineItem("Dim strURL as String", 2))
        strURL = ReplaceStringTable(strURL)
        colLineCodeNewItems = GenerateXMLCodeVB(GetK2Str(strURL, Me.K2Process), "strURL = ", 2)

        For i = 1 To colLineCodeNewItems.Count
            oCodeLine = colLineCodeNewItems(i)
            sbCode.Append(CodeLineItem(oCodeLine.Code, oCodeLine.Tabs))
        Next

        sbCode.Append(CodeLineItem("strURL = strURL.Replace(""{SERIALNO}"",K2.SerialNumber)", 2))
        sbCode.Append(CodeLineItem("K2.AddWorklist(""ASP"",strURL)", 2))
        sbCode.Append(CodeLineItem("End Function", 1))

        strReturn = Trim(sbCode.ToString)
        sbCode = Nothing
        Return strReturn

    End Function


    ''' <summary>
    ''' Generates Code for Specific Exchange Form Option
    ''' </summary>
    ''' <returns>String Containing Code</returns>
    ''' <remarks></remarks>
    Public Function GenerateExchangeCodeVB() As String
        Dim strReturn As String
        Dim oNode As XmlNode
        Dim oChildNode As XmlNode

        Dim sbCode As New System.Text.StringBuilder

        'Create VB Code
        Dim strProfileName As String
        Dim strForm As String
        strProfileName = Me.ExchangeProfile.Trim
        strForm = ExchangeForm

        sbCode.Append(Chr(9), 0)
        If Me.InfoPathExchangeEvent = True Then
            sbCode.Append("Function ExchangeFunction(Byval K2 as ClientEventContext,ByVal strURL as String)" & vbCrLf & vbCrLf)
        Else
            sbCode.Append("Function ExchangeFunction(Byval K2 as ClientEventContext)" & vbCrLf & vbCrLf)
        End If
        sbCode.Append(Chr(9), 1)
        sbCode.Append("Try" & vbCrLf)

        sbCode.Append(Chr(9), 2)
        sbCode.Append("Dim oSession As New MAPI.Session()" & vbCrLf)
        sbCode.Append(Chr(9), 2)
        sbCode.Append("Dim oMessage As MAPI.Message" & vbCrLf & vbCrLf)
        sbCode.Append(Chr(9), 2)
        sbCode.Append("Dim oRecipient As MAPI.Recipient" & vbCrLf & vbCrLf)
        sbCode.Append(Chr(9), 2)
        sbCode.Append("Dim oSNField As MAPI.Field" & vbCrLf & vbCrLf)

        sbCode.Append(Chr(9), 2)
        sbCode.Append("oSession.Logon(""" & strProfileName & """)" & vbCrLf)
        sbCode.Append(Chr(9), 2)
        sbCode.Append("oMessage = oSession.Outbox.Messages.Add" & vbCrLf)
        sbCode.Append(Chr(9), 2)
        sbCode.Append("oRecipient = oMessage.Recipients.Add()" & vbCrLf)
        sbCode.Append(Chr(9), 2)
        sbCode.Append("oRecipient.Name = K2.ActivityInstanceDestination.User.Email" & vbCrLf)
        sbCode.Append(Chr(9), 2)
        sbCode.Append("oRecipient.Resolve()" & vbCrLf)

        sbCode.Append(Chr(9), 2)
        sbCode.Append("oMessage.Subject = ""Exchange Form""" & vbCrLf)
        sbCode.Append(Chr(9), 2)
        sbCode.Append("oMessage.Type = """ & strForm & """" & vbCrLf)

        If Me.InfoPathExchangeEvent = True Then
            sbCode.Append(Chr(9), 2)
            sbCode.Append("oMessage.Text += System.Environment.NewLine & "" HTTP InfoPath URL: "" & strUrl" & vbCrLf)
        End If

        sbCode.Append(Chr(9), 2)
        sbCode.Append("oSNField =" & vbTab & "oMessage.Fields.Add(""K2SN"",8)" & vbCrLf)
        sbCode.Append(Chr(9), 2)
        sbCode.Append("oSNField.Value = K2.SerialNumber" & vbCrLf)
        sbCode.Append(Chr(9), 2)
        sbCode.Append("oMessage.Send(False, False)" & vbCrLf)
        sbCode.Append(Chr(9), 2)
        sbCode.Append("oSession.Logoff()" & vbCrLf)
        sbCode.Append(Chr(9), 2)
        sbCode.Append("oSession = Nothing" & vbCrLf & vbCrLf)

        sbCode.Append(Chr(9), 1)
        sbCode.Append("Catch ex As System.Exception" & vbCrLf)
        sbCode.Append(Chr(9), 2)
        sbCode.Append("Throw New System.Exception(ex.Message)" & vbCrLf)
        sbCode.Append(Chr(9), 1)
        sbCode.Append("End Try" & vbCrLf)
        sbCode.Append(Chr(9), 0)
        sbCode.Append("End Function" & vbCrLf)

        strReturn = Trim(sbCode.ToString())

        sbCode = Nothing
        oChildNode = Nothing
        oNode = Nothing

        Return strReturn

    End Function


#End Region

#Region " C# CodeGen Methods "

    ''' <summary>
    ''' Returns CodeString of the Code for a Client Event depending on Specific Property Values
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GenerateEventCodeCSharp(ByVal oProject As Project) As String

        Dim strReturn As String

        Dim sbCode As New System.Text.StringBuilder


        Try
            sbCode.Append(CodeLineItem("public void Main(ClientEventContext K2)", 1))
            sbCode.Append(CodeLineItem("{", 1))

            If Me.SMTPNotification = True Then
                sbCode.Append(CodeLineItem("try", 2))
                sbCode.Append(CodeLineItem("{", 2))
                sbCode.Append(CodeLineItem("SMTPFunction(K2);", 3))
                sbCode.Append(CodeLineItem("}", 2))
                sbCode.Append(CodeLineItem("catch (System.Exception ex)", 2))
                sbCode.Append(CodeLineItem("{", 2))
                sbCode.Append(CodeLineItem("throw new System.Exception(ex.Message);", 3))
                sbCode.Append(CodeLineItem("}", 2))

                AddSMTPMailReferences(oProject)
            End If

            If Me.HttpLink = True Then
                sbCode.Append(CodeLineItem("try", 2))
                sbCode.Append(CodeLineItem("{", 2))
                sbCode.Append(CodeLineItem("HTTPFunction(K2);", 3))
                sbCode.Append(CodeLineItem("}", 2))
                sbCode.Append(CodeLineItem("catch (System.Exception ex)", 2))
                sbCode.Append(CodeLineItem("{", 2))
                sbCode.Append(CodeLineItem("throw new System.Exception(ex.Message);", 3))
                sbCode.Append(CodeLineItem("}", 2))
            End If

            If Me.MobileLink = True Then
                sbCode.Append(CodeLineItem("try", 2))
                sbCode.Append(CodeLineItem("{", 2))
                sbCode.Append(CodeLineItem("MobileFunction(K2);", 3))
                sbCode.Append(CodeLineItem("}", 2))
                sbCode.Append(CodeLineItem("catch (System.Exception ex)", 2))
                sbCode.Append(CodeLineItem("{", 2))
                sbCode.Append(CodeLineItem("throw new System.Exception(ex.Message);", 3))
                sbCode.Append(CodeLineItem("}", 2))
            End If

            If Me.Exchange = True Then
                sbCode.Append(CodeLineItem("try", 2))
                sbCode.Append(CodeLineItem("{", 2))
                sbCode.Append(CodeLineItem("ExchangeFunction(K2);", 3))
                sbCode.Append(CodeLineItem("}", 2))
                sbCode.Append(CodeLineItem("catch (System.Exception ex)", 3))
                sbCode.Append(CodeLineItem("{", 2))
                sbCode.Append(CodeLineItem("throw new System.Exception(ex.Message);", 3))
                sbCode.Append(CodeLineItem("}", 2))
            End If

            'Adding False Here, otherwise the code to manually set False to Credentials just Grows
            If Me.VerifyCredentials = False Then
                sbCode.Append(Chr(9), 1)
                sbCode.Append("K2.VerifyCredentials = false;" & vbCrLf)
            End If

            sbCode.Append(CodeLineItem("}", 1))

            If Me.SMTPNotification = True Then
                sbCode.Append(Me.GenerateSMTPCodeCSharp & vbCrLf)
            End If

            If Me.HttpLink = True Then
                sbCode.Append(Me.GenerateHTTPCodeCSharp & vbCrLf)
            End If

    
            If Me.MobileLink = True Then
                sbCode.Append(Me.GenerateMobileCodeCSharp & vbCrLf)
            End If

            If Me.Exchange = True Then
                sbCode.Append(Me.GenerateExchangeCodeCSharp & vbCrLf)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "K2.net Studio")
        End Try

        strReturn = sbCode.ToString()

        Return strReturn

    End Function

    Friend Function GenerateSMTPCodeCSharp() As String

        Dim strReturn As String

        Dim sbCode As New System.Text.StringBuilder

        Dim oCodeLine As New CodeLine

        'Declare K2 Runtime Variables
        Dim strFrom As String
        Dim bDestination As Boolean
        Dim bUseEmail As Boolean
        Dim strEmailAddress As String
        Dim strSubject As String
        Dim strBody As String
        Dim bAttachment As Boolean
        Dim bfile As Boolean
        Dim strAttachmentPath As String
        Dim bProcessData As Boolean
        Dim strProcessField As String
        Dim strTempDirectory As String
        Dim strFileName As String
        Dim bDefaultMailServer As Boolean
        Dim strMailServer As String

        'Process Accordingly
        Try
            strFrom = XmlConvert.DecodeName(Me.SMTPNotificationObject.FromAddress)
            bDestination = Me.SMTPNotificationObject.UseDestination
            bUseEmail = Me.SMTPNotificationObject.UseEmail
            strEmailAddress = XmlConvert.DecodeName(Me.SMTPNotificationObject.EmailAddress)
            strSubject = XmlConvert.DecodeName(Me.SMTPNotificationObject.Subject)
            strBody = XmlConvert.DecodeName(Me.SMTPNotificationObject.Body)
            bAttachment = Me.SMTPNotificationObject.Attachment
            bfile = Me.SMTPNotificationObject.UseFile
            strAttachmentPath = XmlConvert.DecodeName(Me.SMTPNotificationObject.AttachmentPath)
            bProcessData = Me.SMTPNotificationObject.UseProcessData
            strProcessField = XmlConvert.DecodeName(Me.SMTPNotificationObject.ProcessDataField)
            strTempDirectory = XmlConvert.DecodeName(Me.SMTPNotificationObject.TempDirectory)
            strFileName = XmlConvert.DecodeName(Me.SMTPNotificationObject.FileName)
            bDefaultMailServer = Me.SMTPNotificationObject.UseDefaultMailServer
            strMailServer = XmlConvert.DecodeName(Me.SMTPNotificationObject.MailServer)
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "K2.net Studio")
            Exit Function
        End Try

        'Begin Building String
        sbCode.Append(CodeLineItem("public void SMTPFunction(ClientEventContext K2)", 1))
        sbCode.Append(CodeLineItem("{", 1))
        sbCode.Append(CodeLineItem("System.Web.Mail.MailMessage objMsg = new System.Web.Mail.MailMessage();", 2))
        sbCode.Append(CodeLineItem("System.Web.Mail.MailAttachment objAttachment;", 2))
        sbCode.Append(CodeLineItem("object strFrom = """";", 2))
        sbCode.Append(CodeLineItem("object strEmail = """";", 2))
        sbCode.Append(CodeLineItem("object strSubject = """";", 2))
        sbCode.Append(CodeLineItem("object strBody = """";", 2))
        If bAttachment = True Then
            If bfile = True Then
                sbCode.Append(CodeLineItem("object strAttachmentPath = """";", 2))
            Else
                If bProcessData = True Then
                    sbCode.Append(CodeLineItem("SourceCode.K2Utilities.AddReference K2Utilities = new SourceCode.K2Utilities.AddReference();", 2))
                    sbCode.Append(CodeLineItem("object strFilePath = """";", 2))
                    sbCode.Append(CodeLineItem("object strProcessField = """";", 2))
                    sbCode.Append(CodeLineItem("object strTempDirectory = """";", 2))
                    sbCode.Append(CodeLineItem("object strFileName = """";", 2))
                End If
            End If
        End If

        'Declare XML Document Object for Later Usage
        sbCode.Append(CodeLineItem("System.Xml.XmlDocument oXMLDoc = new System.Xml.XmlDocument(); ", 2))
        sbCode.Append(CodeLineItem("System.Xml.XmlNode oNode = null;", 2))

        Dim colLineCodeNewItems As New Collection

        'Mail Server Needs Setting
        If bDefaultMailServer = False Then
            sbCode.Append(CodeLineItem("object strMailServer = """";", 2))
            colLineCodeNewItems = GenerateXMLCodeCSharp(GetK2StrCSharp(strMailServer, Me.K2Process), "strMailServer = ", 2)

            Dim i As Integer
            For i = 1 To colLineCodeNewItems.Count
                oCodeLine = colLineCodeNewItems(i)
                sbCode.Append(CodeLineItem(oCodeLine.Code, oCodeLine.Tabs))
            Next

            sbCode.Append(CodeLineItem("System.Web.Mail.SmtpMail.SmtpServer = strMailServer.ToString();", 2))
        Else
            sbCode.Append(CodeLineItem("System.Web.Mail.SmtpMail.SmtpServer = SourceCode.K2Utilities.GeneralMod.GetDefaultSMTPServer();", 2))
        End If

        'From
        colLineCodeNewItems = GenerateXMLCodeCSharp(GetK2StrCSharp(strFrom, Me.K2Process), "strFrom = ", 2)

        Dim i2 As Integer
        For i2 = 1 To colLineCodeNewItems.Count
            oCodeLine = colLineCodeNewItems(i2)
            sbCode.Append(CodeLineItem(oCodeLine.Code, oCodeLine.Tabs))
        Next

        'Recipient
        If bDestination = True Then
            sbCode.Append(CodeLineItem("User oUser;", 2))
            sbCode.Append(CodeLineItem("oUser = K2.ActivityInstanceDestination.User;", 2))
            sbCode.Append(CodeLineItem("strEmail = oUser.Email;", 2))
        Else
            colLineCodeNewItems = GenerateXMLCodeCSharp(GetK2StrCSharp(strEmailAddress, Me.K2Process), "strEmail = ", 2)

            Dim i3 As Integer
            For i3 = 1 To colLineCodeNewItems.Count
                oCodeLine = colLineCodeNewItems(i3)
                sbCode.Append(CodeLineItem(oCodeLine.Code, oCodeLine.Tabs))
            Next
        End If

        'Check Email Address and throw an error if it is empty
        sbCode.Append(CodeLineItem("if(strEmail.ToString().Trim().Length == 0)", 2))
        sbCode.Append(CodeLineItem("{", 2))
        sbCode.Append(CodeLineItem("throw new System.Exception(""No Email Address was supplied, please rectify and try again."");", 3))
        sbCode.Append(CodeLineItem("}", 2))

        'Subject
        colLineCodeNewItems = GenerateXMLCodeCSharp(GetK2StrCSharp(strSubject, Me.K2Process), "strSubject = ", 2)

        Dim i4 As Integer
        For i4 = 1 To colLineCodeNewItems.Count
            oCodeLine = colLineCodeNewItems(i4)
            sbCode.Append(CodeLineItem(oCodeLine.Code, oCodeLine.Tabs))
        Next

        'Body
        colLineCodeNewItems = GenerateXMLCodeCSharp(GetK2StrCSharp(strBody, Me.K2Process), "strBody = ", 2)

        Dim i5 As Integer
        For i5 = 1 To colLineCodeNewItems.Count
            oCodeLine = colLineCodeNewItems(i5)
            sbCode.Append(CodeLineItem(oCodeLine.Code, oCodeLine.Tabs))
        Next
        sbCode.Append(vbCrLf + vbCrLf)

        'Client URL Or Mobile URL If Necessary
        If Me.HttpLink = True Then
            sbCode.Append(CodeLineItem("object strURL = """";", 2))
            Dim strURL As String = Me.HttpURL.Trim
            strURL = ReplaceStringTable(strURL)
            colLineCodeNewItems = GenerateXMLCodeCSharp(GetK2StrCSharp(strURL, Me.K2Process), "strURL = ", 2)

            Dim i11 As Integer
            For i11 = 1 To colLineCodeNewItems.Count
                oCodeLine = colLineCodeNewItems(i11)
                sbCode.Append(CodeLineItem(oCodeLine.Code, oCodeLine.Tabs))
            Next

            sbCode.Append(CodeLineItem("strURL = strURL.ToString().Replace(""{SERIALNO}"",K2.SerialNumber);", 2))

            sbCode.Append(CodeLineItem("if(strBody.ToString().IndexOf(""[Web Page URL]"")>=0)", 2))
            sbCode.Append(CodeLineItem("{", 2))
            sbCode.Append(CodeLineItem("strBody = strBody.ToString().Replace(""[Web Page URL]"", strURL.ToString());", 3))
            sbCode.Append(CodeLineItem("}", 2))
            sbCode.Append(CodeLineItem("else", 2))
            sbCode.Append(CodeLineItem("{", 2))
            sbCode.Append(CodeLineItem("strBody += System.Environment.NewLine + System.Environment.NewLine + ""HTTP URL: "" + strURL;", 3))
            sbCode.Append(CodeLineItem("}", 2))
        End If

        'Append Mobile URL If Necessary
        If Me.MobileLink = True Then
            sbCode.Append(CodeLineItem("object strMobileURL = """";", 2))
            Dim strMobileURL As String = Me.MobileURL.Trim
            strMobileURL = ReplaceStringTable(strMobileURL)
            colLineCodeNewItems = GenerateXMLCodeCSharp(GetK2StrCSharp(strMobileURL, Me.K2Process), "strMobileURL = ", 2)

            Dim i12 As Integer
            For i12 = 1 To colLineCodeNewItems.Count
                oCodeLine = colLineCodeNewItems(i12)
                sbCode.Append(CodeLineItem(oCodeLine.Code, oCodeLine.Tabs))
            Next

            sbCode.Append(CodeLineItem("strMobileURL = strMobileURL.ToString().Replace(""{SERIALNO}"",K2.SerialNumber);", 2))

            sbCode.Append(CodeLineItem("if(strBody.ToString().IndexOf(""[Mobile URL]"")>=0)", 2))
            sbCode.Append(CodeLineItem("{", 2))
            sbCode.Append(CodeLineItem("strBody = strBody.ToString().Replace(""[Mobile URL]"", strMobileURL.ToString());", 3))
            sbCode.Append(CodeLineItem("}", 2))
            sbCode.Append(CodeLineItem("else", 2))
            sbCode.Append(CodeLineItem("{", 2))
            sbCode.Append(CodeLineItem("strBody += System.Environment.NewLine + System.Environment.NewLine + ""Mobile URL: "" + strMobileURL;", 3))
            sbCode.Append(CodeLineItem("}", 2))
        End If

        'Attachments
        If bAttachment = True Then
            If bfile = True Then
                colLineCodeNewItems = GenerateXMLCodeCSharp(GetK2StrCSharp(strAttachmentPath, Me.K2Process), "strAttachmentPath = ", 2)

                Dim i7 As Integer
                For i7 = 1 To colLineCodeNewItems.Count
                    oCodeLine = colLineCodeNewItems(i7)
                    sbCode.Append(CodeLineItem(oCodeLine.Code, oCodeLine.Tabs))
                Next
            Else
                If bProcessData = True Then
                    sbCode.Append(CodeLineItem("try", 3))
                    sbCode.Append(CodeLineItem("{", 3))
                    If InStr(strProcessField, "/") = 0 Then
                        sbCode.Append(CodeLineItem("strProcessField = " & GetK2StrCSharp(strProcessField, Me.K2Process), 4) & ";")
                    Else
                        colLineCodeNewItems = GenerateXMLCodeCSharp(GetK2StrCSharp(strProcessField, Me.K2Process), "strProcessField = ", 2)

                        Dim i8 As Integer
                        For i8 = 1 To colLineCodeNewItems.Count
                            oCodeLine = colLineCodeNewItems(i8)
                            sbCode.Append(CodeLineItem(oCodeLine.Code, oCodeLine.Tabs))
                        Next
                    End If
                    sbCode.Append(CodeLineItem("if(strProcessField == null)", 4))
                    sbCode.Append(CodeLineItem("{", 4))
                    sbCode.Append(CodeLineItem("strProcessField = """";", 5))
                    sbCode.Append(CodeLineItem("}", 4))
                    sbCode.Append(CodeLineItem("}", 3))
                    sbCode.Append(CodeLineItem("catch", 3))
                    sbCode.Append(CodeLineItem("{", 3))
                    sbCode.Append(CodeLineItem("strProcessField = """";", 4))
                    sbCode.Append(CodeLineItem("}", 3))

                    colLineCodeNewItems = GenerateXMLCodeCSharp(GetK2StrCSharp(strTempDirectory, Me.K2Process), "strTempDirectory = ", 2)

                    Dim i9 As Integer
                    For i9 = 1 To colLineCodeNewItems.Count
                        oCodeLine = colLineCodeNewItems(i9)
                        sbCode.Append(CodeLineItem(oCodeLine.Code, oCodeLine.Tabs))
                    Next

                    colLineCodeNewItems = GenerateXMLCodeCSharp(GetK2StrCSharp(strFileName, Me.K2Process), "strFileName = ", 2)

                    Dim i10 As Integer
                    For i10 = 1 To colLineCodeNewItems.Count
                        oCodeLine = colLineCodeNewItems(i10)
                        sbCode.Append(CodeLineItem(oCodeLine.Code, oCodeLine.Tabs))
                    Next
                End If
            End If
        End If

        sbCode.Append(CodeLineItem("objMsg.From = strFrom.ToString();", 2))
        sbCode.Append(CodeLineItem("objMsg.To = strEmail.ToString();", 2))
        sbCode.Append(CodeLineItem("objMsg.Subject = strSubject.ToString();", 2))
        sbCode.Append(CodeLineItem("objMsg.Body = strBody.ToString();", 2))
        If bAttachment = True Then
            If bfile = True Then
                sbCode.Append(CodeLineItem("objAttachment = new System.Web.Mail.MailAttachment(strAttachmentPath.ToString());", 2))
                sbCode.Append(CodeLineItem("objMsg.Attachments.Add(objAttachment);", 2))
                sbCode.Append(CodeLineItem("System.Web.Mail.SmtpMail.Send(objMsg);", 2))
            Else
                If bProcessData = True Then
                    sbCode.Append(CodeLineItem("try", 2))
                    sbCode.Append(CodeLineItem("{", 2))
                    sbCode.Append(CodeLineItem("string IEPath = """";", 3))
                    sbCode.Append(CodeLineItem("strFilePath = K2Utilities.CreateTempFile(strTempDirectory.ToString(),strProcessField.ToString(),ref IEPath, strFileName.ToString());", 3))
                    sbCode.Append(CodeLineItem("objAttachment = new System.Web.Mail.MailAttachment(strFilePath.ToString());", 3))
                    sbCode.Append(CodeLineItem("objMsg.Attachments.Add(objAttachment);", 3))
                    sbCode.Append(CodeLineItem("}", 2))
                    sbCode.Append(CodeLineItem("catch (System.Exception ex)", 2))
                    sbCode.Append(CodeLineItem("{", 2))
                    sbCode.Append(CodeLineItem("throw new System.Exception(ex.Message);", 3))
                    sbCode.Append(CodeLineItem("}", 2))
                    sbCode.Append(CodeLineItem("System.Web.Mail.SmtpMail.Send(objMsg);", 2))

                    sbCode.Append(CodeLineItem("try", 2))
                    sbCode.Append(CodeLineItem("{", 2))
                    sbCode.Append(CodeLineItem("System.IO.File.Delete(strFilePath.ToString());", 3))
                    sbCode.Append(CodeLineItem("}", 2))
                    sbCode.Append(CodeLineItem("catch (System.Exception ex)", 2))
                    sbCode.Append(CodeLineItem("{", 2))
                    sbCode.Append(CodeLineItem("throw new System.Exception(ex.Message);", 3))
                    sbCode.Append(CodeLineItem("}", 2))
                End If
            End If
        Else
            sbCode.Append(CodeLineItem("System.Web.Mail.SmtpMail.Send(objMsg);", 2))
        End If
        sbCode.Append(CodeLineItem("}", 1))

        oCodeLine = Nothing
        colLineCodeNewItems = Nothing
        strReturn = sbCode.ToString
        sbCode = Nothing

        Return strReturn

    End Function

    Friend Function GenerateHTTPCodeCSharp() As String

        Dim strReturn As String
        Dim i As Integer
        Dim sbCode As New System.Text.StringBuilder
        Dim oCodeLine As New CodeLine
        Dim colLineCodeNewItems As New Collection

        Dim strURL As String = Me.HttpURL.Trim

        'Begin Building String
        sbCode.Append(CodeLineItem("public void HTTPFunction(ClientEventContext K2)", 1))
        sbCode.Append(CodeLineItem("{", 1))
        sbCode.Append(vbCrLf)
        sbCode.Append(Chr(9), 1)
        sbCode.Append("string strURL = """";" & vbCrLf)
        strURL = ReplaceStringTable(strURL)
        colLineCodeNewItems = GenerateXMLCodeCSharp(GetK2StrCSharp(strURL, Me.K2Process), "strURL = ", 2)

        For i = 1 To colLineCodeNewItems.Count
            oCodeLine = colLineCodeNewItems(i)
            sbCode.Append(CodeLineItem(oCodeLine.Code, oCodeLine.Tabs))
        Next

        sbCode.Append(CodeLineItem("strURL = strURL.Replace(""{SERIALNO}"",K2.SerialNumber);", 2))
        sbCode.Append(CodeLineItem("K2.AddWorklist(""ASP"",strURL);", 2))
        sbCode.Append(CodeLineItem("}", 1))

        strReturn = Trim(sbCode.ToString)
        sbCode = Nothing
        Return strReturn

    End Function

    Friend Function GenerateMobileCodeCSharp() As String

        Dim strReturn As String
        Dim i As Integer
        Dim sbCode As New System.Text.StringBuilder
        Dim oCodeLine As New CodeLine
        Dim colLineCodeNewItems As New Collection

        Dim strURL As String = Me.MobileURL.Trim

        'Begin Building String
        sbCode.Append(CodeLineItem("public void MobileFunction(ClientEventContext K2)", 1))
        sbCode.Append(CodeLineItem("{", 1))
        sbCode.Append(vbCrLf)
        sbCode.Append(Chr(9), 1)
        sbCode.Append("string strURL = """";" & vbCrLf)
        strURL = ReplaceStringTable(strURL)
        colLineCodeNewItems = GenerateXMLCodeCSharp(GetK2StrCSharp(strURL, Me.K2Process), "strURL = ", 2)

        For i = 1 To colLineCodeNewItems.Count
            oCodeLine = colLineCodeNewItems(i)
            sbCode.Append(CodeLineItem(oCodeLine.Code, oCodeLine.Tabs))
        Next

        sbCode.Append(CodeLineItem("strURL = strURL.Replace(""{SERIALNO}"",K2.SerialNumber);", 2))
        sbCode.Append(CodeLineItem("K2.AddWorklist(""ASP"",strURL);", 2))
        sbCode.Append(CodeLineItem("}", 1))

        strReturn = Trim(sbCode.ToString)
        sbCode = Nothing
        Return strReturn

    End Function

    ''' <summary>
    ''' Generates Code for Specific Exchange Form Option
    ''' </summary>
    ''' <returns>String Containing Code</returns>
    ''' <remarks></remarks>
    Public Function GenerateExchangeCodeCSharp() As String

        Dim strReturn As String
        Dim oNode As XmlNode
        Dim oChildNode As XmlNode
        Dim sbCode As New System.Text.StringBuilder

        'Create C# Code
        Dim strProfileName As String
        Dim strForm As String
        strProfileName = Me.ExchangeProfile.Trim
        strForm = Me.ExchangeForm.Trim

        sbCode.Append(Chr(9), 0)
        If Me.InfoPathExchangeEvent = True Then
            sbCode.Append(CodeLineItem("public void ExchangeFunction(ClientEventContext K2,string strURL)", 1))
        Else
            sbCode.Append(CodeLineItem("public void ExchangeFunction(ClientEventContext K2)", 1))
        End If
        sbCode.Append(CodeLineItem("{", 1))
        sbCode.Append(CodeLineItem("try", 2))
        sbCode.Append(CodeLineItem("{", 2))
        sbCode.Append(CodeLineItem("object vEmpty = System.Reflection.Missing.Value;", 3))
        sbCode.Append(CodeLineItem("MAPI.Session oSession = new MAPI.Session();", 3))
        sbCode.Append(CodeLineItem("MAPI.Field oSNField;", 3))
        sbCode.Append(CodeLineItem("MAPI.Fields oFields;", 3))
        sbCode.Append(CodeLineItem("oSession.Logon(""" + strProfileName + """,vEmpty,vEmpty,vEmpty,vEmpty,vEmpty,vEmpty);", 3))
        sbCode.Append(CodeLineItem("MAPI.Folder outbox = (MAPI.Folder)oSession.Outbox;", 3))
        sbCode.Append(CodeLineItem("MAPI.Messages outMsgs = (MAPI.Messages)outbox.Messages;", 3))
        sbCode.Append(CodeLineItem("MAPI.Message newMsg = (MAPI.Message)outMsgs.Add(""Exchange Form"", """",vEmpty, vEmpty);", 3))
        sbCode.Append(CodeLineItem("MAPI.Recipients recs = (MAPI.Recipients)newMsg.Recipients;", 3))
        sbCode.Append(CodeLineItem("MAPI.Recipient rec = (MAPI.Recipient)recs.Add(null, null, null, null);", 3))
        sbCode.Append(CodeLineItem("rec.Name = K2.ActivityInstanceDestination.User.Email;", 3))
        sbCode.Append(CodeLineItem("rec.Type = MAPI.mapiRecipientType.mapiTo;", 3))
        sbCode.Append(CodeLineItem("rec.Resolve(false);", 3))
        sbCode.Append(CodeLineItem("newMsg.Type = """ + strForm + """;", 3))
        sbCode.Append(CodeLineItem("oFields = (MAPI.Fields)newMsg.Fields;", 3))
        sbCode.Append(CodeLineItem("oSNField = (MAPI.Field)oFields.Add(""K2SN"",8,vEmpty,vEmpty);", 3))
        sbCode.Append(CodeLineItem("oSNField.Value = K2.SerialNumber;", 3))
        If Me.InfoPathExchangeEvent = True Then
            sbCode.Append(CodeLineItem("newMsg.Text += System.Environment.NewLine + "" HTTP InfoPath URL: "" + strURL;", 3))
        End If
        sbCode.Append(CodeLineItem("newMsg.Send(true, false, null);", 3))
        sbCode.Append(CodeLineItem("oSession.Logoff();", 3))
        sbCode.Append(CodeLineItem("oSession = null;", 3))
        sbCode.Append(CodeLineItem("}", 2))
        sbCode.Append(CodeLineItem("catch (System.Exception ex)", 2))
        sbCode.Append(CodeLineItem("{", 2))
        sbCode.Append(CodeLineItem("throw new System.Exception(ex.Message);", 3))
        sbCode.Append(CodeLineItem("}", 2))

        sbCode.Append(CodeLineItem("}", 1))
        strReturn = Trim(sbCode.ToString())
        sbCode = Nothing
        oChildNode = Nothing
        oNode = Nothing

        Return strReturn

    End Function

    Friend Function GenerateMSNCodeCSharp() As String

        Dim strReturn As String
        Dim oNode As XmlNode
        Dim oChildNode As XmlNode
        Dim sbCode As New System.Text.StringBuilder

        sbCode.Append(CodeLineItem("public void MSNFunction(ClientEventContext K2)", 1))
        sbCode.Append(CodeLineItem("{", 1))

        sbCode.Append(CodeLineItem("}", 1))
        strReturn = Trim(sbCode.ToString)
        sbCode = Nothing
        oChildNode = Nothing
        oNode = Nothing

        Return strReturn

    End Function

    Friend Function GenerateOfficeCodeCSharp() As String

        Dim strReturn As String
        Dim oNode As XmlNode
        Dim oChildNode As XmlNode
        Dim sbCode As New System.Text.StringBuilder

        sbCode.Append(CodeLineItem("public void OfficeFunction(ClientEventContext K2)", 1))
        sbCode.Append(CodeLineItem("{", 1))

        sbCode.Append(CodeLineItem("}", 1))
        strReturn = Trim(sbCode.ToString)
        sbCode = Nothing
        oChildNode = Nothing
        oNode = Nothing

        Return strReturn

    End Function

#End Region

#Region " Convert Older Data Methods "

    ''' <summary>
    ''' Convert Data from older template format
    ''' </summary>
    ''' <param name="XMLString"></param>
    ''' <remarks></remarks>
    Friend Function ConvertOldData(ByVal XMLString As String) As ClientEventObject
        Dim oParentNode As XmlNode
        Dim oChildNode As XmlNode
        Dim oXMLDocument As New XmlDocument
        Try
            oXMLDocument.LoadXml(XMLString)
        Catch ex As Exception
            Exit Function
        End Try

        Try
            oParentNode = oXMLDocument.SelectSingleNode("ClientEvent/ClientScript")

            If Not IsNothing(oParentNode) Then
                Me.ClientSideCode = CType(oParentNode.Attributes("Checked").Value, Boolean)
            End If

            oParentNode = oXMLDocument.SelectSingleNode("ClientEvent/Exchange")

            If Not IsNothing(oParentNode) Then
                Me.Exchange = CType(oParentNode.Attributes("Checked").Value, Boolean)
                If Not oParentNode.Attributes("Profile") Is Nothing Then
                    Me.ExchangeProfile = oParentNode.Attributes("Profile").Value
                End If
                Me.ExchangeForm = Trim(oParentNode.InnerText)
            End If

            oParentNode = oXMLDocument.SelectSingleNode("ClientEvent/SMTP")
            If Not IsNothing(oParentNode) Then
                Me.SMTPNotification = CType(oParentNode.Attributes("Checked").Value, Boolean)

                oParentNode = oXMLDocument.SelectSingleNode("ClientEvent/SMTP")
                If Not IsNothing(oParentNode) Then
                    oChildNode = oParentNode.SelectSingleNode("From")
                    If Not IsNothing(oChildNode) Then
                        Me.SMTPNotificationObject.FromAddress = oChildNode.InnerText
                    End If

                    oChildNode = oParentNode.SelectSingleNode("ToDestUser")
                    If Not IsNothing(oChildNode) Then
                        Me.SMTPNotificationObject.UseDestination = CType(oChildNode.InnerText, Boolean)
                    End If

                    oChildNode = oParentNode.SelectSingleNode("ToEmailAddress")
                    If Not IsNothing(oChildNode) Then
                        Me.SMTPNotificationObject.UseEmail = CType(oChildNode.InnerText, Boolean)
                    End If

                    oChildNode = oParentNode.SelectSingleNode("EmailAddress")
                    If Not IsNothing(oChildNode) Then
                        Me.SMTPNotificationObject.EmailAddress = oChildNode.InnerText
                    End If

                    oChildNode = oParentNode.SelectSingleNode("Subject")
                    If Not IsNothing(oChildNode) Then
                        Me.SMTPNotificationObject.Subject = oChildNode.InnerText
                    End If

                    oChildNode = oParentNode.SelectSingleNode("Body")
                    If Not IsNothing(oChildNode) Then
                        Me.SMTPNotificationObject.Body = oChildNode.InnerText
                    End If

                    oChildNode = oParentNode.SelectSingleNode("Attachment")
                    If Not IsNothing(oChildNode) Then
                        Me.SMTPNotificationObject.Attachment = CType(oChildNode.InnerText, Boolean)
                    End If

                    oChildNode = oParentNode.SelectSingleNode("File")
                    If Not IsNothing(oChildNode) Then
                        Me.SMTPNotificationObject.UseFile = CType(oChildNode.InnerText, Boolean)
                    End If

                    oChildNode = oParentNode.SelectSingleNode("AttachmentPath")
                    If Not IsNothing(oChildNode) Then
                        Me.SMTPNotificationObject.AttachmentPath = oChildNode.InnerText
                    End If

                    oChildNode = oParentNode.SelectSingleNode("ProcessData")
                    If Not IsNothing(oChildNode) Then
                        Me.SMTPNotificationObject.UseProcessData = CType(oChildNode.InnerText, Boolean)
                    End If

                    oChildNode = oParentNode.SelectSingleNode("ProcessDataField")
                    If Not IsNothing(oChildNode) Then
                        Me.SMTPNotificationObject.ProcessDataField = oChildNode.InnerText
                    End If

                    oChildNode = oParentNode.SelectSingleNode("TempDirectory")
                    If Not IsNothing(oChildNode) Then
                        Me.SMTPNotificationObject.TempDirectory = oChildNode.InnerText
                    End If

                    oChildNode = oParentNode.SelectSingleNode("FileName")
                    If Not IsNothing(oChildNode) Then
                        Me.SMTPNotificationObject.FileName = oChildNode.InnerText
                    End If

                    oChildNode = oParentNode.SelectSingleNode("UseDefaultMailServer")
                    If Not IsNothing(oChildNode) Then
                        Me.SMTPNotificationObject.UseDefaultMailServer = CType(oChildNode.InnerText, Boolean)
                    Else
                        Me.SMTPNotificationObject.UseDefaultMailServer = True
                    End If

                    oChildNode = oParentNode.SelectSingleNode("MailServer")
                    If Not IsNothing(oChildNode) Then
                        Me.SMTPNotificationObject.MailServer = oChildNode.InnerText
                    End If
                End If
            End If

            oParentNode = oXMLDocument.SelectSingleNode("ClientEvent/HTTP")
            If Not IsNothing(oParentNode) Then
                Me.HttpLink = CType(oParentNode.Attributes("Checked").Value, Boolean)
                Me.HttpURL = Trim(oParentNode.InnerText)
            End If

            oParentNode = oXMLDocument.SelectSingleNode("ClientEvent/Mobile")
            If Not IsNothing(oParentNode) Then
                Me.MobileLink = CType(oParentNode.Attributes("Checked").Value, Boolean)
                Me.MobileURL = Trim(oParentNode.InnerText)
            End If

            'Check for a UseCode node with Checked set to True.
            oParentNode = oXMLDocument.SelectSingleNode("ClientEvent/UseCode")
            If Not IsNothing(oParentNode) Then
                If oParentNode.Attributes("Checked").Value = "True" Then
                    Me.UseCode = True
                End If
            End If
        Catch ex As Exception
            oXMLDocument = Nothing
            oParentNode = Nothing
            Throw New System.Exception(ex.Message)
        End Try


        oXMLDocument = Nothing
        oParentNode = Nothing
        Return Me
    End Function

#End Region

End Class
