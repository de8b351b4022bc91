Option Strict Off
Option Explicit On 

Imports System.Data
Imports Microsoft.VisualBasic.ControlChars
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

Namespace Design

#Region "Base type editor classes"
    Friend Class K2SchemaBrowserTypeEditor
        Inherits UITypeEditor

        Private EditorService As IWindowsFormsEditorService = Nothing
        Private _K2Page As Object

#Region "SmartForms events"

        Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
            If Not Context Is Nothing AndAlso Not Context.Instance Is Nothing Then
                Return UITypeEditorEditStyle.Modal
            End If
            Return MyBase.GetEditStyle(Context)
        End Function

        Public Overrides Function EditValue(ByVal Context As ITypeDescriptorContext, ByVal Provider As IServiceProvider, ByVal Value As Object) As Object

            Dim FieldObject As K2Studio.DataField

            Dim ReturnValue As String = CStr(Value)

            If Not Context Is Nothing AndAlso Not Context.Instance Is Nothing AndAlso Not Provider Is Nothing Then

                Try
                    EditorService = CType(Provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

                    If EditorService IsNot Nothing Then

                        _K2Page = Nothing
                        For Each lComponent As Object In Context.Container.Components
                            If TypeOf lComponent Is K2SmartForm Then
                                _K2Page = lComponent
                            End If
                        Next

                        Dim dataFieldXpath As String

                        Dim propertyDisplayName As String = Context.PropertyDescriptor.DisplayName
                        Select Case propertyDisplayName.ToUpper
                            Case "ROOTPATHXPATH"
                                dataFieldXpath = CStr(Context.Instance.RootPath & "")
                            Case "SELECTEDPATHXPATH"
                                dataFieldXpath = CStr(Context.Instance.SelectedPath & "")
                            Case "USERNAMEXPATH"
                                dataFieldXpath = CStr(Context.Instance.Username & "")
                            Case "PASSWORDXPATH"
                                dataFieldXpath = CStr(Context.Instance.Password & "")
                            Case "DOCUMENTPATHXPATH"
                                dataFieldXpath = CStr(Context.Instance.DocumentPath & "")
                            Case "TITLEXPATH"
                                dataFieldXpath = CStr(Context.Instance.Title & "")
                            Case "TITLEEDITABLEXPATH"
                                dataFieldXpath = CStr(Context.Instance.TitleEditable & "")
                            Case "AUTHORXPATH"
                                dataFieldXpath = CStr(Context.Instance.Author & "")
                            Case "AUTHOREDITABLEXPATH"
                                dataFieldXpath = CStr(Context.Instance.AuthorEditable & "")
                            Case "DESCRIPTIONXPATH"
                                dataFieldXpath = CStr(Context.Instance.Description & "")
                            Case "DESCRIPTIONEDITABLEXPATH"
                                dataFieldXpath = CStr(Context.Instance.DescriptionEditable & "")
                            Case "ACTIONXPATH"
                                dataFieldXpath = CStr(Context.Instance.Action & "")
                            Case "DATAXPATH"
                                dataFieldXpath = CStr(Context.Instance.DataField & "")
                            Case "SHAREPOINTSERVERXPATH"
                                dataFieldXpath = CStr(Context.Instance.SharePointServer & "")
                            Case "SHAREPOINTSITEXPATH"
                                dataFieldXpath = CStr(Context.Instance.SharePointSite & "")
                            Case "TEXTXPATH"
                                dataFieldXpath = CStr(Context.Instance.TextDataField & "")
                            Case "NAVIGATEURLXPATH"
                                dataFieldXpath = CStr(Context.Instance.NavigateURLDataField & "")
                            Case "DOCUMENTLIBRARYXPATH"
                                dataFieldXpath = CStr(Context.Instance.DocumentLibrary & "")
                            Case "ATTACHEDDOCUMENTSXPATH"
                                dataFieldXpath = CStr(Context.Instance.AttachedDocuments & "")
                        End Select

                        Dim dataFieldProc As String = dataFieldXpath.Split(":"c)(0).Trim
                        Select Case dataFieldProc.ToUpper
                            Case "PROCXML", "ACTXML"
                                Using xmlSchemaBrowserDialog As New frmXMLSchemaBrowser()
                                If Not _K2Page Is Nothing Then
                                    xmlSchemaBrowserDialog.Text = CStr(Context.Instance.ID & "." & Context.PropertyDescriptor.DisplayName)
                                    xmlSchemaBrowserDialog.ParentPage = CType(_K2Page, K2SmartForm)
                                    xmlSchemaBrowserDialog.DataField = dataFieldXpath
                                    xmlSchemaBrowserDialog.XPath = CStr(Context.PropertyDescriptor.GetValue(Context.Instance) & "")
                                    Dim dlgResult As DialogResult = EditorService.ShowDialog(xmlSchemaBrowserDialog)
                                    If dlgResult = DialogResult.OK Then
                                        ReturnValue = xmlSchemaBrowserDialog.XPath
                                    End If
                                End If
                                End Using
                            Case Else
                                ReturnValue = ""
                        End Select
                    End If
                Finally
                    EditorService = Nothing
                End Try
            End If

            If FieldObject IsNot Nothing Then
                FieldObject = Nothing
            End If
            Return ReturnValue
        End Function

#End Region


    End Class
#End Region

#Region "Miscellaneous Dialogs"

    Friend Class K2GotoDropDownNameTypeEditor
        Inherits K2ListTypeEditor

        Private GotoDropDowns As New Collection

        Protected Overrides Sub FillList(ByVal Context As System.ComponentModel.ITypeDescriptorContext, ByVal Provider As System.IServiceProvider, ByVal ListBoxControl As System.Windows.Forms.ListBox)

            GotoDropDowns = New Collection

            GetGotoDropDowns(Context.Instance.Page)

            Dim item As Object

            For Each item In GotoDropDowns
                ListBoxControl.Items.Add(item)
            Next

        End Sub

        Protected Function GetGotoDropDowns(ByVal ParentItem As Object) As String

            Dim thisControl As Object
            Dim oControlCollection As New Collection

            Try
                For Each thisControl In ParentItem.Controls
                    If (thisControl.GetType.Name = "K2GotoDropDown") Then
                        GotoDropDowns.Add(thisControl.Id)
                    End If

                    'check if this control has controls
                    Try
                        If thisControl.hascontrols Then
                            GetGotoDropDowns(thisControl)
                        End If
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                Next
            Catch ex As Exception
            End Try
        End Function

    End Class

    Friend Class K2TextboxNameTypeEditor
        Inherits K2ListTypeEditor

        Private TextBoxes As New Collection

        Protected Overrides Sub FillList(ByVal Context As System.ComponentModel.ITypeDescriptorContext, ByVal Provider As System.IServiceProvider, ByVal ListBoxControl As System.Windows.Forms.ListBox)

            TextBoxes = New Collection

            GetTextBoxes(Context.Instance.Page)

            Dim item As Object

            For Each item In TextBoxes
                ListBoxControl.Items.Add(item)
            Next

        End Sub

        Protected Function GetTextBoxes(ByVal ParentItem As Object) As String

            Dim thisControl As Object
            Dim oControlCollection As New Collection

            Try
                For Each thisControl In ParentItem.Controls
                    If (thisControl.GetType.Name = "K2TextBox") Then
                        TextBoxes.Add(thisControl.Id)
                    End If

                    'check if this control has controls
                    Try
                        If thisControl.hascontrols Then
                            GetTextBoxes(thisControl)
                        End If
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                Next
            Catch ex As Exception
            End Try
        End Function

    End Class

#End Region

#Region "Activity List type editor"

    Friend Class K2GotoActivityTypeEditor
        Inherits UITypeEditor

        Private EditorService As IWindowsFormsEditorService = Nothing

        Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
            If Not Context Is Nothing AndAlso Not Context.Instance Is Nothing Then
                Return UITypeEditorEditStyle.Modal
            End If
            Return MyBase.GetEditStyle(Context)
        End Function

        Public Overrides Function EditValue(ByVal Context As ITypeDescriptorContext, ByVal Provider As IServiceProvider, ByVal Value As Object) As Object

            If Not Context Is Nothing AndAlso Not Context.Instance Is Nothing AndAlso Not Provider Is Nothing Then

                Try
                    EditorService = CType(Provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

                    If EditorService IsNot Nothing Then

                        Dim K2Page As K2SmartForm

                        For Each lComponent As Object In Context.Container.Components
                            If TypeOf lComponent Is K2SmartForm Then
                                K2Page = CType(lComponent, K2SmartForm)
                            End If
                        Next

                        Using dlgSPSLibBrowser As New frmSelectGotoActivities

                        If K2Page IsNot Nothing Then
                            dlgSPSLibBrowser.Text = Context.Instance.Id & " Activity List"

                            dlgSPSLibBrowser.Solution = K2Page.Solution
                            dlgSPSLibBrowser.Project = K2Page.Project
                            dlgSPSLibBrowser.Process = K2Page.Process

                            dlgSPSLibBrowser.Activity = K2Page.Activity

                            dlgSPSLibBrowser.DropDownControl = CType(Context.Instance, System.Web.UI.WebControls.DropDownList)

                            Dim dlgResult As DialogResult = EditorService.ShowDialog(dlgSPSLibBrowser)

                        End If
                        End Using
                    End If
                Finally
                    EditorService = Nothing
                End Try
            End If

            Return String.Empty
        End Function

    End Class

#End Region

#Region "SPS Library Browser"

    Friend Class K2SPSLibraryPropertyBindingsTypeEditor
        Inherits UITypeEditor

        Private EditorService As IWindowsFormsEditorService = Nothing
        Private _K2Page As Object


#Region "SmartForms events"

        Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
            If Not Context Is Nothing AndAlso Not Context.Instance Is Nothing Then
                Return UITypeEditorEditStyle.Modal
            End If
            Return MyBase.GetEditStyle(Context)
        End Function

        Public Overrides Function EditValue(ByVal Context As ITypeDescriptorContext, ByVal Provider As IServiceProvider, ByVal Value As Object) As Object

            Dim FieldObject As K2Studio.DataField

            Dim ReturnValue As String = CStr(Value)

            If Not Context Is Nothing AndAlso Not Context.Instance Is Nothing AndAlso Not Provider Is Nothing Then

                Try
                    EditorService = CType(Provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
                    If EditorService IsNot Nothing Then
                        Using PropertyBindingsDialog As New frmSPSSitePropertyBindings
                        _K2Page = Nothing
                        For Each lComponent As Object In Context.Container.Components
                            If TypeOf lComponent Is K2SmartForm Then
                                _K2Page = lComponent
                                Exit For
                            End If
                        Next
                        If Not _K2Page Is Nothing Then
                            PropertyBindingsDialog.ParentPage = CType(_K2Page, K2SmartForm)
                            PropertyBindingsDialog.Value = CStr(Context.PropertyDescriptor.GetValue(Context.Instance))
                            PropertyBindingsDialog.SharePointServer = CStr(Context.Instance.DocumentLibraryServer)
                            PropertyBindingsDialog.hasFolio = False
                            Dim dlgResult As DialogResult = EditorService.ShowDialog(PropertyBindingsDialog)
                            If dlgResult = DialogResult.OK Then
                                ReturnValue = PropertyBindingsDialog.Value
                            End If
                        End If
                        End Using
                    End If
                Finally
                    EditorService = Nothing
                End Try
            End If

            If FieldObject IsNot Nothing Then
                FieldObject = Nothing
            End If
            Return ReturnValue
        End Function

#End Region

    End Class

#End Region


End Namespace
