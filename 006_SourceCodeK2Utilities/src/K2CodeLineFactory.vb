''' <summary>
''' Splits a string into an ordered list of plain-text runs and tokens that open with "[{" and close
''' with "}]". The write-only K2String property stores the string, and the parameterless
''' FieldCodeLines splits it. The parameterized FieldCodeLines first overwrites that stored string,
''' so later parameterless reads return its split.
''' </summary>
Public Class K2CodeLineFactory

    Private m_K2String As String

    WriteOnly Property K2String() As String
        Set(ByVal Value As String)
            m_K2String = Value
        End Set
    End Property

    ReadOnly Property FieldCodeLines() As ArrayList
        Get
            Return SplitVarValue(m_K2String)
        End Get
    End Property

    ReadOnly Property FieldCodeLines(ByVal K2String As String) As ArrayList
        Get
            m_K2String = K2String
            Return SplitVarValue(m_K2String)
        End Get
    End Property

    ''' <summary>
    ''' Example "a[{x}]b": "a" is cut off first, then "[{x}]" up to its "}]", and finally "b" as the
    ''' remainder, giving three entries. An empty input yields a list holding one empty string.
    ''' </summary>
    Private Function SplitVarValue(ByVal VarValue As String) As ArrayList
        Dim iter As Boolean = False
        Dim iVal As Integer
        Dim NewArr As New ArrayList
        While Not (iter)
            If VarValue.Length < 0 Then iter = True
            Dim PosVal As Integer = VarValue.IndexOf("[{")
            If PosVal < 0 Then
                NewArr.Add(VarValue)
                iter = True
            End If
            If PosVal > 0 Then
                NewArr.Add(VarValue.Substring(0, PosVal))
                VarValue = VarValue.Substring(PosVal)
            End If
            ' A token always starts at index 0 here and runs through its closing "}]" inclusive,
            ' or to the end of the string when no closing "}]" follows.
            If PosVal = 0 Then
                iVal = VarValue.IndexOf("}]")
                If iVal < 0 Then iVal = VarValue.Length - 2
                NewArr.Add(VarValue.Substring(0, iVal + 2))
                VarValue = VarValue.Substring(iVal + 2)
            End If
            ' Once the input is fully consumed the loop stops, so a string ending in a token gets
            ' no trailing empty entry.
            If VarValue.Length <= 0 Then iter = True
        End While
        Return NewArr
    End Function

End Class
