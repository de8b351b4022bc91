' Runs a four-page data field import wizard inside this form, driven by a template controller that
' owns the Back, Next and Cancel buttons. Either constructor records the current process, and the
' activity when one is given, and builds one import object. On load, that same object is handed to
' both selection pages, and the pages are registered and the controller started. Controller events
' then copy checkbox choices into the import object as the user leaves pages 1 and 2. Finish
' closes the form with OK.
Imports K2Studio

Public Class DataFieldImportParent
    ''' <summary>
    ''' Declared WithEvents so the controller's ClickCancel, ClickFinish, ValidationFailed and
    ''' ClickNext events reach the handlers below.
    ''' </summary>
    Private WithEvents oController As New TemplateController.Controller
    Private oWizardItem1 As DataFieldImportSelectProcAct
    Private oWizardItem2 As New DataFieldImportSelectDataFields
    Private oSummary As New DataFieldImportSummary
    Private oWelcome As New DataFieldImportWelcome
    ''' <summary>
    ''' The same instance is given to both selection pages, so choices made on either page
    ''' accumulate here.
    ''' </summary>
    Public oDataImport As DataFieldImportObject
    Private oCurrentProcess As K2Studio.Process
    ''' <summary>
    ''' Stays Nothing when the process constructor is used.
    ''' </summary>
    Private oCurrentActivity As K2Studio.Activity

    Public Sub New(ByVal oProcess As K2Studio.Process, ByVal ImportType As DataFieldImportObject.DataImportType, ByVal FromDataBrowser As Boolean, Optional ByVal oListView As System.Windows.Forms.ListView = Nothing)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        oCurrentProcess = oProcess
        oWizardItem1 = New DataFieldImportSelectProcAct(oCurrentProcess)
        oDataImport = New DataFieldImportObject(oProcess, ImportType, FromDataBrowser, oListView)
    End Sub

    Public Sub New(ByVal oActivity As K2Studio.Activity, ByVal ImportType As DataFieldImportObject.DataImportType, ByVal FromDataBrowser As Boolean, Optional ByVal oListView As System.Windows.Forms.ListView = Nothing)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The activity's owning process is read through IActivity so the selection page is built
        ' for that process.
        oCurrentProcess = CType(oActivity, K2Studio.IActivity).Process
        oCurrentActivity = oActivity
        oWizardItem1 = New DataFieldImportSelectProcAct(oCurrentProcess)
        oDataImport = New DataFieldImportObject(oActivity, ImportType, FromDataBrowser, oListView)
    End Sub

    Private Sub InfoPathParent_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitializeParentForm()
    End Sub

    Public Function InitializeParentForm()
        Try
            oController.ContainerForm = Me
            oController.CancelButton = Me.cmdCancel
            oController.NextButton = Me.cmdNext
            oController.BackButton = Me.cmdBack
            ' Pages start one pixel below PictureBox2's height.
            oController.TemplateItemTop = PictureBox2.Height + 1
            oController.TemplateItemLeft = 0
            oController.Title = "K2.net Data Field Import Wizard"
            oWizardItem1.oDataImport = oDataImport
            oWizardItem2.oDataImport = oDataImport
            ' Adding order fixes page order and the zero-based indexes seen in ClickNext: 0 is the
            ' welcome page, 1 is process or activity selection, 2 is field selection and 3 is the
            ' summary.
            oController.TemplateItems.Add(oWelcome)
            oController.TemplateItems.Add(oWizardItem1)
            oController.TemplateItems.Add(oWizardItem2)
            oController.TemplateItems.Add(oSummary)

            oController.Start()
            Me.Refresh()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Function

    ''' <summary>
    ''' cancel is ByRef: True keeps the wizard open, False lets the cancel go ahead.
    ''' </summary>
    Private Sub oController_ClickCancel(ByRef cancel As Boolean) Handles oController.ClickCancel
        Dim iReturn As Integer = MsgBox("Are you sure you want to cancel this Wizard?", Microsoft.VisualBasic.MsgBoxStyle.YesNo, "K2.net Studio")
        If iReturn = Microsoft.VisualBasic.MsgBoxResult.Yes Then
            cancel = False
        Else
            cancel = True
        End If
    End Sub

    Private Sub oController_ClickFinish() Handles oController.ClickFinish
        Try
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
        ' Finish closes the dialog with OK.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub oController_ValidationFailed(ByVal Index As Integer, ByVal ErrorMessage As String) Handles oController.ValidationFailed

        ' Blank or whitespace-only messages are not shown, so a failed validation can pass without
        ' a prompt.
        If (ErrorMessage.Trim.Length) > 0 Then
            MsgBox(ErrorMessage, MsgBoxStyle.Information, "K2.net Studio")
        End If
    End Sub

    Private Sub oController_ClickNext(ByVal Index As Integer) Handles oController.ClickNext
        If Index = 1 Then
            ' update values 

            oDataImport.UseActivityFields = oWizardItem1.chkUseActData.Checked
            'Modify change on data Import object
            If oWizardItem1.SomethingChanged Then
                oWizardItem2.PopulateTreeView()
                oWizardItem1.SomethingChanged = False
            End If
            ' XML field imports hide the option to copy initial values.
            If oDataImport.ImportType = DataFieldImportObject.DataImportType.XMLFields Then
                oWizardItem2.chkCopyInitialValues.Visible = False
            Else
                oWizardItem2.chkCopyInitialValues.Visible = True
            End If

        ElseIf Index = 2 Then
            ' update values     

            If oDataImport.ImportType <> DataFieldImportObject.DataImportType.XMLFields Then

                ' Read only for non-XML imports, matching the hidden checkbox, so
                ' CopyInitialValues is left untouched for XML imports.
                oDataImport.CopyInitialValues = oWizardItem2.chkCopyInitialValues.Checked

            End If
        End If

    End Sub

End Class
