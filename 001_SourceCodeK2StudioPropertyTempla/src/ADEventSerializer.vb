' Keeps directory host and sign-in settings as plain public fields, and turns an ADEventObject
' into XML text and back with XmlSerializer. DeSerializeData sends text that starts with the
' legacy <ADADAPTER> tag to the object's ConvertOldData. Any other text is deserialized and
' replaces the caller's reference. Failures in either direction are shown in a message box instead
' of being thrown.
Imports System.Xml.Serialization
Imports System.IO
Public Class ADCreditionals
#Region "Properties"

    Public ADHost As String
    Public UseImpersonate As Boolean
    Public UserName As String
    Public Domain As String
    Public PW As String
    Public ADPort As String

#End Region


    ''' <summary>
    ''' Strings start empty rather than Nothing, so XmlSerializer writes an element for each one
    ''' instead of leaving it out.
    ''' </summary>
    Sub New()
        ADHost = ""
        UseImpersonate = False
        UserName = ""
        Domain = ""
        PW = ""
        ADPort = ""
    End Sub
End Class

Friend Class ADEventSerializer
    Friend Function SerializeData(ByVal TheClass As ADEventObject) As String

        Dim s_Write As StringWriter
        Dim Serial As XmlSerializer

        Try
            'Create an instance of the Serializer & a string stream.
            Serial = New XmlSerializer(GetType(ADEventObject))
            s_Write = New StringWriter()

            'Serialize the Item
            Serial.Serialize(s_Write, TheClass)
            Return s_Write.ToString
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "K2.net Studio")
        End Try


    End Function

    ''' <summary>
    ''' Callers must read TheClass afterwards, since no Return is reached and the function itself
    ''' yields Nothing.
    ''' </summary>
    Friend Function DeSerializeData(ByRef TheClass As ADEventObject, ByVal Classdata As String) As ADEventObject
        Dim s_Read As StringReader
        Dim Serial As XmlSerializer
        Try
            ' The first 13 characters are trimmed, so "<ADADAPTER>" followed by a line break (11 +
            ' 2 characters) still matches.
            If Left(Classdata, 13).Trim = "<ADADAPTER>" Then
                'Convert From ASP Object Data:
                TheClass.ConvertOldData(Classdata)
            Else
                'Deserialize XML File:
                'Create an instance of the Serializer & a string stream.
                Serial = New XmlSerializer(GetType(ADEventObject))
                s_Read = New StringReader(Classdata)
                TheClass = CType(Serial.Deserialize(s_Read), ADEventObject)
                s_Read.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "K2.net Studio")
        End Try
    End Function

End Class
