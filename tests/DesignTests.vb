' The smart-form design-time editors, called the way the property grid calls them, over the form
' designer stand-in's sample page.
<Collection("WinForms")>
Public Class DesignTests

    ' The property grid's part for one property: the context the editor reads and its editor service. A dropped-down
    ' list is read and Pick chosen in it; a dialog is shown, noted and closed with Cancel.
    Private Class GridEntry
        Implements ITypeDescriptorContext, IWindowsFormsEditorService
        ''' <summary>
        ''' Container reads Component.Site, so the component must be sited. Every component on the
        ''' sample page found through its container is sited.
        ''' </summary>
        Private ReadOnly Component As IComponent
        Private ReadOnly Prop As PropertyDescriptor
        ''' <summary>
        ''' DropDownControl selects this value in the editor's list. When it is not among the items,
        ''' as with the empty list in the column-list test, it cannot be the selected item.
        ''' </summary>
        Public Pick As String
        ''' <summary>
        ''' The text of every item the drop-down showed, in list order. The tests compare it with
        ''' expected arrays.
        ''' </summary>
        Public ReadOnly Listed As New List(Of String)
        ''' <summary>
        ''' Type names of the dialogs that were still visible after showing, collected across every
        ''' ShowDialog call on this entry.
        ''' </summary>
        Public ReadOnly Opened As New List(Of String)

        Public Sub New(ByVal Component As IComponent, ByVal Name As String)
            Me.Component = Component
            ' The descriptor is looked up by property name. An unknown name yields Nothing, and
            ' Edit then fails on Prop.
            Prop = TypeDescriptor.GetProperties(Component)(Name)
        End Sub

        ' Opens the property's editor and stores what it returns, as the grid does.
        Public Sub Edit()
            ' The editor must have a real edit style, so the test fails for a property with no
            ' editor instead of passing by doing nothing. GridEntry is passed both as the context
            ' and as the service provider, so the editor's request for a service comes back to
            ' GetService below. What EditValue returns is written back into the component, the
            ' same way the grid writes it back.
            Dim Editor As UITypeEditor = CType(Prop.GetEditor(GetType(UITypeEditor)), UITypeEditor)
            Assert.NotEqual(UITypeEditorEditStyle.None, Editor.GetEditStyle(Me))
            Prop.SetValue(Component, Editor.EditValue(Me, Me, Prop.GetValue(Component)))
        End Sub

        Public ReadOnly Property Container As IContainer Implements ITypeDescriptorContext.Container
            Get
                Return Component.Site.Container
            End Get
        End Property
        Public ReadOnly Property Instance As Object Implements ITypeDescriptorContext.Instance
            Get
                Return Component
            End Get
        End Property
        Public ReadOnly Property PropertyDescriptor As PropertyDescriptor Implements ITypeDescriptorContext.PropertyDescriptor
            Get
                Return Prop
            End Get
        End Property
        ''' <summary>
        ''' Always True, so no edit is ever vetoed.
        ''' </summary>
        Public Function OnComponentChanging() As Boolean Implements ITypeDescriptorContext.OnComponentChanging
            Return True
        End Function
        Public Sub OnComponentChanged() Implements ITypeDescriptorContext.OnComponentChanged
        End Sub
        ''' <summary>
        ''' Only the editor service is served. Every other service type gets Nothing.
        ''' </summary>
        Public Function GetService(ByVal ServiceType As Type) As Object Implements IServiceProvider.GetService
            If ServiceType Is GetType(IWindowsFormsEditorService) Then Return Me
            Return Nothing
        End Function

        ''' <summary>
        ''' The cast assumes the editor drops down a ListBox. The items are copied before the
        ''' selection is set, so Listed holds the whole list whatever Pick is.
        ''' </summary>
        Public Sub DropDownControl(ByVal Control As Control) Implements IWindowsFormsEditorService.DropDownControl
            Dim List As ListBox = CType(Control, ListBox)
            For Each Item As Object In List.Items
                Listed.Add(CStr(Item))
            Next
            List.SelectedItem = Pick
        End Sub
        Public Sub CloseDropDown() Implements IWindowsFormsEditorService.CloseDropDown
        End Sub
        Public Function ShowDialog(ByVal Dialog As Form) As DialogResult Implements IWindowsFormsEditorService.ShowDialog
            Using Dialog
                ' Shown modeless rather than modal, so the test is not blocked waiting for a user.
                ' DoEvents lets the form's load handling run before Visible is checked, so a form
                ' that closes itself while loading is not recorded.
                Dialog.Show()
                Application.DoEvents()
                If Dialog.Visible Then Opened.Add(Dialog.GetType.Name)
                Dialog.Close()
            End Using
            ' Cancel is returned every time, the result a user gets by closing the dialog without
            ' choosing.
            Return DialogResult.Cancel
        End Function
    End Class

    ''' <summary>
    ''' Builds an entry for one control's property on the page and runs its editor. Pick is set
    ''' before Edit because DropDownControl reads it while EditValue is running.
    ''' </summary>
    Private Function Edit(ByVal Page As K2SmartForm, ByVal Id As String, ByVal Name As String, Optional ByVal Pick As String = Nothing) As GridEntry
        Dim Entry As New GridEntry(Designer.Find(Page.Site.Container, Id), Name)
        Entry.Pick = Pick
        Entry.Edit()
        Return Entry
    End Function

    <Fact>
    Public Sub PageControlEditors_ListThePagesControls_AndSetTheChosenOne()
        Dim Page As K2SmartForm = Designer.SamplePage()
        Dim Total As K2GridFormula = CType(Designer.Find(Page.Site.Container, "frmTotal"), K2GridFormula)
        Dim GotoButton As K2GotoButton = CType(Designer.Find(Page.Site.Container, "btnGoto"), K2GotoButton)
        Dim Redirect As K2RedirectButton = CType(Designer.Find(Page.Site.Container, "btnRedirect"), K2RedirectButton)

        ' The grid sits inside a panel.
        Assert.Equal(New String() {"grdLines"}, Edit(Page, "frmTotal", "GridName", "grdLines").Listed)
        Assert.Equal("grdLines", Total.GridName)
        ' The column list comes from the grid that GridName names, and GridName was set by the
        ' edit just before. So these two edits must stay in this order.
        Assert.Equal(New String() {"Item", "Amount"}, Edit(Page, "frmTotal", "ColumnName", "Amount").Listed)
        Assert.Equal("Amount", Total.ColumnName)
        Assert.Equal(New String() {"ddlGoto"}, Edit(Page, "btnGoto", "GotoDropDownName", "ddlGoto").Listed)
        Assert.Equal("ddlGoto", GotoButton.GotoDropDownName)
        Assert.Equal(New String() {"txtCustomer", "txtReference", "txtRedirectUser"}, Edit(Page, "btnRedirect", "RedirectTextBoxName", "txtRedirectUser").Listed)
        Assert.Equal("txtRedirectUser", Redirect.RedirectTextBoxName)
    End Sub

    <Fact>
    Public Sub GridColumnList_FollowsGridName_MatchedInAnyCase_NothingChosenKeepsTheValue()
        Dim Page As K2SmartForm = Designer.SamplePage()
        Dim Total As K2GridFormula = CType(Designer.Find(Page.Site.Container, "frmTotal"), K2GridFormula)
        ' An upper-case name still lists grdLines' columns, so the grid lookup ignores case.
        Total.GridName = "GRDLINES"
        Assert.Equal(New String() {"Item", "Amount"}, Edit(Page, "frmTotal", "ColumnName", "Item").Listed)
        Assert.Equal("Item", Total.ColumnName)
        ' A name that matches no grid gives an empty list. No item can be chosen, and ColumnName
        ' keeps "Item" from the edit before.
        Total.GridName = "grdNone"
        Assert.Empty(Edit(Page, "frmTotal", "ColumnName", "Item").Listed)
        Assert.Equal("Item", Total.ColumnName)
    End Sub

    ' Without the studio (it is found over COM) the dialogs list nothing; each must still open.
    <Fact>
    Public Sub EachDialogOpens()
        Dim Page As K2SmartForm = Designer.SamplePage()
        Dim Opened As New List(Of String)
        ' Each pair is a control id and a property name whose editor opens one dialog. Together
        ' the pairs yield the first eight names asserted below, in the same order.
        For Each Item As String() In New String()() { _
                New String() {"ClientPage", "Process"}, New String() {"ClientPage", "Activity"}, _
                New String() {"txtCustomer", "DataField"}, New String() {"txtReference", "DataXPath"}, _
                New String() {"docFiles", "AttachedDocuments"}, New String() {"docFiles", "SharePointServer"}, _
                New String() {"docFiles", "DocumentLibrary"}, New String() {"ddlGoto", "ActivityList"}}
            Opened.AddRange(Edit(Page, Item(0), Item(1)).Opened)
        Next
        ' frmActivity opens it for a chosen activity when "Create New Client Event" is ticked.
        Using CreateEvent As New frmCreateEvent
            CreateEvent.Show()
            Application.DoEvents()
            If CreateEvent.Visible Then Opened.Add(CreateEvent.GetType.Name)
        End Using
        ' One dialog name for each pair, in loop order, then frmCreateEvent. A dialog that did not
        ' stay visible would be missing and would shift every later name.
        Assert.Equal(New String() {"frmProcess", "frmActivity", "frmData", "frmXMLSchemaBrowser", "frmDocAttachData", _
            "frmPropertyBindings", "frmSPSSitePropertyBindings", "frmSelectGotoActivities", "frmCreateEvent"}, Opened)
    End Sub
End Class
