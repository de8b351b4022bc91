' Designer-side handlers for three kinds of process events and four kinds of escalations, each
' implementing ITEvent or ITEscalation with an Execute that configures the passed object and a
' GetIcon that loads an embedded icon. Execute tells a first configuration from a later one by
' checking whether some stored text on the object is blank: the property template data for the
' mail and client events, the generated code for the server event, and the action code for every
' escalation. On a first pass the object's template and property templates are assigned through
' SetTemplate before any dialog opens. The dialog-driven handlers copy the form's XML and
' generated code back only when the user presses OK. Every caught exception is reported in a
' message box and is not rethrown.
Imports SourceCode.K2PTI
Imports SourceCode.K2Utilities
Imports SourceCode.K2StudioPropertyTemplates
Imports System.Windows.Forms
Imports K2Studio
Imports System.Drawing

''' <summary>
''' Mail-sending server event configured through the ServerMailParent dialog, whose oServerMail
''' object holds the settings as XML and produces the event code.
''' </summary>
Public Class ServerMailEvent
		Implements SourceCode.K2PTI.ITEvent

		''' <summary>
		''' Returns False only when the user declines to overwrite existing code; every other path,
		''' including a cancelled first pass and a caught exception, ends at the final Return True.
		''' </summary>
		Public Function Execute(ByVal K2Obj As K2Studio.Event) As Boolean Implements SourceCode.K2PTI.ITEvent.Execute

				Dim oForm As New SourceCode.K2StudioPropertyTemplates.ServerMailParent(K2Obj)
				Dim bIsPropertyTemplateEmpty As Boolean = False
				Dim bIsCodeEmpty As Boolean = False
				Dim SetTemplate As New SourceCode.K2Utilities.SetTemplate

				' Whitespace-only data counts as blank because Trim runs before the length test:
				' data of "   " trims to length 0 and takes the first-pass branch.
				If K2Obj.CodeItem.PropertyTemplate.Data.Trim.Length = 0 Then
						bIsPropertyTemplateEmpty = True
				End If

				If bIsPropertyTemplateEmpty Then
						Try
								' The type, template and property template are assigned before the
								' form receives the event, so the dialog sees it already set up as
								' a server event.
								K2Obj.Type = K2Studio.EnumEvent.Server
								K2Obj.Template = SetTemplate.SetTemplate(K2Obj.Application, GetType(ServerMailEvent).FullName, SetTemplate.TypeEnum.Event)
								K2Obj.CodeItem.PropertyTemplate = SetTemplate.SetPropertyTemplate(K2Obj.Application, GetType(SourceCode.K2StudioPropertyTemplates.ServerMailEvent).FullName, SetTemplate.TypeEnum.EventEmpty)
										oForm.oK2Event = K2Obj
										' On OK the settings XML becomes the property template
										' data, which is what the next call tests to skip this
										' branch; on cancel the new event is removed from its
										' activity by name.
										If oForm.ShowDialog = Windows.Forms.DialogResult.OK Then
												K2Obj.CodeItem.PropertyTemplate.Data = oForm.oServerMail.XML
												K2Obj.CodeItem.Code = oForm.oServerMail.GenerateCode(K2Obj.Project)
										Else
												'User cancelled, delete the event
												K2Obj.Activity.Events.Remove(K2Obj.Name)
										End If
						Catch ex As Exception
								MsgBox(ex.Message, MsgBoxStyle.Exclamation, "K2.net Studio")
						End Try
				Else
						Try
								' Loading the saved XML restores the form's settings, including
								' UseCode, which decides whether the overwrite prompt appears.
								oForm.oServerMail.XML = K2Obj.CodeItem.PropertyTemplate.Data
								If oForm.oServerMail.UseCode = True Then
										'There is some existing code so ask the developer if it's ok to overwrite the existing code
										If MsgBox("All the previously generated code will be erased, do you want to continue ?", MsgBoxStyle.OkCancel, "K2.net Studio") <> MsgBoxResult.Ok Then
												Return False
										End If
								End If
								' Here the code is regenerated before the XML is stored; a
								' cancelled dialog leaves both unchanged.
								If oForm.ShowDialog = Windows.Forms.DialogResult.OK Then
										K2Obj.CodeItem.Code = oForm.oServerMail.GenerateCode(K2Obj.Project)
										K2Obj.CodeItem.PropertyTemplate.Data = oForm.oServerMail.XML
								End If
						Catch ex As Exception
								MsgBox(ex.Message, MsgBoxStyle.Exclamation, "K2.net Studio")
						End Try
				End If
				Return True
		End Function

		''' <summary>
		''' Icon(Type, String) reads the icon from a resource embedded in the assembly of the given
		''' type, scoped by that type's namespace, so the .ico file must be embedded under that
		''' name.
		''' </summary>
		Public Function GetIcon() As Icon Implements SourceCode.K2PTI.ITEvent.GetIcon
			Return New Icon(Me.GetType(), "email_open.ico")
		End Function
End Class

''' <summary>
''' Server event with hand-written code: on first use it sets the templates and seeds a Main stub in
''' the project's language, without showing a dialog.
''' </summary>
Public Class ServerEvent
	Implements SourceCode.K2PTI.ITEvent

	''' <summary>
	''' Existing code is never touched: when CodeItem.Code is not blank the If is skipped and the
	''' function ends without a Return, so Visual Basic returns the default False. Inside the
	''' branch, True means the stub was written and False means an exception was reported.
	''' </summary>
	Public Function Execute(ByVal K2Obj As K2Studio.Event) As Boolean Implements SourceCode.K2PTI.ITEvent.Execute

		Dim strCode As New System.Text.StringBuilder
			Dim oSetTemplate As New SourceCode.K2Utilities.SetTemplate

		If K2Obj.CodeItem.Code.Trim.Length <= 0 Then
            If K2Obj.Project.Language = K2Studio.EnumLanguage.CSharp Then
            Else
            End If
            Try
                K2Obj.Type = K2Studio.EnumEvent.Server
                K2Obj.Template = oSetTemplate.SetTemplate(K2Obj.Application, GetType(ServerEvent).FullName, SetTemplate.TypeEnum.Event)
                K2Obj.CodeItem.PropertyTemplate = oSetTemplate.SetPropertyTemplate(K2Obj.Application, GetType(SourceCode.K2StudioPropertyTemplates.ServerEvent).FullName, SetTemplate.TypeEnum.EventEmpty)

                ' For C# the stub is "public void Main(ServerEventContext K2)", "{", a tab then
                ' "K2.Synchronous = true;", and "}", each ended by Chr(13) & Chr(10), a CRLF pair;
                ' any other language gets the Visual Basic Sub form of the same body.
                If K2Obj.Project.Language = K2Studio.EnumLanguage.CSharp Then
                    strCode.Append("public void Main(ServerEventContext K2)" & Chr(13) & Chr(10))
										strCode.Append("{" & Chr(13) & Chr(10))
										' Chr(Keys.Tab) is the tab character and Append(Char, 1)
										' adds exactly one copy with no line break, so the next
										' Append continues the same line.
										strCode.Append(Chr(Keys.Tab), 1)
                    strCode.Append("K2.Synchronous = true;" & Chr(13) & Chr(10))
                    strCode.Append("}" & Chr(13) & Chr(10))
                Else
                    strCode.Append("Sub Main(Byval K2 as ServerEventContext)" & Chr(13) & Chr(10))
										strCode.Append(Chr(Keys.Tab), 1)
                    strCode.Append("K2.Synchronous = True" & Chr(13) & Chr(10))
                    strCode.Append("End Sub" & Chr(13) & Chr(10))
                End If

                ' The code is assigned only after both template calls succeed; an exception from
                ' them leaves CodeItem.Code blank, so the next Execute takes this branch again.
                K2Obj.CodeItem.Code = strCode.ToString
                Return True
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "K2.net Studio")
                Return False
            End Try

        End If
    End Function

	Public Function GetIcon() As Icon Implements SourceCode.K2PTI.ITEvent.GetIcon
		Return New Icon(Me.GetType(), "server_event2.ico")
	End Function
