' Sends one fixed HTML mail message through System.Web.Mail, using the SMTP server name returned
' by GeneralMod.GetDefaultSMTPServer.
Option Explicit On 
Option Strict On
Imports System.Web.Mail
Imports System.Xml
Imports SourceCode.K2Utilities

Friend Module CheckCode
    Public Sub SendMail()
        Dim objMsg As New System.Web.Mail.MailMessage
        Dim xDoc As New XmlDocument
        Dim strBody As String
        Dim strSubject As String
        Dim strFrom As String
        Dim strTo As String
        ' SmtpServer is a shared setting, so this assignment also applies to every later
        ' SmtpMail.Send call in the process.
        System.Web.Mail.SmtpMail.SmtpServer = GeneralMod.GetDefaultSMTPServer()

        strFrom = "k2server"
        strTo = "test"
        strSubject = "234"
        strBody = "234"
        objMsg.From = strFrom
        objMsg.To = strTo
        objMsg.Subject = strSubject
        objMsg.Body = strBody
        objMsg.BodyFormat = System.Web.Mail.MailFormat.Html
        System.Web.Mail.SmtpMail.Send(objMsg)
    End Sub
End Module
