' Builds indented source text from plain lines and nested blocks. CCodeLines stores lines with a
' CRLF already attached, alongside CCodeBuilderObject blocks. CCodeBuilderBase.Code walks that
' list, adding tabs to each line and recursing into blocks with a tab depth passed by value.
' CCodeBuilderObject places its own lines between startCode and endCode. CCodeBuilder joins its
' top-level blocks into one string.
Imports System
Imports System.Text

Namespace CodeBuilder


#Region " CCodeLines "

''' <summary>
''' Holds an ordered mix of text lines and nested CCodeBuilderObject blocks. Text lines already
''' carry vbCrLf, so the renderer only adds indentation.
''' </summary>
Public Class CCodeLines
    Inherits CollectionBase

    Public Sub Add(ByVal CodeLine As String)
        MyBase.List.Add(CodeLine + vbCrLf)
    End Sub

    ''' <summary>
    ''' Fills numbered placeholders before storing. For example, Add("Dim {0} As {1}", "x",
    ''' "Integer") stores "Dim x As Integer" plus CRLF.
    ''' </summary>
    Public Sub Add(ByVal CodeLine As String, ByVal ParamArray arg() As String)
        MyBase.List.Add(ReplaceArgArray(CodeLine, arg) + vbCrLf)
    End Sub

    Public Sub Add(ByVal CodeBuilderObject As CCodeBuilderObject)
        Me.List.Add(CodeBuilderObject)
    End Sub

    ''' <summary>
    ''' Stores a bare CRLF. Code still puts tabs in front of it, so the result is a line holding
    ''' only tabs.
    ''' </summary>
    Public Sub Append()
        MyBase.List.Add(vbCrLf)
    End Sub

    ''' <summary>
    ''' Does plain text replacement for each index, with no brace escaping and no format specifiers.
    ''' A placeholder whose index is past the last argument stays in the text.
    ''' </summary>
    Private Function ReplaceArgArray(ByVal value As String, ByVal ParamArray arg() As String) As String
        Dim retVal As String
        Dim indx As Integer

        retVal = value

        For indx = 0 To arg.GetUpperBound(0)
            retVal = retVal.Replace("{" & indx.ToString & "}", arg(indx))
        Next

        Return retVal
    End Function

End Class

#End Region

#Region " CCodeBuilderBase "

Public MustInherit Class CCodeBuilderBase

    Private mCodeLines As New CCodeLines

    Public ReadOnly Property CodeLines() As CCodeLines
        Get
            Return Me.mCodeLines
        End Get
    End Property

    ''' <summary>
    ''' TabCount is ByVal, so the changes below affect only this call. At TabCount 1, a non-snippet
    ''' block gets Code(2), which writes its start, body and end at one tab. A snippet block gets
    ''' Code(1), which writes all three at zero tabs.
    ''' </summary>
    Public Overridable ReadOnly Property Code(Optional ByVal TabCount As Integer = 1) As String
        Get
            Dim retVal As New System.Text.StringBuilder
            Dim b As Boolean
            Dim lineObj As Object
            Dim codeBuilderObject As CodeBuilder.CCodeBuilderObject

            For Each lineObj In Me.mCodeLines
                If TypeOf (lineObj) Is String Then
                    retVal.Append(vbTab, TabCount)
                    retVal.Append(lineObj.ToString)
                ElseIf TypeOf (lineObj) Is CCodeBuilderObject Then
                    codeBuilderObject = DirectCast(lineObj, CCodeBuilderObject)
                    ' The type check ignores case. A block made with the three-argument
                    ' constructor and no type has an empty type, so it is treated as non-snippet.
                    b = codeBuilderObject.type.ToLower = "codesnippet"
                    If Not b Then
                        TabCount += 1
                    End If
                    ' A CRLF follows these tabs at once, so they form a whitespace-only line in
                    ' front of the block.
                    retVal.Append(vbTab, TabCount)
                    retVal.Append(vbCrLf & codeBuilderObject.Code(TabCount) & vbCrLf)
                    If Not b Then
                        TabCount -= 1
                    End If
                End If
            Next

            Return retVal.ToString
        End Get
    End Property

End Class
#End Region

#Region " CCodeBuilderObject "

Public Class CCodeBuilderObject
    Inherits CCodeBuilderBase

    ''' <summary>
    ''' Only the parameterless constructor leaves this as "codesnippet". The other constructor
    ''' defaults to an empty string, which Code treats as a non-snippet block.
    ''' </summary>
    Public type As String = "codesnippet"
    Public startCode As String = ""
    Public endCode As String = ""

    Sub New()

    End Sub

    Sub New(ByVal startCode As String, ByVal endCode As String, Optional ByVal type As String = "")
        Me.startCode = startCode
        Me.endCode = endCode
        Me.type = type
    End Sub

    ''' <summary>
    ''' Writes startCode and endCode one level shallower than TabCount. A snippet's body goes one
    ''' more level shallower, and Math.Max clamps that body count at zero so the repeat count never
    ''' goes negative.
    ''' </summary>
    Public Overrides ReadOnly Property Code(Optional ByVal TabCount As Integer = 1) As String
        Get
            Dim tabcountold As Integer
            Dim retVal As New System.Text.StringBuilder

            'Tab Count
            tabcountold = TabCount
            TabCount -= 1

            'Start Code
            retVal.Append(vbTab, TabCount)
            retVal.Append(startCode + vbCrLf)
            'End Code

            'Append code
            If type.ToString.ToLower = "codesnippet" Then
                retVal.Append(MyBase.Code(Math.Max(TabCount - 1, 0)))
            Else
                retVal.Append(MyBase.Code(TabCount))
            End If
            'Append code

            'Tab Count
            retVal.Append(vbTab, TabCount)

            ' A snippet with a blank endCode writes no end line, but the tabs appended just before
            ' are still emitted. Other block types always write endCode plus CRLF, even when
            ' endCode is empty.
            If type.ToString.ToLower = "codesnippet" Then
                If endCode.Trim.Length > 0 Then
                    retVal.Append(endCode + vbCrLf)
                End If
            Else
                retVal.Append(endCode + vbCrLf)
            End If

            Return retVal.ToString
        End Get
    End Property
End Class
#End Region

#Region "CCodeBuilderObjects"
''' <summary>
''' Typed list of blocks that CCodeBuilder renders as its top level.
''' </summary>
Public Class CCodeBuilderObjects
    Inherits CollectionBase

    Public Sub Add(ByVal CodeBuilderObject As CCodeBuilderObject)
        Me.List.Add(CodeBuilderObject)
    End Sub
End Class

#End Region

#Region " CCodeBuilder "

Public Class CCodeBuilder
    Inherits CCodeBuilderBase

    Public CodeBuilderObjects As New CodeBuilder.CCodeBuilderObjects

    Public Overrides ReadOnly Property Code(Optional ByVal TabCount As Integer = 1) As String
        Get
            Dim retVal As New System.Text.StringBuilder
            Dim codeBuilderObject As CodeBuilder.CCodeBuilderObject

            For Each codeBuilderObject In Me.CodeBuilderObjects
                retVal.Append(codeBuilderObject.Code(TabCount) & vbCrLf)
            Next

            Return retVal.ToString
        End Get
    End Property
End Class

#End Region

End Namespace
