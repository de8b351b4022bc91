' Models one field picked in a K2 data browser tree and turns its backslash-separated tree path
' into a bracketed K2 expression string. Reading K2String first classifies the path with
' DetermineK2Type if the type is still Unknown, and then calls FormatK2Data. FormatK2Data calls
' StripXPath, which rewrites xPath from its backslash tree form into a slash-separated path.
' Classification therefore has to run before stripping, because it depends on the backslash
' segments that stripping removes.
Imports System
Imports System.xml
Imports System.Data

''' <summary>
''' Summary description for DataBrowserField.
''' </summary>
''' 
Public Class DataBrowserField


    ''' <summary>
    ''' Keeps the process so callers can read it back through K2Process; the parameterless
    ''' constructor leaves it Nothing.
    ''' </summary>
    Sub New(K2Process As K2Studio.Process)
        mK2Process = K2Process
    End Sub

    Sub New()
    End Sub


    ' Enumerations
    Public Enum K2TypeEnum
        ''' <summary>
        ''' Unknown is 0, which is also the default of mK2Type, so a new field starts as Unknown and
        ''' is classified on its first K2String read.
        ''' </summary>
        Unknown = 0
        ProcessDataField = 1
        ProcessXMLField = 2
        ActivityDataField = 3
        ActivityXMLField = 4
        FolioField = 5
        StringTableField = 6
        ProcessXMLAttribute = 7
        ActivityXMLAttribute = 8
        K2ContextData = 9
        K2ClientEventURLString = 10
        Process = 11
        Activity = 12
        OriginatorName = 13
        OriginatorEmail = 14
    End Enum

    ' Public Constant Strings
    Public Const STRK2DATAVIEW As String = "K2.net Data Viewer"
    ''' <summary>
    ''' Segment names in the backslash tree path; StripXPath and DetermineK2Type compare each
    ''' trimmed segment against them.
    ''' </summary>
    Public Const STRK2DATAFIELD As String = "DataFields"
    Public Const STRK2XMLFIELD As String = "XmlFields"
    Public Const STRACTIVITY As String = "Activity"
    Public Const STRPROCESS As String = "Process"
    Public Const STRK2CONTEXTDATA As String = "K2ContextData"
    Public Const STRSTRINGTABLE As String = "StringTable"
    Public Const STRORIGINATOR As String = "Originator"

    'Public Variables
    Public BizTalkField As Boolean = False

    ' Private Members
    Private mDataType As String
    Private mXPath As String
    Private mName As String
    Private mK2Type As K2TypeEnum
    Private mHasChildren As Boolean
    ''' <summary>
    ''' Rewritten on every K2String read, so it holds the last formatted result.
    ''' </summary>
    Friend mK2String As String
    Private mTargetNameSpace As String = ""
    Private mDialogResult As Windows.Forms.DialogResult
    Private mK2Process As K2Studio.Process

    ' Public properties
    Public ReadOnly Property K2Process() As K2Studio.Process
        Get
            Return mK2Process
        End Get
    End Property

    Public Property DataType() As String
        Get
            Return (mDataType)
        End Get
        Set(ByVal Value As String)
            mDataType = Value
        End Set
    End Property
    Public Property xPath() As String
        Get
            Return (mXPath)
        End Get
        Set(ByVal Value As String)
            mXPath = Value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return (mName)
        End Get
        Set(ByVal Value As String)
            mName = Value
        End Set
    End Property
    Public Property K2Type() As K2TypeEnum
        Get
            Return (mK2Type)
        End Get
        Set(ByVal Value As K2TypeEnum)
            mK2Type = Value
        End Set
    End Property
    Public Property HasChildren() As Boolean
        Get
            Return (mHasChildren)
        End Get
        Set(ByVal Value As Boolean)
            mHasChildren = Value
        End Set
    End Property
    Public ReadOnly Property K2String() As String
        Get
            ' If the k2string has not yet been extracted, this must be a node extracted via XPath.
            ' Which means we need to determine the k2type as well as have the k2string formatted.

            If K2Type = K2TypeEnum.Unknown Then
                K2Type = DetermineK2Type(xPath)
            End If

            ' DetermineK2Type above needs the backslash path, so the type must be set before this
            ' call rewrites xPath. On later reads the type is already known, and stripping a path
            ' with no backslash returns it unchanged, so repeated reads give the same string.
            mK2String = FormatK2Data()

            Return (mK2String)
        End Get
    End Property
    Public ReadOnly Property DialogResult() As Windows.Forms.DialogResult
        Get
            Return mDialogResult
        End Get
    End Property
    Public Property TargetNameSpace() As String
        Get
            Return (mTargetNameSpace)
        End Get
        Set(ByVal Value As String)
            mTargetNameSpace = Value
        End Set
    End Property


    ' Public Functions

    Public Function FormatK2Data() As String

        Dim strReturnValue As String

        ' Permanently replaces xPath with its stripped form as a side effect of formatting.
        If Not BizTalkField Then
            xPath = StripXPath(xPath)
        End If

        ' Data fields and string table entries are addressed by Name, while XML fields and
        ' attributes are addressed by the stripped xPath.
        Select Case K2Type
            Case K2TypeEnum.Unknown
                strReturnValue = ""
            Case K2TypeEnum.ActivityDataField
                strReturnValue = "[{K2.ActivityInstanceDestination.DataFields(""" & Name & """).Value}]"
            Case K2TypeEnum.ActivityXMLField, K2TypeEnum.ActivityXMLAttribute
                strReturnValue = "[{K2.ActivityInstanceDestination.XmlFields(""" & xPath & """).Value}]"
            Case K2TypeEnum.ProcessDataField
                strReturnValue = "[{K2.ProcessInstance.DataFields(""" & Name & """).Value}]"
            Case K2TypeEnum.ProcessXMLField, K2TypeEnum.ProcessXMLAttribute
                strReturnValue = "[{K2.ProcessInstance.XmlFields(""" & xPath & """).Value}]"
            Case K2TypeEnum.FolioField
                strReturnValue = "[{K2.ProcessInstance.Folio}]"
            Case K2TypeEnum.StringTableField
                strReturnValue = "[{K2.StringTable(""" & Name & """)}]"
            Case K2TypeEnum.K2ClientEventURLString
                strReturnValue = "[" & Name & "]"
            Case K2TypeEnum.OriginatorName
                strReturnValue = "[{K2.ProcessInstance.Originator.Name}]"
            Case K2TypeEnum.OriginatorEmail
                strReturnValue = "[{K2.ProcessInstance.Originator.Email}]"
            ' Process, Activity and K2ContextData reach this branch, so strReturnValue is never
            ' assigned and the function returns Nothing.
            Case Else
        End Select

        Return (strReturnValue)

    End Function
    Public Function StripXPath(ByVal strXPath As String) As String
        ' Strips out all items in the xpath that do not have
        ' corresponding xpath entries in the actual xml coming from
        ' the user's browser selection.

        Dim strReturnValue As String = ""
        Dim strArray() As String
        Dim strTemp As String
        Dim intCounter As Integer

        ' A path with no backslash is treated as already stripped, which keeps a second call from
        ' changing it.
        If InStr(strXPath, "\") = 0 Then
            Return strXPath
        End If

        ' Example: "K2.net Data Viewer\Process\XmlFields\Order\@Id" drops its first three segments
        ' and keeps "Order/" and "@Id/", then the trailing slash is removed to give "Order/@Id".
        strArray = strXPath.Split("\")

        If strArray.GetUpperBound(0) > 0 Then
            For intCounter = 0 To strArray.GetUpperBound(0)
                ' Segments are compared after Trim, but the untrimmed segment is the one appended.
                ' Empty segments do not match any name, so they are kept.
                If Trim(strArray.GetValue(intCounter)) <> STRPROCESS And _
                    Trim(strArray.GetValue(intCounter)) <> STRACTIVITY And _
                    Trim(strArray.GetValue(intCounter)) <> STRK2DATAVIEW And _
                    Trim(strArray.GetValue(intCounter)) <> STRK2DATAFIELD And _
                    Trim(strArray.GetValue(intCounter)) <> STRK2XMLFIELD Then
                    ' Do not need to include these in the xPath
                    strReturnValue += strArray.GetValue(intCounter) & "/"
                End If
            Next intCounter
        End If

        If strReturnValue.Length > 0 Then
            ' Removes the single "/" added after the last kept segment; if every segment was
            ' filtered out, the result is an empty string.
            strTemp = Left(strReturnValue, Len(strReturnValue) - 1)
        Else
            strTemp = ""
        End If

        Return strTemp

    End Function
    ''' <summary>
    ''' Sets a flag for each known segment name found anywhere in the path, so the order of segments
    ''' does not matter, and then chooses a type from the flags.
    ''' </summary>
    Friend Function DetermineK2Type(ByVal strXPath As String) As K2TypeEnum
        Dim strReturnType As String
        Dim blnProcessFlag As Boolean
        Dim blnActivityFlag As Boolean
        Dim blnProcessXMLField As Boolean
        Dim blnActivityDataField As Boolean
        Dim blnK2ContextData As Boolean
        Dim strArray() As String
        Dim intCounter As Integer

        ' Get State First
        strReturnType = ""
        blnActivityFlag = False
        blnProcessFlag = False
        blnProcessXMLField = False
        blnActivityDataField = False
        blnK2ContextData = False

        strArray = strXPath.Split("\")

        ' A path with no backslash splits into one element, so no flags are set and the function
        ' ends without a Return, giving the enum default Unknown.
        If strArray.GetUpperBound(0) > 0 Then
            For intCounter = 0 To strArray.GetUpperBound(0)
                If Trim(strArray.GetValue(intCounter)) = STRACTIVITY Then
                    blnActivityFlag = True
                End If
                If Trim(strArray.GetValue(intCounter)) = STRPROCESS Then
                    blnProcessFlag = True
                End If
                If Trim(strArray.GetValue(intCounter)) = STRK2XMLFIELD Then
                    blnProcessXMLField = True
                End If
                If Trim(strArray.GetValue(intCounter)) = STRK2DATAFIELD Then
                    blnActivityDataField = True
                End If
                If Trim(strArray.GetValue(intCounter)) = STRK2CONTEXTDATA Then
                    blnK2ContextData = True
                End If
            Next intCounter

            ' Activity is tested before Process, and XmlFields before DataFields. For example, a
            ' path holding Activity, Process and XmlFields segments is classified as an activity
            ' XML field. If no branch matches, the result is Unknown.
            If blnActivityFlag And blnProcessXMLField Then
                ' This test reads the xPath property rather than strXPath; when called from
                ' K2String both hold the same unstripped value. Any "@" anywhere in the path makes
                ' it an attribute.
                If InStr(xPath, "@") > 0 Then
                    ' Activity XML Attribute
                    Return (K2TypeEnum.ActivityXMLAttribute)
                Else
                    ' Activity XML Field
                    Return (K2TypeEnum.ActivityXMLField)
                End If
            ElseIf blnActivityFlag And blnActivityDataField Then
                ' Activity Data Field
                Return (K2TypeEnum.ActivityDataField)
            ElseIf blnProcessFlag And blnProcessXMLField Then
                ' Example: "Process\XmlFields\Order\@Id" sets the Process and XmlFields flags and
                ' contains "@", so it becomes ProcessXMLAttribute.
                If InStr(xPath, "@") > 0 Then
                    ' Process XML Attribute
                    Return (K2TypeEnum.ProcessXMLAttribute)
                Else
                    ' Process XML Field
                    Return (K2TypeEnum.ProcessXMLField)
                End If
            ElseIf blnProcessFlag And blnActivityDataField Then
                ' Process Data Field
                Return (K2TypeEnum.ProcessDataField)
            ElseIf blnK2ContextData Then
                ' K2ContextData
                Return (K2TypeEnum.K2ContextData)
            End If

        End If

    End Function

End Class
