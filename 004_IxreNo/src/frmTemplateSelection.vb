Option Strict Off
Option Explicit On 
Public Class frmTemplateSelection

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Keyed by object name; each item is itself a Collection of that object's template names.
    ''' </summary>
    Public m_ObjTemplateCollection As New Collection        'K2.netStudio Object  collection
    ''' <summary>
    ''' Keyed by object name, holding the latest template the user picked. It is filled even if the
    ''' user cancels, so callers must check DialogResult first.
    ''' </summary>
    Public m_SaveCollection As New Collection               'saves selected Template for lines
    ''' <summary>
    ''' Only read here, to restore an object's earlier choice when it is shown again.
    ''' </summary>
    Public m_SelectedTemplateColl As New Collection         'collection with selected templates for Cases+Services
    ''' <summary>
    ''' True while the template list is refilled for another object, so the next template change
    ''' restores instead of saving.
    ''' </summary>
    Private bObjCanged As Boolean = False

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub frmTemplateSelection_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Throws if cmbObjName has no items; it must be filled before the form is shown.
        If cmbObjName.SelectedIndex = -1 Then
            cmbObjName.SelectedIndex = 0
        End If
        bObjCanged = True
        FillTemplatesList()

    End Sub


    '*********************************************************************
    '*** Of every K2.netStudio object that can have custom properties,***
    '*** The name and its different templates are stored in a           ***
    '*** Collection  m_TempalteCollection() holds these templates       ***
    '*** this routine fills the combobox with the appropriate templates ***
    '*** per selected object in cmbProcObject                           ***
    '*** the templates itself are stored in another collection          **
    '*********************************************************************
    Private Sub FillTemplatesList()
        Dim collObjTempl As New Collection          'collects different templates for select object
        Dim i As Integer

        cmbTemplates.Items.Clear()
        Dim strObjName As String = cmbObjName.SelectedItem

        Try
            ' A missing key or a non-Collection value throws and is swallowed, leaving the
            ' template list empty.
            collObjTempl = m_ObjTemplateCollection.Item(strObjName)     'see if we have templates for selected object

            ' VB Collections are 1-based.
            For i = 1 To collObjTempl.Count
                cmbTemplates.Items.Add(collObjTempl.Item(i))
            Next
        Catch ex As Exception
        End Try

        ' Selecting index 0 raises cmbTemplates_SelectedIndexChanged while bObjCanged is still
        ' True.
        If cmbTemplates.SelectedIndex = -1 And cmbTemplates.Items.Count >= 1 Then
            cmbTemplates.SelectedIndex = 0
        End If
    End Sub

    Private Sub cmbObjName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbObjName.SelectedIndexChanged
        bObjCanged = True
        FillTemplatesList()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' No Close here: setting DialogResult closes a form shown with ShowDialog.
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    '**********************************************************
    '*** if templates are selected by the user, they are 
    '*** first chekced according to K2.netStudio rules.
    '*** Selections are stored temporarily in a collection
    '*** until the user finishes the selections and clicks
    '*** on OK - only then they are handed back to the client
    '**********************************************************
    Private Sub cmbTemplates_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTemplates.SelectedIndexChanged

        Dim collObjColl As Collection = New Collection
        Dim strObjName As String

        strObjName = CType(cmbObjName.SelectedItem, String)
        Dim selItem As String
        If bObjCanged Then                               'if object has changed, try to take the existing template
            Try
                selItem = m_SelectedTemplateColl.Item(strObjName)
                ' This re-raises the handler with bObjCanged still True, so a restore never writes
                ' to m_SaveCollection.
                cmbTemplates.SelectedItem = selItem
            Catch ex As Exception            'otherwise take the current selection
                selItem = cmbTemplates.SelectedItem
            End Try
        Else
            selItem = cmbTemplates.SelectedItem
            Try
                ' Add throws when the key exists; the catch replaces the entry, so each object
                ' keeps one template.
                m_SaveCollection.Add(selItem, strObjName)   'save selected template with according object
            Catch
                m_SaveCollection.Remove(strObjName)
                m_SaveCollection.Add(selItem, strObjName)   'save selected template with according object
            End Try
        End If
        ' Cleared so later picks on the same object are saved.
        bObjCanged = False
    End Sub

End Class
