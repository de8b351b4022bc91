#Region " Imports "

Option Strict On
Option Explicit On

Imports System
Imports System.Net
Imports System.Text
Imports System.IO

#End Region

Public Class GeneralFunctions

	'messy function that will do a http post to a website, get the reply and return it
	Public Function HTTPPost(ByVal url As String, ByVal data As String) As String
		Dim response As WebResponse
		Dim returnValue As String = ""

		Try
			Dim buf() As Char
			Dim Request As WebRequest = WebRequest.Create(url)
			Request.Method = "POST"
			' Comparing with Nothing treats an empty string as Nothing, so "" is sent as an empty
			' body with ContentLength 0.
			If data <> Nothing Then
				' Encode a string and send it to the requester.
				Dim Bytes As Byte() = System.Text.Encoding.ASCII.GetBytes(data)

				' If you are using HTTP protocol for example,
				' POST method data is sent to server as usual,
				' differently from GET method. This data need to
				' be in the same way defined into HTML form live

				Request.ContentLength = CLng(Bytes.Length)

				Dim requestStream As Stream = Request.GetRequestStream
				requestStream.Write(Bytes, 0, Bytes.Length)
				requestStream.Close()
			Else
				Request.ContentLength = 0
			End If
			response = Request.GetResponse()
			Dim stream As Stream = response.GetResponseStream()
			Dim reader As StreamReader = New StreamReader(stream)
			ReDim buf(256)
			' The reply is read in chunks of up to 256 characters until Read returns 0.
			Dim count As Integer = reader.Read(buf, 0, 256)
			While (count > 0)
				Dim tempString As New String(buf, 0, count)
				returnValue += tempString
				count = reader.Read(buf, 0, 256)
			End While
		Catch ex As Exception
			Throw ex
		Finally
			' response is still Nothing when GetResponse fails, so it is only closed if it was
			' obtained.
			If Not response Is Nothing Then response.Close()
		End Try
		Return returnValue
	End Function

End Class
