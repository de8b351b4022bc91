' Generates the source of an IPC event's Main routine as text, either in VB or in C#, from the
' wizard's settings and its list of field links. Both generators follow the same order: server and
' port, connection string, process, synchronous flag, optional folio binding, and then one
' BindField call per link. The field helper supplies the code for values that go through it, and
' getFieldType turns each field display string into a bind type and a bare field name. Every line
' passes through CommonFunctions.WriteLine, which adds leading tabs and trailing carriage returns.
Imports System.Text

Public Class IPCCode

	Private cf As New CommonFunctions
	''' <summary>
	''' Double-quote character, used by getFieldType to find the field name inside a display string.
	''' </summary>
	Private Const Q As String = Chr(&H22)

	''' <summary>
	''' Values line up one to one with the IPCBindType members written into the generated code.
	''' </summary>
	Private Enum FieldType
        [ProcData] = 0
        [ProcXml] = 1
        [ActData] = 2
        [ActXml] = 3
	End Enum

	Private Structure DataType
		Public FieldName As String
		Public FieldType As FieldType
	End Structure


	Public Function GetScriptVB(ByVal IpcData As cIpcData, ByVal IpcDataLinks As cIpcDataLinks) As String
        Dim oFieldHelper As New SourceCode.K2Utilities.TemplateFunctions.FieldHelper(CType(IpcData.K2Event.Activity, K2Studio.IActivity).Process)
		Dim oIPCDataLink As cIpcDataLink
		Dim sFolio As String
		Dim ProcDataType As DataType
		Dim IPCDataType As DataType
		Dim FolioDataType As DataType
		Dim sDirection As String
		Dim oString As New StringBuilder

        oString.Append(cf.WriteLine("Public sub Main(ByRef K2 As IPCEventContext)", 0, 2))

        'Set Server Info
        oString.Append(cf.WriteLine("' Set The Server and Connection String", 1, 1))

        'Server is blank or local
        If IpcData.Server.Trim = "" Or IpcData.Server.ToLower = "local" Then
            ' A blank or "local" server (case-insensitive) is emitted in VB as an empty string,
            ' whereas the C# generator emits "local".
            oString.Append(cf.WriteLine("K2.Server = """"", 1, 1))
        Else
            ' Any other server value goes to the field helper with "K2.Server" as the target, and
            ' the helper's returned code is appended unchanged.
            oString.Append(oFieldHelper.GetCombinedFieldCodeVB(IpcData.Server, "K2.Server", 2))
        End If

        oString.Append(oFieldHelper.GetCombinedFieldCodeVB(IpcData.Port, "K2.Port", 2))
        ' The connection string is copied verbatim between quotes in the generated code.
        oString.Append(cf.WriteLine("K2.ConnectionString = """ & IpcData.ConnectionString & """", 1, 2))

		'Set Process Info
		oString.Append(cf.WriteLine("' Set The Process ", 1, 1))
        oString.Append(oFieldHelper.GetCombinedFieldCodeVB(IpcData.Process.Display, "K2.Process", 2))
        ' Concatenating a Boolean gives "True" or "False", which are already valid VB literals.
        oString.Append(cf.WriteLine("K2.Synchronous = " & IpcData.Synchronous, 1, 2))

		'Set Folio Mapping
		If IpcData.Folio.Trim <> "" AndAlso IpcData.Folio.ToUpper <> "NONE" Then
			FolioDataType = getFieldType(IpcData.Folio)

			Select Case FolioDataType.FieldType
                ' sFolio holds the bind-type text here and is reused for each link in the loop
                ' below.
                Case FieldType.ProcData : sFolio = "IPCBindType.ProcData"
                Case FieldType.ProcXml : sFolio = "IPCBindType.ProcXml"
                Case FieldType.ActData : sFolio = "IPCBindType.ActData"
                Case FieldType.ActXml : sFolio = "IPCBindType.ActXml"
			End Select
			oString.Append(cf.WriteLine("' Set The Folio Mapping", 1, 1))
			' Example: a folio display of Process.DataFields("Total") produces
			' K2.BindFolio(IPCBindType.ProcData, "Total").
			oString.Append(cf.WriteLine("K2.BindFolio(" & sFolio & ", """ & FolioDataType.FieldName & """)", 1, 2))
		End If

		'Set DataField Mappings
		oString.Append(cf.WriteLine("' Set The DataField Mappings", 1, 1))
		' One BindField line is written per link, in collection order; an empty collection leaves
		' only the header comment.
		For Each oIPCDataLink In IpcDataLinks
			ProcDataType = getFieldType(oIPCDataLink.ProcessData)
			IPCDataType = getFieldType(oIPCDataLink.IPCData)

			' The bind type comes only from the process-side display; the IPC side contributes
			' just its field name.
			Select Case ProcDataType.FieldType
                Case FieldType.ProcData : sFolio = "IPCBindType.ProcData"
                Case FieldType.ProcXml : sFolio = "IPCBindType.ProcXml"
                Case FieldType.ActData : sFolio = "IPCBindType.ActData"
                Case FieldType.ActXml : sFolio = "IPCBindType.ActXml"
			End Select

            Select Case oIPCDataLink.Direction
                Case cIpcDataLink.DataDirection.In : sDirection = "IPCBindDirection.In"
                Case cIpcDataLink.DataDirection.InOut : sDirection = "IPCBindDirection.InOut"
                Case cIpcDataLink.DataDirection.Out : sDirection = "IPCBindDirection.Out"
            End Select
            ' Example: a link from Activity.XmlFields("Doc") to an IPC field "Doc2" with direction
            ' Out gives K2.BindField(IPCBindType.ActXml, "Doc", "Doc2", IPCBindDirection.Out).
            oString.Append(cf.WriteLine("K2.BindField(" & sFolio & ", """ & ProcDataType.FieldName & """, """ & IPCDataType.FieldName & """, " & sDirection & ")", 1, 1))
		Next

		oString.Append(cf.WriteLine("", 0, 1))
        oString.Append(cf.WriteLine("End Sub", 0, 1))

		Return oString.ToString
	End Function

	Public Function GetScriptCSharp(ByVal IpcData As cIpcData, ByVal IpcDataLinks As cIpcDataLinks) As String
		Dim oIPCDataLink As cIpcDataLink
        Dim sFolio, sDirection As String
		Dim ProcDataType As DataType
		Dim IPCDataType As DataType
		Dim FolioDataType As DataType
		Dim oString As New StringBuilder

		'Set Server Info
        Dim oFieldHelper As New SourceCode.K2Utilities.TemplateFunctions.FieldHelper(CType(IpcData.K2Event.Activity, K2Studio.IActivity).Process)

        ' Mirrors GetScriptVB, with C# syntax and statement terminators.
        oString.Append(cf.WriteLine("public void Main(ref IPCEventContext K2) {", 0, 2))

		oString.Append(cf.WriteLine("// Set The Server and Connection String", 1, 1))

        If IpcData.Server.Trim = "" Or IpcData.Server.ToLower = "local" Then
            oString.Append(cf.WriteLine("K2.Server = ""local"";", 1, 1))
        Else
            oString.Append(oFieldHelper.GetCombinedFieldCodeCSharp(IpcData.Server, "K2.Server", 2))
        End If

        ' The port is routed through an object variable and int.Parse of its text, so whatever the
        ' helper assigns ends up as an integer in K2.Port.
        oString.Append(cf.WriteLine("object iPort;", 1, 1))
        oString.Append(oFieldHelper.GetCombinedFieldCodeCSharp(IpcData.Port, "iPort", 2))
        oString.Append(cf.WriteLine("K2.Port = int.Parse(iPort.ToString());", 1, 1))
        oString.Append(cf.WriteLine("K2.ConnectionString = """ & IpcData.ConnectionString & """; ", 1, 2))

		'Set Process Info
		oString.Append(cf.WriteLine("// Set The Process ", 1, 1))
        oString.Append(oFieldHelper.GetCombinedFieldCodeCSharp(IpcData.Process.Display, "K2.Process", 2))
        ' Lowercased because VB's "True"/"False" are not valid C# literals.
        oString.Append(cf.WriteLine("K2.Synchronous = " & IpcData.Synchronous.ToString.ToLower & ";", 1, 2))

		'Set Folio Mapping
		If IpcData.Folio.Trim <> "" AndAlso IpcData.Folio.ToUpper <> "NONE" Then
			FolioDataType = getFieldType(IpcData.Folio)

			Select Case FolioDataType.FieldType
                Case FieldType.ProcData : sFolio = "IPCBindType.ProcData"
                Case FieldType.ProcXml : sFolio = "IPCBindType.ProcXml"
                Case FieldType.ActData : sFolio = "IPCBindType.ActData"
                Case FieldType.ActXml : sFolio = "IPCBindType.ActXml"
			End Select
			oString.Append(cf.WriteLine("// Set The Folio Mapping", 1, 1))
            oString.Append(cf.WriteLine("K2.BindFolio(" & sFolio & ", """ & FolioDataType.FieldName & """);", 1, 2))
		End If

		'Set DataField Mappings
		oString.Append(cf.WriteLine("// Set The DataField Mappings", 1, 1))
		For Each oIPCDataLink In IpcDataLinks
			ProcDataType = getFieldType(oIPCDataLink.ProcessData)
			IPCDataType = getFieldType(oIPCDataLink.IPCData)

			Select Case ProcDataType.FieldType
                Case FieldType.ProcData : sFolio = "IPCBindType.ProcData"
                Case FieldType.ProcXml : sFolio = "IPCBindType.ProcXml"
                Case FieldType.ActData : sFolio = "IPCBindType.ActData"
                Case FieldType.ActXml : sFolio = "IPCBindType.ActXml"
			End Select

            Select Case oIPCDataLink.Direction
                Case cIpcDataLink.DataDirection.In : sDirection = "IPCBindDirection.In"
                Case cIpcDataLink.DataDirection.InOut : sDirection = "IPCBindDirection.InOut"
                Case cIpcDataLink.DataDirection.Out : sDirection = "IPCBindDirection.Out"
            End Select
            oString.Append(cf.WriteLine("K2.BindField(" & sFolio & ", """ & ProcDataType.FieldName & """, """ & IPCDataType.FieldName & """, " & sDirection & ");", 1, 1))
		Next

		oString.Append(cf.WriteLine("", 0, 1))
        oString.Append(cf.WriteLine("}", 0, 1))

		Return oString.ToString
	End Function

	''' <summary>
	''' Splits a display string into a bind type and the name between its first and last double
	''' quotes.
	''' </summary>
	Private Function getFieldType(ByVal FieldDisplay As String) As DataType
		Dim sFieldName As String
		Dim oDataType As DataType

		Try
			'Get Field Type
            If FieldDisplay.Substring(0, 17).ToLower = "process.xmlfields" Then
                ' If no prefix matches, FieldType keeps its default value 0, which is ProcData.
                oDataType.FieldType = FieldType.ProcXml
            ElseIf FieldDisplay.Substring(0, 18).ToLower = "process.datafields" Then
                oDataType.FieldType = FieldType.ProcData
            ElseIf FieldDisplay.Substring(0, 19).ToLower = "activity.datafields" Then
                oDataType.FieldType = FieldType.ActData
            ElseIf FieldDisplay.Substring(0, 18).ToLower = "activity.xmlfields" Then
                oDataType.FieldType = FieldType.ActXml
            End If

			'Get Field Name
            sFieldName = FieldDisplay.Substring(FieldDisplay.IndexOf(Q) + 1, FieldDisplay.LastIndexOf(Q) - FieldDisplay.IndexOf(Q) - 1)
			' Example: for Process.DataFields("Total"), the first quote is at 19 and the last at
			' 25, so Substring(20, 5) gives "Total"; with no quotes both indexes are -1 and
			' Substring throws.
			oDataType.FieldName = sFieldName

		Catch Ex As Exception
			' On failure the message is shown and the partly filled DataType is still returned.
			MsgBox(Ex.Message, MsgBoxStyle.Information, "K2.net Studio")
		End Try

		Return oDataType
	End Function


End Class
