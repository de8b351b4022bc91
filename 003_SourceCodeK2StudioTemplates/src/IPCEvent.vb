' Runs the IPC event wizard inside the studio and stores its result on the event. Execute loads
' any saved settings from the code item's property template and the links from the event's own
' template, builds a four-page wizard controller, and starts it. The controller's event handlers
' below set bAction on Finish or Cancel and fill each page before it is shown. After the wizard,
' Execute reads bAction to decide whether to save the XML and the generated code or to remove a
' new, cancelled event.
Imports System.Xml.Serialization
Imports System.IO
Imports SourceCode.K2PTI
Imports SourceCode.K2Utilities

Public Class IPCEvent
	Implements ITEvent

	''' <summary>
	''' WithEvents ties this controller to the Handles routines below; assigning a new instance in
	''' Execute re-attaches them.
	''' </summary>
	Private WithEvents oControl As New SourceCode.K2Utilities.TemplateController.Controller

    Private myForm As New frmIPC
	''' <summary>
	''' Set by the Finish and Cancel handlers and read by Execute after Start.
	''' </summary>
	Friend bAction As Boolean
	Friend bFirstRun As Boolean

	''' <summary>
	''' Same controller as oControl, used by ClickNext to reach the pages.
	''' </summary>
	Friend goControl As TemplateController.Controller

	Public Function GetIcon() As System.Drawing.Icon Implements ITEvent.GetIcon
		' Loads "ipc.ico" as a resource embedded alongside this type.
		Return New System.Drawing.Icon(Me.GetType(), "ipc.ico")
	End Function

	''' <summary>
	''' Blank settings in the code item's property template mark a new event. The settings are kept
	''' there and the data links in the event's own property template. Cancel removes a new event and
	''' leaves an existing one as it was.
	''' </summary>
	Public Function Execute(ByVal K2Obj As K2Studio.Event) As Boolean Implements ITEvent.Execute
		' Fresh data starts at Version 1, so it is never put through the Version 0 upgrade in
		' DeSerialzeIpcData.
		Dim data As New cIpcData With {.Version = 1}
		Dim links As New cIpcDataLinks
		Dim oCode As New IPCCode

		Try
			' A new controller and form on each run keep no state over from an earlier run.
			oControl = New SourceCode.K2Utilities.TemplateController.Controller
			myForm = New frmIPC
			goControl = oControl
			bAction = False
			bFirstRun = K2Obj.CodeItem.PropertyTemplate.Data.Trim.Length = 0

			If bFirstRun Then
				K2Obj.Template = New SetTemplate().SetTemplate(K2Obj.Application, GetType(IPCEvent).FullName, SetTemplate.TypeEnum.EEvent)
			Else
				' Passed ByRef, so data is replaced by the deserialized instance.
				DeSerialzeIpcData(data, K2Obj.CodeItem.PropertyTemplate.Data)
				If K2Obj.PropertyTemplate.Data.Trim.Length > 0 Then DeSerialzeIpcDataLinks(links, K2Obj.PropertyTemplate.Data)
			End If
			' Set after deserialization because K2Event is not serialized and its setter also
			' feeds ProcessDesignTime; setting it earlier would be lost when data is replaced.
			data.K2Event = K2Obj

			oControl.ContainerForm = myForm
			oControl.BackButton = myForm.cmdBack
			oControl.NextButton = myForm.cmdNext
			oControl.CancelButton = myForm.cmdCancel
			' Pages are placed just below the form's header picture.
			oControl.TemplateItemTop = myForm.picHeader.Height + 1
			oControl.TemplateItemLeft = 0
			oControl.Title = "K2.net IPC Wizard"
			' Page order matters: ClickNext fills the page at Index + 1 by its type, and pages two
			' to four share data and links.
			oControl.TemplateItems.Add(New ucIPC1)
			oControl.TemplateItems.Add(New ucIPC2(data))
			oControl.TemplateItems.Add(New ucIPCAuth(data))
			oControl.TemplateItems.Add(New ucIPC3(data, links))
			oControl.Start()

			If bAction Then
				' Settings and links are saved to separate templates, mirroring where Execute
				' loads them from.
				K2Obj.CodeItem.PropertyTemplate.Data = SerialzeIpcData(data)
				K2Obj.PropertyTemplate.Data = SerialzeIpcDataLinks(links)
				If K2Obj.Project.Language = K2Studio.EnumLanguage.CSharp Then
					K2Obj.CodeItem.Code = oCode.GetScriptCSharp(data, links)
				Else
					K2Obj.CodeItem.Code = oCode.GetScriptVB(data, links)
				End If
			ElseIf bFirstRun Then
				'User cancelled, delete the event
				K2Obj.Activity.Events.Remove(K2Obj.Name)
			End If
		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Exclamation, "K2.net Studio")
		End Try
		Return bAction
	End Function

	''' <summary>
	''' Empty validation messages are not shown.
	''' </summary>
	Private Sub oControl_ValidationFailed(ByVal Index As Integer, ByVal ErrorMessage As String) Handles oControl.ValidationFailed
		If ErrorMessage.Trim <> "" Then
            MsgBox(ErrorMessage, MsgBoxStyle.Information, "K2.net Studio")
		End If
	End Sub

	Private Sub oControl_ClickFinish() Handles oControl.ClickFinish
		bAction = True
	End Sub

	''' <summary>
	''' Index + 1 is the page about to be shown, and PopulateUserControl is called late-bound
	''' through Object. When there is no next page, the index is out of range and the outer Try ends
	''' the handler quietly.
	''' </summary>
	Private Sub oControl_ClickNext(ByVal Index As Integer) Handles oControl.ClickNext
        Try
            If TypeOf goControl.TemplateItems(Index + 1) Is ucIPC2 Then
                Try
                    CType(goControl.TemplateItems(Index + 1), Object).PopulateUserControl()
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

            End If
            If TypeOf goControl.TemplateItems(Index + 1) Is ucIPCAuth Then
                Try
                    CType(goControl.TemplateItems(Index + 1), Object).PopulateUserControl()
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

            End If
            If TypeOf goControl.TemplateItems(Index + 1) Is ucIPC3 Then
                Try
                    CType(goControl.TemplateItems(Index + 1), Object).PopulateUserControl()
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

            End If
        Catch ex As Exception
        End Try

	End Sub

	Private Sub oControl_ClickCancel(ByRef Cancel As Boolean) Handles oControl.ClickCancel
		Dim oResult As MsgBoxResult = MsgBox("Are you sure you want to cancel?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "K2.net Studio")
		' Yes lets the cancel go ahead and clears bAction; No sets Cancel to True to keep the
		' wizard open.
		If oResult = MsgBoxResult.Yes Then
			Cancel = False
			bAction = False
		Else
			Cancel = True
			bAction = True
		End If

	End Sub

	''' <summary>
	''' Returns Nothing if serialization throws, after showing the error.
	''' </summary>
	Private Function SerialzeIpcData(ByVal TheClass As cIpcData) As String
		Dim oStream As StringWriter
		Dim oXmlSerializer As XmlSerializer

		Try
			oXmlSerializer = New XmlSerializer(GetType(cIpcData))
			oStream = New StringWriter
			oXmlSerializer.Serialize(oStream, TheClass)
			Return oStream.ToString

		Catch ex As Exception
			MsgBox(ex.ToString)
		End Try
	End Function

	Private Sub DeSerialzeIpcData(ByRef TheClass As cIpcData, ByVal ClassData As String)
		Dim oStream As StringReader
		Dim oXmlSerializer As XmlSerializer

		Try
			oXmlSerializer = New XmlSerializer(GetType(cIpcData))
			oStream = New StringReader(ClassData)
			' An XML document without a Version element leaves Version at its default of 0.
			TheClass = CType(oXmlSerializer.Deserialize(oStream), cIpcData)

            'This code makes the forms backward compatible
			If TheClass.Version = 0 Then
                ' For Version 0 data, AuthType is derived from AuthIntegrated (True gives
                ' Intergrated, otherwise ClearText), and the data is marked Version 1.
                TheClass.Version = 1
                If TheClass.AuthIntegrated = True Then
                    TheClass.AuthType = cIpcData.IPCAuthType.Intergrated
                Else
                    TheClass.AuthType = cIpcData.IPCAuthType.ClearText
                End If
            End If

		Catch ex As Exception
			MsgBox(ex.ToString)
		End Try
	End Sub

	Private Function SerialzeIpcDataLinks(ByVal TheClass As cIpcDataLinks) As String
		Dim oStream As StringWriter
		Dim oXmlSerializer As XmlSerializer

		Try
			oXmlSerializer = New XmlSerializer(GetType(cIpcDataLinks))
			oStream = New StringWriter
			oXmlSerializer.Serialize(oStream, TheClass)
			Return oStream.ToString

		Catch ex As Exception
			MsgBox(ex.ToString)
		End Try
	End Function

	''' <summary>
	''' Passed ByRef so the caller's collection is replaced; on failure the caller keeps its empty
	''' one.
	''' </summary>
	Private Sub DeSerialzeIpcDataLinks(ByRef TheClass As cIpcDataLinks, ByVal ClassData As String)
		Dim oStream As StringReader
		Dim oXmlSerializer As XmlSerializer

		Try
			oXmlSerializer = New XmlSerializer(GetType(cIpcDataLinks))
			oStream = New StringReader(ClassData)
			TheClass = CType(oXmlSerializer.Deserialize(oStream), cIpcDataLinks)

		Catch ex As Exception
			MsgBox(ex.ToString)
		End Try
	End Sub

End Class
