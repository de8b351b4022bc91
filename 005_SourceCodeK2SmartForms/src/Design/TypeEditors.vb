' Supplies the design-time value editors that the Windows Forms property grid opens for properties
' of the form controls. The abstract list editor shows a borderless ListBox as a drop-down through
' IWindowsFormsEditorService, and subclasses only fill it with solution names, project names, grid
' IDs or grid column headers. The other editors open modal forms instead. They feed those forms
' values read late-bound from the edited component (Solution, Project, Process, URL, Page), and
' they return the form's Value only when the dialog ends with OK. The choices form a chain: the
' project list depends on the chosen Solution, the process dialog needs a Project, and the
' activity dialog needs a Process. Every editor stores the editor service in a field only for the
' duration of EditValue and clears it in a Finally block.
Option Explicit On 
Imports System
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms
Imports System.Drawing.Design
Imports System.Drawing.Design.UITypeEditor
Imports System.Diagnostics
Imports System.Windows.Forms.Design

Namespace Design

''' <summary>
''' Base for the drop-down pickers: it owns the ListBox, the editor service and the commit-on-click
''' behaviour, so a subclass supplies only the items.
''' </summary>
Public MustInherit Class K2ListTypeEditor
	Inherits UITypeEditor
	''' <summary>
	''' Holds a value only while EditValue is running, so that List_Click can reach the service that
	''' opened the drop-down.
	''' </summary>
	Private EditorService As IWindowsFormsEditorService = Nothing
	''' <summary>
	''' Adds candidate items to the ListBox before it is shown. If nothing is added, the drop-down
	''' is empty and EditValue returns the original value.
	''' </summary>
	Protected MustOverride Sub FillList(ByVal Context As ITypeDescriptorContext, ByVal Provider As IServiceProvider, ByVal ListBox As ListBox)

	''' <summary>
	''' The drop-down arrow is offered only when a real component is being edited; otherwise the
	''' base style is returned and no editor button appears.
	''' </summary>
	Public Overrides Function GetEditStyle(ByVal Context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
		If Context Is Nothing = False AndAlso Context.Instance Is Nothing = False Then
			Return UITypeEditorEditStyle.DropDown
		End If
		Return MyBase.GetEditStyle(Context)
	End Function

	''' <summary>
	''' Builds a fresh ListBox for every edit, lets the subclass fill it, shows it, and returns the
	''' selected item. It returns the incoming value when nothing is selected or when there is no
	''' context or provider.
	''' </summary>
	Public Overrides Function EditValue(ByVal Context As System.ComponentModel.ITypeDescriptorContext, ByVal Provider As System.IServiceProvider, ByVal Value As Object) As Object
		If Context Is Nothing = False AndAlso Context.Instance Is Nothing = False And Provider Is Nothing = False Then
			Try
				Dim ListBox As New ListBox
				ListBox.BorderStyle = BorderStyle.None
				EditorService = CType(Provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
				' One click closes the drop-down, so choosing an item commits it immediately
				' without a separate confirm step.
				AddHandler ListBox.Click, AddressOf List_Click
				FillList(Context, Provider, ListBox)

				' Preselects the current property value when it matches one of the listed items,
				' so reopening the drop-down highlights the existing choice.
				ListBox.SelectedItem = Value

				' DropDownControl blocks until the drop-down is closed, either by List_Click or by
				' the user clicking away, so the selection can be read right after it.
				EditorService.DropDownControl(ListBox)

				' Dismissed with nothing chosen (or nothing listed): the value stays.
				If ListBox.SelectedItem Is Nothing Then Return Value
				Return ListBox.SelectedItem
			Finally
				' Clearing the field means a stray click after the edit cannot close an unrelated
				' drop-down.
				EditorService = Nothing
			End Try
		Else
			' Without a component instance or a service provider there is nothing to pick from, so
			' the value is left unchanged.
			Return Value
		End If

	End Function

	''' <summary>
	''' Handler attached in EditValue; it depends on EditorService having been set just before the
	''' drop-down opened.
	''' </summary>
	Protected Sub List_Click(ByVal Sender As Object, ByVal e As EventArgs)
		EditorService.CloseDropDown()
	End Sub
End Class

''' <summary>
''' Lists the Name of each object returned by K2StudioROT.GetRunningK2Studio. Each element must
''' convert to K2Studio.Solution, or CType throws during the fill.
''' </summary>
Friend Class K2SolutionTypeEditor
	Inherits K2ListTypeEditor
    
	Protected Overrides Sub FillList(ByVal Context As ITypeDescriptorContext, ByVal Provider As IServiceProvider, ByVal ListBoxControl As ListBox)
		Dim Element As Object
		Dim TheSolution As K2Studio.Solution
		Dim TheProject As K2Studio.Project

		Dim RunningK2 As Collection = K2StudioROT.GetRunningK2Studio
		For Each Element In RunningK2
			TheSolution = CType(Element, K2Studio.Solution)

			ListBoxControl.Items.Add(TheSolution.Name)
		Next

		' Drops the last solution reference once the names have been copied into the list.
		If TheSolution Is Nothing = False Then TheSolution = Nothing
		If TheProject Is Nothing = False Then TheProject = Nothing
	End Sub
End Class

''' <summary>
''' Lists the projects of the solution named in the component's Solution property, so a solution
''' must be chosen first.
''' </summary>
Friend Class K2ProjectTypeEditor
	Inherits K2ListTypeEditor
	
	Protected Overrides Sub FillList(ByVal Context As ITypeDescriptorContext, ByVal Provider As IServiceProvider, ByVal ListBoxControl As ListBox)

		Dim SearchCriteria As String
		Dim ElementCount As Integer
		Dim ProjectList As New Collection

		'retrieve the solution name selected from the property window
		SearchCriteria = CStr(Context.Instance.Solution)
		' A blank or whitespace-only solution leaves the list empty, and the base editor then
		' keeps the current value.
		If Trim(SearchCriteria) = "" Then Exit Sub

		ProjectList = GetProjectList(SearchCriteria)

		' VB Collection indexing starts at 1, so this loop runs from 1 to Count inclusive.
		For ElementCount = 1 To ProjectList.Count
			ListBoxControl.Items.Add(ProjectList.Item(ElementCount).Name)
		Next

	End Sub

	''' <summary>
	''' Looks up a solution by name among the running instances and returns its non-null projects.
	''' It returns an empty collection when nothing is running or when the name does not match.
	''' </summary>
	Protected Function GetProjectList(ByVal SolutionName As String) As Collection
		Dim ElementCount As Integer
		Dim RunningK2 As New Collection
		Dim ProjElement As K2Studio.Project
		Dim ProjColl As New Collection
		Dim TheSolution As K2Studio.Solution

		RunningK2 = K2StudioROT.GetRunningK2Studio
		If RunningK2.Count > 0 Then
			Try
				' Item(String) looks up the collection by key. A missing key throws, and the Catch
				' turns that into Nothing, so an unknown solution name yields no projects instead
				' of an error.
				TheSolution = CType(RunningK2.Item(SolutionName), K2Studio.Solution)
			Catch ex As Exception
				TheSolution = Nothing
			End Try
			If TheSolution Is Nothing = False Then
				' Unlike the VB Collection above, Projects is indexed here from 0 to Count - 1.
				For ElementCount = 0 To TheSolution.Projects.Count - 1
					ProjElement = TheSolution.Projects.Item(ElementCount)
					If ProjElement Is Nothing = False Then
						ProjColl.Add(ProjElement)
					End If
				Next
			End If
		End If

		'clean up the K2Studio objects
		If TheSolution Is Nothing = False Then TheSolution = Nothing
		If ProjElement Is Nothing = False Then ProjElement = Nothing

		Return ProjColl
	End Function

End Class

''' <summary>
''' Opens frmProcess as a modal dialog, preloaded with the component's Solution and Project, to
''' choose a process.
''' </summary>
Friend Class K2ProcessTypeEditor
	Inherits UITypeEditor
	Private EditorService As IWindowsFormsEditorService = Nothing

	Public Overrides Function GetEditStyle(ByVal Context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
		If Context Is Nothing = False AndAlso Context.Instance Is Nothing = False Then
			Return UITypeEditorEditStyle.Modal
		End If
		Return MyBase.GetEditStyle(Context)
	End Function

	Public Overrides Function EditValue(ByVal Context As System.ComponentModel.ITypeDescriptorContext, ByVal Provider As System.IServiceProvider, ByVal Value As Object) As Object

		Dim TheResult As System.Windows.Forms.DialogResult
		Dim TheProcess As K2Studio.Process
		Dim TheProject As String
		' Defaults to the incoming value converted to a string, so that is what is returned
		' whenever the dialog is skipped or cancelled.
		Dim FolioString As String = CStr(Value)

		If Context Is Nothing = False AndAlso Context.Instance Is Nothing = False And Provider Is Nothing = False Then
			Try
				EditorService = CType(Provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
				If EditorService Is Nothing = False Then
					Dim TheSolution As String
					Dim ProcessFrom As New frmProcess
					TheSolution = CStr(Context.Instance.Solution)
					TheProject = CStr(Context.Instance.Project)
					' The dialog opens only once a project has been chosen; with a blank Project
					' the current value is returned as a string.
					If Trim(TheProject) <> "" Then
						ProcessFrom.Solution = TheSolution
						ProcessFrom.Project = TheProject
						' The form is seeded from the property descriptor's current value on the
						' component, not from the Value argument.
						ProcessFrom.Value = CStr(Context.PropertyDescriptor.GetValue(Context.Instance))
						TheResult = EditorService.ShowDialog(ProcessFrom)

						' Any result other than OK, such as Cancel or closing the window, keeps
						' the default.
						If TheResult = DialogResult.OK Then
							FolioString = ProcessFrom.Value
						End If
					End If
					' The form is disposed whether or not it was shown.
					ProcessFrom.Dispose()
				End If
			Finally
				EditorService = Nothing
			End Try
		End If

		If TheProcess Is Nothing = False Then TheProcess = Nothing

		Return FolioString
	End Function

End Class

''' <summary>
''' Opens frmActivity as a modal dialog for choosing an activity, passing along the component's
''' Solution, Project, Process and URL and the site name of its Page.
''' </summary>
Friend Class K2ActivityTypeEditor
	Inherits UITypeEditor
	Private EditorService As IWindowsFormsEditorService = Nothing

	Public Overrides Function GetEditStyle(ByVal Context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
		If Context Is Nothing = False AndAlso Context.Instance Is Nothing = False Then
			Return UITypeEditorEditStyle.Modal
		End If
		Return MyBase.GetEditStyle(Context)
	End Function

	Public Overrides Function EditValue(ByVal Context As System.ComponentModel.ITypeDescriptorContext, ByVal Provider As System.IServiceProvider, ByVal Value As Object) As Object

		Dim TheResult As System.Windows.Forms.DialogResult
		Dim ValueString As String = CStr(Value)

		If Context Is Nothing = False AndAlso Context.Instance Is Nothing = False And Provider Is Nothing = False Then
			Try
				EditorService = CType(Provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
				If EditorService Is Nothing = False Then
					Dim ActivitiesList As New frmActivity
					' The dialog requires a process; with a blank Process the current value is
					' returned unchanged as a string.
					If Trim(CStr(Context.Instance.Process)) <> "" Then
						ActivitiesList.Solution = CStr(Context.Instance.Solution)
						ActivitiesList.Project = CStr(Context.Instance.Project)
						ActivitiesList.Process = CStr(Context.Instance.Process)
						ActivitiesList.Activity = CStr(Context.PropertyDescriptor.GetValue(Context.Instance))
                        ActivitiesList.URL = CStr(Context.Instance.URL)
                        ' EventName comes from the Site of the component's Page, so the page must
                        ' be sited in the designer for this line to succeed.
                        ActivitiesList.EventName = CStr(Context.Instance.Page.Site.Name)

						TheResult = EditorService.ShowDialog(ActivitiesList)

						If TheResult = DialogResult.OK Then
							ValueString = ActivitiesList.Activity
						End If
					End If
					ActivitiesList.Dispose()
				End If
			Finally
				EditorService = Nothing
			End Try
		End If
		Return ValueString
	End Function

End Class

''' <summary>
''' Opens a data-field dialog bound to the K2SmartForm found in the designer container. The
''' component type decides which dialog opens and whether folio fields are offered.
''' </summary>
Friend Class K2DataFieldTypeEditor
	Inherits UITypeEditor
	Private EditorService As IWindowsFormsEditorService = Nothing
	Private _K2Page As Object

	Public Overrides Function GetEditStyle(ByVal Context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
		If Context Is Nothing = False AndAlso Context.Instance Is Nothing = False Then
			Return (UITypeEditorEditStyle.Modal)
		Else
			Return MyBase.GetEditStyle(Context)
		End If
	End Function

	Public Overrides Function EditValue(ByVal Context As System.ComponentModel.ITypeDescriptorContext, ByVal Provider As System.IServiceProvider, ByVal Value As Object) As Object

		Dim TheFolio As K2Studio.DataField
		Dim TheResult As System.Windows.Forms.DialogResult
		Dim ControlName As String
		Dim _SingleComponent As Object
		Dim ControlType As String
		Dim FolioString As String = CStr(Value)

		If Context Is Nothing = False AndAlso Context.Instance Is Nothing = False And Provider Is Nothing = False Then
			Try
				EditorService = CType(Provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
				If EditorService Is Nothing = False Then
					_K2Page = Nothing
					' Scans every component in the container without stopping early, so if more
					' than one K2SmartForm is present, the last one found wins.
					For Each _SingleComponent In Context.Container.Components
						If TypeOf _SingleComponent Is K2SmartForm Then
							_K2Page = _SingleComponent
						End If

					Next
			
					' Type names are compared in upper case. K2DocAttachment gets
					' frmDocAttachData, and every other type gets frmData.
					ControlName = Context.Instance.GetType.Name.ToUpper
					If ControlName = "K2DOCATTACHMENT" Then
						Dim FolioFrom As New frmDocAttachData
						' Without a K2SmartForm on the design surface, no dialog is shown and the
						' value stays as it was.
						If Not _K2Page Is Nothing Then
							FolioFrom.ParentPage = CType(_K2Page, K2SmartForm)
							' The dialog caption combines the control's ID and the property's
							' display name, separated by a dot.
							FolioFrom.Text = CStr(Context.Instance.ID & "." & Context.PropertyDescriptor.DisplayName)
							FolioFrom.Value = CStr(Context.PropertyDescriptor.GetValue(Context.Instance))
							FolioFrom.ControlName = Context.Instance.GetType.Name

							TheResult = EditorService.ShowDialog(FolioFrom)

							If TheResult = DialogResult.OK Then
								FolioString = FolioFrom.Value
							End If
						End If
						FolioFrom.Dispose()

                    Else
                        Dim FolioFrom As New frmData
                        If Not _K2Page Is Nothing Then
                            FolioFrom.ParentPage = CType(_K2Page, K2SmartForm)
                            FolioFrom.Text = CStr(Context.Instance.ID & "." & Context.PropertyDescriptor.DisplayName)
                            FolioFrom.Value = CStr(Context.PropertyDescriptor.GetValue(Context.Instance))
                            FolioFrom.ControlName = Context.Instance.GetType.Name

                            ControlType = Context.Instance.GetType.Name.ToUpper
                            ' These list and container controls are shown without folio fields.
                            ' For example, a K2DataGrid sets hasFolio to False, and any type name
                            ' not listed here sets it to True.
                            If ControlType = "K2CHECKBOXLIST" OrElse _
                                ControlType = "K2DATAGRID" OrElse _
                                ControlType = "K2LISTBOX" OrElse _
                                ControlType = "K2SHAREPOINTDOCUMENTLIST" OrElse _
                                ControlType = "K2GRIDFORMULA" OrElse _
                                ControlType = "K2PANEL" Then
                                FolioFrom.hasFolio = False
                            Else
                                FolioFrom.hasFolio = True
                            End If


                            TheResult = EditorService.ShowDialog(FolioFrom)

                            If TheResult = DialogResult.OK Then
                                FolioString = FolioFrom.Value
                            End If
                        End If
                        FolioFrom.Dispose()
                    End If
				End If
			Finally
				EditorService = Nothing
			End Try
		End If

		If TheFolio Is Nothing = False Then TheFolio = Nothing

		Return FolioString
	End Function

End Class

''' <summary>
''' Works like the data-field editor but always uses frmPropertyBindings, and it also excludes folio
''' fields for K2DocAttachment.
''' </summary>
Friend Class K2PropertyBindingsTypeEditor
	Inherits System.Drawing.Design.UITypeEditor
	Private EditorService As IWindowsFormsEditorService = Nothing
    Private _K2Page As Object

	Public Overrides Function GetEditStyle(ByVal Context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
		If Context Is Nothing = False AndAlso Context.Instance Is Nothing = False Then
			Return (UITypeEditorEditStyle.Modal)
		Else
			Return MyBase.GetEditStyle(Context)
		End If
	End Function

	Public Overrides Function EditValue(ByVal Context As System.ComponentModel.ITypeDescriptorContext, ByVal Provider As System.IServiceProvider, ByVal Value As Object) As Object

        Dim ThePropBinding As K2Studio.DataField
        Dim TheResult As System.Windows.Forms.DialogResult
        Dim ControlType As String
		Dim FolioString As String = CStr(Value)

        If Context Is Nothing = False AndAlso Context.Instance Is Nothing = False And Provider Is Nothing = False Then
            Try
                EditorService = CType(Provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
                If EditorService Is Nothing = False Then
                    ' The form is created before the page search, so it is disposed even when no
                    ' K2SmartForm is found and the dialog never opens.
                    Dim FolioFrom As New frmPropertyBindings
                    Dim _SingleComponent As Object
                    _K2Page = Nothing
                    For Each _SingleComponent In Context.Container.Components
                        If TypeOf _SingleComponent Is K2SmartForm Then
                            _K2Page = _SingleComponent
                        End If
                    Next
                    If Not _K2Page Is Nothing Then
                        FolioFrom.ParentPage = CType(_K2Page, K2SmartForm)
                        FolioFrom.Text = CStr(Context.Instance.ID & "." & Context.PropertyDescriptor.DisplayName)
                        FolioFrom.Value = CStr(Context.PropertyDescriptor.GetValue(Context.Instance))
                        ControlType = Context.Instance.GetType.Name.ToUpper
                        ' Same exclusion list as the data-field editor, plus K2DOCATTACHMENT,
                        ' which that editor handles with a separate dialog.
                        If ControlType = "K2CHECKBOXLIST" OrElse _
                            ControlType = "K2DATAGRID" OrElse _
                            ControlType = "K2LISTBOX" OrElse _
                            ControlType = "K2SHAREPOINTDOCUMENTLIST" OrElse _
                            ControlType = "K2GRIDFORMULA" OrElse _
                            ControlType = "K2PANEL" OrElse _
                            ControlType = "K2DOCATTACHMENT" Then
                            FolioFrom.hasFolio = False
                        Else
                            FolioFrom.hasFolio = True
                        End If


                        TheResult = EditorService.ShowDialog(FolioFrom)

                        If TheResult = DialogResult.OK Then
                            FolioString = FolioFrom.Value
                        End If
                    End If
                    FolioFrom.Dispose()
                End If
            Finally
                EditorService = Nothing
            End Try
        End If

		If ThePropBinding Is Nothing = False Then ThePropBinding = Nothing

		Return FolioString
	End Function

End Class

''' <summary>
''' Lists the IDs of all K2DataGrid controls anywhere in the control tree of the component's Page.
''' </summary>
Friend Class K2GridNameTypeEditor
	Inherits K2ListTypeEditor
    ''' <summary>
    ''' Collects results across the recursive GetGrids calls. It is recreated in each FillList so
    ''' repeated drop-downs do not accumulate duplicates.
    ''' </summary>
    Private Grids As New Collection

	Protected Overrides Sub FillList(ByVal Context As ITypeDescriptorContext, ByVal Provider As IServiceProvider, ByVal ListBoxControl As ListBox)
		Grids = New Collection

		GetGrids(Context.Instance.Page)

		Dim Element As Object
		For Each Element In Grids
            ListBoxControl.Items.Add(Element)
        Next
    End Sub

    ''' <summary>
    ''' Walks the control tree depth-first and appends each matching grid ID to Grids in document
    ''' order. The type-name test here is case-sensitive, unlike the ToUpper comparisons elsewhere.
    ''' </summary>
    Protected Function GetGrids(ByVal ParentItem As Object) As String

        Dim Element As Object
        Dim MyControls As New Collection
        Dim err As Exception
        Try
            For Each Element In ParentItem.Controls
                If Element.GetType.Name = "K2DataGrid" Then

                    Grids.Add(Element.Id)

                End If

                ' A failure while descending into one child shows a message box and moves on to
                ' the siblings. A failure while enumerating the parent's Controls is caught by the
                ' outer handler and ends the walk silently.
                Try
                    If Element.hascontrols Then
                        GetGrids(Element)
                    End If
                Catch err
                    MsgBox(err.Message)
                End Try

            Next
        Catch ex As Exception

        End Try
    End Function
End Class

''' <summary>
''' Lists the header texts of the bound and template columns of the grid named by the component's
''' GridName property.
''' </summary>
Friend Class K2GridColumnTypeEditor
	Inherits K2ListTypeEditor
	''' <summary>
	''' Set by GetGrid when a match is found. It is cleared at the start of each FillList so a grid
	''' from an earlier edit is never reused.
	''' </summary>
	Private Grid As K2DataGrid

	Protected Overrides Sub FillList(ByVal Context As ITypeDescriptorContext, ByVal Provider As IServiceProvider, ByVal ListBoxControl As ListBox)
		Dim Columns As New Collection
		If Grid Is Nothing = False Then Grid = Nothing

		' Appending an empty string turns a Nothing GridName into "" before it is passed to the
		' String parameter.
		GetGrid(Context.Instance.GridName & "", Context.Instance.Page)

		Dim Element As String
		If Grid Is Nothing = False Then
			Columns = GetColumns(Grid)
			For Each Element In Columns
				ListBoxControl.Items.Add(CObj(Element))
			Next
		End If
	End Sub

	''' <summary>
	''' Searches depth-first for the first K2DataGrid whose ID matches GridName, ignoring case, and
	''' stores it in Grid.
	''' </summary>
	Protected Function GetGrid(ByVal GridName As String, ByVal ParentItem As Object) As Object
		Dim element As Object
		Dim MyControls As New Collection
		Try
			For Each element In ParentItem.Controls
				' Stops scanning siblings once a nested call has found the grid. For example, with
				' a grid inside a panel, the recursion sets Grid and the next iteration at the
				' panel's level exits.
				If Grid Is Nothing = False Then
					Exit For
				End If
				If element.GetType.Name = "K2DataGrid" Then
					If element.Id.ToUpper = GridName.ToUpper Then
						Grid = CType(element, K2DataGrid)
						Exit For
					End If

				End If

				Try
					If element.hascontrols Then
						GetGrid(GridName, element)
					End If
				Catch err As Exception
					MsgBox(err.Message)
				End Try


			Next
		Catch err As Exception
			' Enumeration failures end the search quietly, leaving Grid as Nothing and the list
			' empty.
			Exit Function
		End Try
	End Function

	''' <summary>
	''' Keeps only columns whose runtime type is BoundColumn or TemplateColumn, in grid order. Other
	''' column types are skipped, and duplicate header texts are kept.
	''' </summary>
	Protected Function GetColumns(ByVal Grid As K2DataGrid) As Collection
		Dim Element As Object
		Dim Result As New Collection

		Dim ColType As String
		For Each Element In Grid.Columns
			ColType = Element.GetType.Name
			If ColType = "BoundColumn" OrElse ColType = "TemplateColumn" Then
				Result.Add(Element.HeaderText)
			End If

		Next

		Return Result
	End Function

End Class
End Namespace