End Class

''' <summary>
''' Client event set up without a dialog: first use only assigns the Client type, the template and
''' the property template.
''' </summary>
Public Class ClientEvent
    Implements SourceCode.K2PTI.ITEvent

    Public Function Execute(ByVal K2Obj As K2Studio.Event) As Boolean Implements SourceCode.K2PTI.ITEvent.Execute

			Dim oSetTemplate As New SourceCode.K2Utilities.SetTemplate
			Dim bIsEmpty As Boolean = False

		If K2Obj.CodeItem.PropertyTemplate.Data.Trim.Length <= 0 Then
			If K2Obj.Project.Language = K2Studio.EnumLanguage.CSharp Then
			Else
			End If
			Try
				K2Obj.Type = K2Studio.EnumEvent.Client
				K2Obj.Template = oSetTemplate.SetTemplate(K2Obj.Application, GetType(ClientEvent).FullName, SetTemplate.TypeEnum.Event)
				K2Obj.CodeItem.PropertyTemplate = oSetTemplate.SetPropertyTemplate(K2Obj.Application, GetType(SourceCode.K2StudioPropertyTemplates.ClientEvent).FullName, SetTemplate.TypeEnum.EventEmpty)
				' The flag is raised only after all three assignments succeed, so the result is
				' True solely for a completed first setup and False for an already configured
				' event or a caught exception.
				bIsEmpty = True
			Catch ex As Exception
				MsgBox(ex.Message, MsgBoxStyle.Exclamation, "K2.net Studio")
			End Try
		End If


		Return bIsEmpty
	End Function

	Public Function GetIcon() As Icon Implements SourceCode.K2PTI.ITEvent.GetIcon
		Return New Icon(Me.GetType(), "user_event2.ico")
	End Function
