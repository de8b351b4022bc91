' Stand-in for the web form designer (the IDE's page designer), its part only: it sites a K2SmartForm page and
' a few of its controls in a design container, shows a PropertyGrid over the one named on the command line
' (the grid calls the controls' UITypeEditors) and, when the window closes, prints that one's K2 property values.
Public Class Designer

    Public Shared Function Main(ByVal Args() As String) As Integer
        Dim Page As K2SmartForm = SamplePage()
        Dim Chosen As IComponent = Nothing
        If Args.Length > 0 Then Chosen = Find(Page.Site.Container, Args(0))
        If Chosen Is Nothing Then
            Console.Error.WriteLine("usage: FormDesigner <control id or type>")
            For Each Component As IComponent In Page.Site.Container.Components
                Console.Error.WriteLine("  " & Component.Site.Name & " (" & Component.GetType.Name & ")")
            Next
            Return 1
        End If

        Dim Window As New Form
        Dim Grid As New PropertyGrid
        Window.Text = "Properties - " & Chosen.Site.Name
        Window.Size = New Drawing.Size(420, 600)
        Grid.Dock = DockStyle.Fill
        Grid.SelectedObject = Chosen
        Window.Controls.Add(Grid)
        Application.Run(Window)

        For Each Line As String In Values(Chosen)
            Console.WriteLine(Line)
        Next
        Return 0
    End Function

    ''' <summary>
    ''' The page as the designer loads it from its markup (the example client page's bindings), every control
    ''' sited in one container under its ID.
    ''' </summary>
    Public Shared Function SamplePage() As K2SmartForm
        Dim Design As New Container
        Dim Page As New K2SmartForm
        Page.Solution = "SmartFormsDemo"
        Page.Project = "SmartFormsDemo"
        Page.Process = "Order"
        Page.Activity = "Approve"
        Design.Add(Page, "ClientPage")

        Dim Customer As New K2TextBox
        Customer.DataField = "ProcData:Customer"
        Dim Reference As New K2TextBox
        Reference.DataField = "ProcXML:Order"
        Reference.DataXPath = "/Order/Reference"
        Dim RedirectUser As New K2TextBox
        Dim Details As New K2Panel
        Dim Lines As New K2DataGrid
        Lines.DataField = "ProcXML:Order"
        Lines.DataXPath = "/Order/Lines/Line"
        For Each Header As String In New String() {"Item", "Amount"}
            Dim Column As New System.Web.UI.WebControls.BoundColumn
            Column.DataField = Header
            Column.HeaderText = Header
            Lines.Columns.Add(Column)
        Next
        Dim Total As New K2GridFormula
        Total.DataField = "ProcData:Total"
        Dim GotoList As New K2GotoDropDown
        Dim GotoButton As New K2GotoButton
        Dim Redirect As New K2RedirectButton
        Dim Link As New K2Hyperlink
        Dim Files As New K2DocAttachment
        Files.AttachedDocuments = "ProcXML:Order"

        Dim Parent As System.Web.UI.Control
        For Each Item As Object() In New Object()() { _
                New Object() {"txtCustomer", Customer, Page}, New Object() {"txtReference", Reference, Page}, _
                New Object() {"txtRedirectUser", RedirectUser, Page}, New Object() {"pnlDetails", Details, Page}, _
                New Object() {"grdLines", Lines, Details}, New Object() {"frmTotal", Total, Page}, _
                New Object() {"ddlGoto", GotoList, Page}, New Object() {"btnGoto", GotoButton, Page}, _
                New Object() {"btnRedirect", Redirect, Page}, New Object() {"lnkDetails", Link, Page}, _
                New Object() {"docFiles", Files, Page}}
            Item(1).ID = Item(0)
            Parent = CType(Item(2), System.Web.UI.Control)
            Parent.Controls.Add(CType(Item(1), System.Web.UI.Control))
            Design.Add(CType(Item(1), IComponent), CStr(Item(0)))
        Next
        Return Page
    End Function

    ''' <summary>The sited component with this name, else the first of this type name.</summary>
    Public Shared Function Find(ByVal Design As IContainer, ByVal Name As String) As IComponent
        For Each Component As IComponent In Design.Components
            If String.Compare(Component.Site.Name, Name, True) = 0 Then Return Component
        Next
        For Each Component As IComponent In Design.Components
            If String.Compare(Component.GetType.Name, Name, True) = 0 Then Return Component
        Next
        Return Nothing
    End Function

    ''' <summary>The component's K2 properties as Name=Value lines, as the grid shows them.</summary>
    Public Shared Function Values(ByVal Component As IComponent) As List(Of String)
        Dim Lines As New List(Of String)
        For Each Prop As PropertyDescriptor In TypeDescriptor.GetProperties(Component).Sort()
            If Prop.Category = "K2" AndAlso Prop.IsBrowsable Then
                Lines.Add(Prop.Name & "=" & Prop.Converter.ConvertToString(Prop.GetValue(Component)))
            End If
        Next
        Return Lines
    End Function
End Class
