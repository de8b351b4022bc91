' Gives a button that saves the form's data when clicked and may then navigate. OnClick raises the
' normal Click event and asks the hosting K2SmartForm page to save, passing this button. Only on
' success does it call OnAfterClick, which raises AfterClick and then closes or redirects
' according to AfterClickAction.
Imports System
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.ComponentModel
Imports System.Drawing.Design
<DefaultProperty("RedirectTextBoxName"), ToolboxData("<K2:K2RedirectButton runat=server></K2:K2RedirectButton>")> Public Class K2RedirectButton
    Inherits Button

    Public Event AfterClick(ByVal sender As Object, ByVal e As EventArgs)

#Region "Property Variables"
    Private _afterClickAction As K2Enum.K2ButtonAfterClickAction
    Private _redirectURL As String
    Private _redirectTextBoxName As String
    ''' <summary>
    ''' Set on entry to OnClick and cleared at its end, so a nested click during processing returns
    ''' at once.
    ''' </summary>
    Private hasrun As Boolean
#End Region

#Region "Properties"
    <Bindable(False), Category("K2"), DefaultValue(GetType(K2Enum.K2ButtonAfterClickAction), "0")> _
    Public Property AfterClickAction() As K2Enum.K2ButtonAfterClickAction
        Get
            Me._afterClickAction = CType(Me.ViewState("AfterClickAction"), K2Enum.K2ButtonAfterClickAction)

            Return Me._afterClickAction
        End Get

        Set(ByVal Value As K2Enum.K2ButtonAfterClickAction)
            Me._afterClickAction = Value
            Me.ViewState("AfterClickAction") = Me._afterClickAction
        End Set
    End Property

    <Bindable(False), Category("K2"), DefaultValue("")> _
    Public Property RedirectURL() As String
        Get
            Me._redirectURL = CStr(Me.ViewState("RedirectURL"))

            Return Me._redirectURL
        End Get

        Set(ByVal Value As String)
            Me._redirectURL = Value
            Me.ViewState("RedirectURL") = Me._redirectURL
        End Set
    End Property

    <Bindable(False), Category("K2"), DefaultValue("")> _
    <Editor(GetType(Design.K2TextboxNameTypeEditor), GetType(UITypeEditor))> _
    Public Property RedirectTextBoxName() As String
        Get
            Me._redirectTextBoxName = CStr(Me.ViewState("RedirectTextBoxName"))

            Return Me._redirectTextBoxName
        End Get

        Set(ByVal Value As String)
            Me._redirectTextBoxName = Value
            Me.ViewState("RedirectTextBoxName") = Me._redirectTextBoxName
        End Set
    End Property
#End Region

#Region "Constructor"
#End Region

#Region "Overrides"
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        If hasrun Then
            Return
        End If
        hasrun = True
        MyBase.OnClick(e)
        Dim success As Boolean

        ' On any other page type success stays False, so neither AfterClick nor navigation
        ' happens.
        If TypeOf Me.Page Is K2SmartForm Then
            Dim myPage As K2SmartForm
            myPage = CType(Me.Page, K2SmartForm)
            success = myPage.SaveData(K2Enum.K2SaveType.RedirectButton, Me)
        End If

        If success Then
            OnAfterClick(e)
        End If
        hasrun = False
    End Sub
#End Region

    Protected Overridable Sub OnAfterClick(ByVal e As EventArgs)
        RaiseEvent AfterClick(Me, e)
        ' Handlers run first because Response.Redirect with one argument ends the response.
        Select Case Me.AfterClickAction

            Case K2Enum.K2ButtonAfterClickAction.CloseBrowser
                ' Request.Path has no query string, so existing parameters are dropped and only
                ' closepage=true is sent.
                Me.Page.Response.Redirect(Me.Page.Request.Path + "?closepage=true")
            Case K2Enum.K2ButtonAfterClickAction.Redirect
                If Not Me.RedirectURL Is Nothing Then
                    If Me.RedirectURL.StartsWith("http://") = False AndAlso Me.RedirectURL.StartsWith("https://") = False Then Me.RedirectURL = "http://" + Me.RedirectURL
                    Me.Page.Response.Redirect(Me.RedirectURL)
                End If

        End Select
    End Sub
  End Class