End Class

''' <summary>
''' Escalation whose action is built by oServerMail in the EscalationMailParent dialog, with a
''' firing rule built by oDefaultRuleObject.
''' </summary>
Public Class EMailEscalation
	Implements SourceCode.K2PTI.ITEscalation

	''' <summary>
	''' Returns False when a first-pass dialog is cancelled; a caught exception skips Return True,
	''' so the function ends with the default False.
	''' </summary>
	Public Function Execute(ByVal K2Obj As K2Studio.Escalation) As Boolean Implements SourceCode.K2PTI.ITEscalation.Execute
		Dim oForm As New SourceCode.K2StudioPropertyTemplates.EscalationMailParent
		Dim bIsCodeEmpty As Boolean = False
		Dim strCode As New System.Text.StringBuilder
		Dim SetTemplate As New SourceCode.K2Utilities.SetTemplate

		' Blank action code marks a first pass, since the action code is written only when the
		' first dialog is accepted.
		If K2Obj.Action.Code.Trim.Length = 0 Then
			bIsCodeEmpty = True
		End If
		Try
			'Try to detect if it is the second time through the designer
			If bIsCodeEmpty Then
                ' Template and both property templates are replaced only here, so a later edit
                ' keeps what is already stored on the escalation.
                K2Obj.Template = SetTemplate.SetTemplate(K2Obj.Application, GetType(EMailEscalation).FullName, SetTemplate.TypeEnum.Escalation)
                K2Obj.Rule.PropertyTemplate = SetTemplate.SetPropertyTemplate(K2Obj.Application, GetType(SourceCode.K2StudioPropertyTemplates.EscalationRule).FullName, SetTemplate.TypeEnum.EscalationRule)
                K2Obj.Action.PropertyTemplate = SetTemplate.SetPropertyTemplate(K2Obj.Application, GetType(SourceCode.K2StudioPropertyTemplates.EscalationMail).FullName, SetTemplate.TypeEnum.EscalationAction)

					oForm.oEscalation = K2Obj
					' On OK the name and description edited in the form are copied back, then the
					' action and the rule each receive their XML and generated code.
					If oForm.ShowDialog() = DialogResult.OK Then
						K2Obj.Name = oForm.oEscalation.Name
						K2Obj.Description = oForm.oEscalation.Description
						K2Obj.Action.PropertyTemplate.Data = oForm.oServerMail.XML
						K2Obj.Action.Code = oForm.oServerMail.GenerateCode(K2Obj.Project)
						'Also add a rule to check if the escalation should be allowed to fire
						K2Obj.Rule.PropertyTemplate.Data = oForm.oDefaultRuleObject.XML
						K2Obj.Rule.Code = oForm.oDefaultRuleObject.GenerateCode(K2Obj.Project)
					Else
						Return False
					End If
				Else
					'Its been here before
					oForm.oEscalation = K2Obj
					' On a later pass only the rule XML is reloaded into the form and only the
					' rule is regenerated on OK; the action's mail settings and code stay as first
					' written.
					oForm.oDefaultRuleObject.XML = K2Obj.Rule.PropertyTemplate.Data
					If oForm.ShowDialog = Windows.Forms.DialogResult.OK Then
						K2Obj.Rule.Code = oForm.oDefaultRuleObject.GenerateCode(K2Obj.Project)
						K2Obj.Rule.PropertyTemplate.Data = oForm.oDefaultRuleObject.XML
					End If
				End If
				Return True
		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Exclamation, "K2.net Studio")
		End Try
	End Function

	Public Function GetIcon() As Icon Implements SourceCode.K2PTI.ITEscalation.GetIcon
		Return New Icon(Me.GetType(), "email_open.ico")
	End Function

