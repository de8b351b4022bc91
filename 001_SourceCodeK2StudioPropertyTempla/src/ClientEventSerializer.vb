' Holds e-mail notification settings for a client event, and turns a ClientEventObject into XML
' text and back with XmlSerializer. Text opening with the legacy <ClientEvent> tag goes to the
' object's ConvertOldData. Any other text is deserialized and replaces the caller's reference.
' Errors are reported in a message box and swallowed, so SerializeData then returns Nothing and
' the object passed in stays as it was.
Imports System.Xml.Serialization
Imports System.IO

Public Class ClientEventNotification
#Region "Properties"
    Public FromAddress As String = ""
    Public EmailAddress As String = ""
    Public Subject As String = ""
    Public Body As String = ""
    Public Attachment As Boolean = False
    Public UseFile As Boolean = False
    Public UseProcessData As Boolean = False
    Public AttachmentPath As String = ""
    Public ProcessDataField As String = ""
    Public TempDirectory As String = ""
    Public FileName As String = ""
    Public FilePath As String = ""
    Public UseDestination As Boolean = False
    Public UseEmail As Boolean = False
    ''' <summary>
    ''' This is the only flag that starts True; every other flag starts False and every string
    ''' starts empty.
    ''' </summary>
    Public UseDefaultMailServer As Boolean = True
    Public MailServer As String = ""
    Public GenCSharpCode As Boolean = False
    Public EscalationMail As Boolean = False
#End Region

End Class

Friend Class ClientEventSerializer
    Friend Function SerializeData(ByVal TheClass As ClientEventObject) As String

        Dim s_Write As StringWriter
        Dim Serial As XmlSerializer

        Try
            'Create an instance of the Serializer & a string stream.
            Serial = New XmlSerializer(GetType(ClientEventObject))
            s_Write = New StringWriter()

            'Serialize the Item
            Serial.Serialize(s_Write, TheClass)
            Return s_Write.ToString
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Function

    Friend Function DeSerializeData(ByRef TheClass As ClientEventObject, ByVal ClassData As String) As ClientEventObject
        Dim s_Read As StringReader
        Dim Serial As XmlSerializer
        Try
            ' "<ClientEvent>" is exactly 13 characters, so unlike the AD check this matches only
            ' when the text begins with the tag and has no leading whitespace.
            If Left(ClassData, 13).Trim = "<ClientEvent>" Then
                'Convert From ASP Object Data:
                TheClass.ConvertOldData(ClassData)
            Else
                'Deserialize XML File:
                'Create an instance of the Serializer & a string stream.
                Serial = New XmlSerializer(GetType(ClientEventObject))
                s_Read = New StringReader(ClassData)
                ' On a deserialize error this assignment never runs, so the caller keeps its
                ' earlier object.
                TheClass = CType(Serial.Deserialize(s_Read), ClientEventObject)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Function
End Class
