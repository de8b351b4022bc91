' Holds one field reference from the designer: the text the user sees, the value it resolves to,
' and, for string-table entries, the path used to look that value up. Setting DisplayValue
' classifies the text through FieldHelper and may resolve it at once, so K2Process must be
' assigned before it. A non-null XPath set before it skips the string-table lookup, and the
' constructors and SetData follow that order. DesignValue recomputes the resolved value on each
' read from the field type, the path and the process.
Option Explicit On 

Imports System.Xml.Serialization
Imports SourceCode.K2Utilities.TemplateFunctions

''' <summary>
''' XmlSerializer writes only the public read/write properties XPath and DisplayValue; DataType and
''' K2Process are excluded, so a deserialized instance has no process until one is assigned.
''' </summary>
<Serializable()> Public Class DesignField
    Private lXPath As String
	Private lDisplayValue As String
    Private lDesignValue As String
    Private lFieldType As FieldHelper.K2FieldType
    <XmlIgnore()> Public DataType As FieldHelper.DataType
    <XmlIgnore()> Public K2Process As K2Studio.Process

    Public Sub New()
        lXPath = ""
        DisplayValue = ""
        lDesignValue = ""
    End Sub

    ''' <summary>
    ''' lXPath is set before DisplayValue, so a non-null path skips the setter's string-table
    ''' lookup. The field type is then overwritten with the browser's own, while DataType keeps what
    ''' the setter derived.
    ''' </summary>
    Public Sub New(ByVal DataBrowserData As DataBrowserField)
        K2Process = DataBrowserData.K2Process
		lXPath = DataBrowserData.xPath
		DisplayValue = DataBrowserData.mK2String
		lFieldType = CType(DataBrowserData.K2Type, FieldHelper.K2FieldType)
    End Sub

    ''' <summary>
    ''' DisplayValue runs while lXPath is still Nothing, so string-table text is resolved against
    ''' aK2Process here; lXPath is set to an empty string only afterwards.
    ''' </summary>
    Public Sub New(ByVal aDisplayValue As String, ByVal aK2Process As K2Studio.Process)
        K2Process = aK2Process
        DisplayValue = aDisplayValue
        lXPath = ""
    End Sub

    Public Sub New(ByVal aDisplayValue As String, ByVal aDataBrowserKey As String, ByVal aK2Process As K2Studio.Process)
        K2Process = aK2Process
        DisplayValue = aDisplayValue
        lXPath = aDataBrowserKey
    End Sub

    Public Sub SetData(ByVal DataBrowserData As DataBrowserField)
        K2Process = DataBrowserData.K2Process
        Dim lFieldHelper As New FieldHelper
		lFieldType = lFieldHelper.GetFieldType(DataBrowserData.mK2String).FieldType
		If lFieldType = FieldHelper.K2FieldType.StringTable And DataBrowserData.xPath IsNot Nothing Then
			lXPath = DataBrowserData.xPath
        ElseIf lFieldType = FieldHelper.K2FieldType.Other And DataBrowserData.xPath Is Nothing Then
			' Only the caller's object is changed here; lXPath keeps its value.
			DataBrowserData.xPath = ""
		End If

		DisplayValue = DataBrowserData.mK2String
	End Sub

	Public Property XPath() As String
		Get
			Return lXPath
		End Get
		Set(ByVal Value As String)
			lXPath = Value
		End Set
	End Property

	Public Property DisplayValue() As String
		Get
			Return lDisplayValue
		End Get
		Set(ByVal Value As String)
			lDisplayValue = Value
            Dim lFieldHelper As New FieldHelper
            DataType = lFieldHelper.GetFieldType(Value)
            lFieldType = DataType.FieldType

            If lFieldType = FieldHelper.K2FieldType.Other Then
                If lDisplayValue.EndsWith("/") And lDisplayValue.IndexOf("://") > -1 Then lDisplayValue = lDisplayValue.Substring(0, lDisplayValue.Length - 1)
                lDesignValue = lDisplayValue
            ElseIf lFieldType = FieldHelper.K2FieldType.StringTable AndAlso lXPath Is Nothing Then
                Try
                    GeneralMod.ResolveStringTableValue(K2Process, lDisplayValue, lXPath, lDesignValue, lXPath)
                Catch ex As Exception
                    Throw ex
                End Try
            End If
        End Set
    End Property

    Public ReadOnly Property DesignValue() As String
        Get
            Try
				Select Case lFieldType
                    Case FieldHelper.K2FieldType.StringTable
                        'The lXPath already has a value so there's no reason to resolve it again.
                        Dim LookupArray() As String = lXPath.Split("/")
                        ' A path such as "/Tables/Key" splits into "", "Tables", "Key", so items 1
                        ' and 2 are the table and key; shorter paths fall back to resolving from
                        ' the display text.
                        If LookupArray.Length > 2 Then
                            lDesignValue = GeneralMod.GetStringTableValue(K2Process, LookupArray(1), LookupArray(2))
                        Else
                            Try
                                GeneralMod.ResolveStringTableValue(K2Process, lDisplayValue, lXPath, lDesignValue, lXPath)
                            Catch ex As Exception
                                Throw ex
                            End Try
                        End If
                    Case FieldHelper.K2FieldType.Other
                        lDesignValue = lDisplayValue
                    Case FieldHelper.K2FieldType.ProcData
                        ' Read from the process each time, so it follows later changes to that
                        ' data field.
                        lDesignValue = K2Process.DataFields.Item(DataType.FieldName).Value
                    Case Else
                        lDesignValue = ""
                End Select
            Catch ex As Exception
                Throw ex
            End Try
			Return lDesignValue
		End Get
	End Property
End Class