End Class

''' <summary>
''' Escalation configured through GotoEscalationParent, whose oGotoEscalationObject produces the
''' action and oDefaultRuleObject the rule; the form also receives the escalation's activity.
''' </summary>
Public Class GotoEscalation
    Implements SourceCode.K2PTI.ITEscalation

    ''' <summary>
    ''' Same return rules as the mail escalation: False on a cancelled first pass or a caught
    ''' exception, True otherwise.
    ''' </summary>
    Public Function Execute(ByVal K2Obj As K2Studio.Escalation) As Boolean Implements SourceCode.K2PTI.ITEscalation.Execute
        Dim oForm As New SourceCode.K2StudioPropertyTemplates.GotoEscalationParent
        Dim bIsCodeEmpty As Boolean = False
        Dim strCode As New System.Text.StringBuilder
        Dim SetTemplate As New SourceCode.K2Utilities.SetTemplate

        If K2Obj.Action.Code.Trim.Length = 0 Then
            bIsCodeEmpty = True
        End If
        Try
            'Try to detect if it is the second time through the designer
            If bIsCodeEmpty Then

                K2Obj.Template = SetTemplate.SetTemplate(K2Obj.Application, GetType(GotoEscalation).FullName, SetTemplate.TypeEnum.Escalation)
                K2Obj.Rule.PropertyTemplate = SetTemplate.SetPropertyTemplate(K2Obj.Application, GetType(SourceCode.K2StudioPropertyTemplates.EscalationRule).FullName, SetTemplate.TypeEnum.EscalationRule)
                K2Obj.Action.PropertyTemplate = SetTemplate.SetPropertyTemplate(K2Obj.Application, GetType(SourceCode.K2StudioPropertyTemplates.GotoEscalation).FullName, SetTemplate.TypeEnum.EscalationAction)

                oForm.oEscalation = K2Obj
                oForm.oActivity = K2Obj.Activity
                If oForm.ShowDialog = Windows.Forms.DialogResult.OK Then

                    K2Obj.Name = oForm.oEscalation.Name
                    K2Obj.Description = oForm.oEscalation.Description
                    K2Obj.Action.Code = oForm.oGotoEscalationObject.GenerateCode(K2Obj.Project)
                    K2Obj.Action.PropertyTemplate.Data = oForm.oGotoEscalationObject.XML

                    'Also add a rule to check if the escalation should be allowed to fire
                    K2Obj.Rule.PropertyTemplate.Data = oForm.oDefaultRuleObject.XML
                    K2Obj.Rule.Code = oForm.oDefaultRuleObject.GenerateCode(K2Obj.Project)
                Else
                    Return False
                End If
            Else
                'Its been here before
                oForm.oEscalation = K2Obj

                ' Unlike the mail escalation, a later pass rewrites both action and rule on OK,
                ' each as code first and XML second, though only the rule XML is loaded back into
                ' the form beforehand.
                oForm.oDefaultRuleObject.XML = K2Obj.Rule.PropertyTemplate.Data
                oForm.oActivity = K2Obj.Activity

                If oForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    K2Obj.Action.Code = oForm.oGotoEscalationObject.GenerateCode(K2Obj.Project)
                    K2Obj.Action.PropertyTemplate.Data = oForm.oGotoEscalationObject.XML

                    K2Obj.Rule.Code = oForm.oDefaultRuleObject.GenerateCode(K2Obj.Project)
                    K2Obj.Rule.PropertyTemplate.Data = oForm.oDefaultRuleObject.XML
                End If
            End If
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "K2.net Studio")
        End Try
    End Function

    Public Function GetIcon() As Icon Implements SourceCode.K2PTI.ITEscalation.GetIcon
        Return New Icon(Me.GetType(), "server_event2.ico")
    End Function

