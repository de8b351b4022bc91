' Describes HTTP request settings: posted variables, post options, an authentication scheme and
' credentials reused from ADCreditionals. It also turns an HTTPEventObject into XML text and back
' with XmlSerializer. Unlike the other event serializers there is no legacy-format branch: the
' text is always deserialized, and the result both overwrites the caller's reference and is
' returned. Errors go to a message box, and both functions then return Nothing.
Imports System.Xml.Serialization
Imports System.IO

Public Class httpevent
#Region "Properties"

    Public Var As List(Of HttpVariable)
    Public Post As httppostdata
    Public AuthMethod As AuthenType
    Public Credinal As ADCreditionals
    Public PassBackParamsInResponse As Boolean = False
#End Region

    ''' <summary>
    ''' Every reference member is created here, so a fresh instance has no Nothing sub-objects, and
    ''' authentication defaults to Anonymous.
    ''' </summary>
    Sub New()
        Var = New List(Of HttpVariable)
        Post = New httppostdata
        AuthMethod = AuthenType.Anonymous
        Credinal = New ADCreditionals
    End Sub
End Class

Public Class httppostdata
    Public UseXML As Boolean = False
    Public XSLTFileName As String = ""

End Class

''' <summary>
''' XmlSerializer stores these members by name, so renaming one stops saved XML from loading.
''' </summary>
Public Enum AuthenType
    Anonymous
    Basic
    DigestAccess
    WindowsIntegrated
    WindowsNTLM
End Enum

Friend Class HTTPEventSerializer


    Friend Function SerializeData(ByVal TheClass As HTTPEventObject) As String

        Dim s_Write As StringWriter
        Dim Serial As XmlSerializer

        Try
            'Create an instance of the Serializer & a string stream.
            Serial = New XmlSerializer(GetType(HTTPEventObject))
            s_Write = New StringWriter()

            'Serialize the Item
            Serial.Serialize(s_Write, TheClass)
            Return s_Write.ToString
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "K2.net Studio")
        End Try


    End Function


    Friend Function DeSerializeData(ByRef TheClass As HTTPEventObject, ByVal Classdata As String) As HTTPEventObject
        Dim s_Read As StringReader
        Dim Serial As XmlSerializer
        Dim desobj As HTTPEventObject
        Try
            'Deserialize XML File:
            'Create an instance of the Serializer & a string stream.
            Serial = New XmlSerializer(GetType(HTTPEventObject))
            s_Read = New StringReader(Classdata)
            desobj = CType(Serial.Deserialize(s_Read), HTTPEventObject)
            s_Read.Close()
            TheClass = desobj
            Return desobj
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "K2.net Studio")
        End Try

    End Function
End Class