End Class

Public Class RedirectEscalation
    Implements SourceCode.K2PTI.ITEscalation

    ''' <summary>
    ''' The wizard writes the destination settings and their code itself on Finish; this writes
    ''' the rule. Blank action code selects the first pass, as for the goto escalation.
    ''' </summary>
    Public Function Execute(ByVal K2Obj As K2Studio.Escalation) As Boolean Implements SourceCode.K2PTI.ITEscalation.Execute
        Dim oForm As New SourceCode.K2StudioPropertyTemplates.RedirectEscalationParent
        Dim SetTemplate As New SourceCode.K2Utilities.SetTemplate
        ' For Action.Code of "" or only spaces this is True; any other text makes it False.
        Dim bIsCodeEmpty As Boolean = K2Obj.Action.Code.Trim.Length = 0

        Try
            If bIsCodeEmpty Then
                K2Obj.Template = SetTemplate.SetTemplate(K2Obj.Application, GetType(RedirectEscalation).FullName, SetTemplate.TypeEnum.Escalation)
                K2Obj.Rule.PropertyTemplate = SetTemplate.SetPropertyTemplate(K2Obj.Application, GetType(SourceCode.K2StudioPropertyTemplates.EscalationRule).FullName, SetTemplate.TypeEnum.EscalationRule)
                K2Obj.Action.PropertyTemplate = SetTemplate.SetPropertyTemplate(K2Obj.Application, GetType(SourceCode.K2StudioPropertyTemplates.RedirectRule).FullName, SetTemplate.TypeEnum.EscalationAction)
            Else
                'Its been here before
                oForm.oDefaultRuleObject.XML = K2Obj.Rule.PropertyTemplate.Data
            End If
            ' Both passes share the code from here on: the form receives the escalation and its
            ' activity after any saved rule XML has been loaded.
            oForm.oEscalation = K2Obj
            oForm.oActivity = K2Obj.Activity

            ' Accepting writes the rule's XML and then its code; cancelling returns False only on
            ' a first pass, while a cancelled later edit falls through to True with nothing
            ' changed.
            If oForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                K2Obj.Rule.PropertyTemplate.Data = oForm.oDefaultRuleObject.XML
                K2Obj.Rule.Code = oForm.oDefaultRuleObject.GenerateCode(K2Obj.Project)
            ElseIf bIsCodeEmpty Then
                Return False
            End If
            ' A caught exception skips this Return, so the function ends with the default False.
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "K2.net Studio")
        End Try
    End Function

    Public Function GetIcon() As Icon Implements SourceCode.K2PTI.ITEscalation.GetIcon
        Return New Icon(Me.GetType(), "server_event2.ico")
    End Function

End Class

''' <summary>
''' Escalation with no action logic of its own: accepting the first dialog writes an empty Main
''' handler taking EscalationActionContext plus the rule from oDefaultRuleObject.
''' </summary>
Public Class EmptyEscalation
    Implements SourceCode.K2PTI.ITEscalation

    Public Function Execute(ByVal K2Obj As K2Studio.Escalation) As Boolean Implements SourceCode.K2PTI.ITEscalation.Execute
        Dim oForm As New SourceCode.K2StudioPropertyTemplates.EmptyEscalationParent
        Dim bIsCodeEmpty As Boolean = False
        Dim strCode As New System.Text.StringBuilder
        Dim SetTemplate As New SourceCode.K2Utilities.SetTemplate

        If K2Obj.Action.Code.Trim.Length = 0 Then
            bIsCodeEmpty = True
        End If
        Try
            'Try to detect if it is the second time through the designer

            If bIsCodeEmpty Then

                K2Obj.Template = SetTemplate.SetTemplate(K2Obj.Application, GetType(EmptyEscalation).FullName, SetTemplate.TypeEnum.Escalation)
                K2Obj.Rule.PropertyTemplate = SetTemplate.SetPropertyTemplate(K2Obj.Application, GetType(SourceCode.K2StudioPropertyTemplates.EscalationRule).FullName, SetTemplate.TypeEnum.EscalationRule)
                K2Obj.Action.PropertyTemplate = SetTemplate.SetPropertyTemplate(K2Obj.Application, GetType(SourceCode.K2StudioPropertyTemplates.EmptyEscalation).FullName, SetTemplate.TypeEnum.EscalationAction)

                oForm.oEscalation = K2Obj
                If oForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' In C# the action is "public void Main(EscalationActionContext K2)" followed
                    ' by an empty brace pair; in Visual Basic it is a Sub Main with the same
                    ' parameter and no body, each line ended by CRLF.
                    If K2Obj.Project.Language = K2Studio.EnumLanguage.CSharp Then
                        strCode.Append("public void Main(EscalationActionContext K2)" & Chr(13) & Chr(10))
												strCode.Append("{" & Chr(13) & Chr(10))
												strCode.Append("}" & Chr(13) & Chr(10))
                    Else
                        strCode.Append("Sub Main(K2 as EscalationActionContext)" & Chr(13) & Chr(10))
                        strCode.Append("End Sub" & Chr(13) & Chr(10))
                    End If

                    K2Obj.Name = oForm.oEscalation.Name
                    K2Obj.Description = oForm.oEscalation.Description

                    ' Only the action code is written here; unlike the other escalations, the
                    ' action's property template data is not set.
                    K2Obj.Action.Code = strCode.ToString


                    'Also add a rule to check if the escalation should be allowed to fire
                    K2Obj.Rule.PropertyTemplate.Data = oForm.oDefaultRuleObject.XML
                    K2Obj.Rule.Code = oForm.oDefaultRuleObject.GenerateCode(K2Obj.Project)
                Else
                    Return False
                End If
            Else
                'Its been here before

                oForm.oEscalation = K2Obj

                ' On later passes the stub action is left as written; only the rule is reloaded,
                ' shown and regenerated on OK.
                oForm.oDefaultRuleObject.XML = K2Obj.Rule.PropertyTemplate.Data
                If oForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    K2Obj.Rule.Code = oForm.oDefaultRuleObject.GenerateCode(K2Obj.Project)
                    K2Obj.Rule.PropertyTemplate.Data = oForm.oDefaultRuleObject.XML
                End If
            End If
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "K2.net Studio")
        End Try
    End Function

    ''' <summary>
    ''' Shares its icon resource with the goto and redirect escalations and the server event.
    ''' </summary>
    Public Function GetIcon() As Icon Implements SourceCode.K2PTI.ITEscalation.GetIcon
        Return New Icon(Me.GetType(), "server_event2.ico")
    End Function

End Class
