' Hosts a tree-based property dialog in which callers build the tree with AddRootNode and then
' AddPage, which attaches a page object to each child node under the current selection. On load,
' the tree expands and the first child of the selected root is selected. That selection raises
' AfterSelect, which uses SelectNode to get the node's UserControl and show it in Panel1.
' BeforeSelect refuses to leave a page whose object fails Validate. Save walks the child nodes,
' validating and saving each object, and both OK and Apply call it, with OK closing only on
' success.
Option Explicit On 
Imports System.Windows.Forms
Imports System.IO

Public Class PropSheet

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Node whose page is currently shown; AfterSelect resets its images to 0 before moving on, and
    ''' BeforeSelect validates its Tag.
    ''' </summary>
    Public i_MselectedNode As TreeNode
    Public m_Obj() As Object
    Public m_count As Integer
    Public b_MouseDown As Boolean = True
    Public b_selectNext As Object = True
    ''' <summary>
    ''' Receives this form in its m_PS during Load.
    ''' </summary>
    Public pc As New ParentClass


    Private Sub PropSheet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Cursor = Cursors.WaitCursor
            K2Tree.ExpandAll()

            ' Load relies on AddRootNode and AddPage having run, so SelectedNode is the last root
            ' added; if there is none, the failure is swallowed below after resetting the cursor.
            ' Moving to its first child raises AfterSelect, which shows that page.
            If Not K2Tree.SelectedNode.FirstNode Is Nothing Then
                K2Tree.SelectedNode = K2Tree.SelectedNode.FirstNode
            End If
            K2Tree.ImageList = ImageList1
            ' Must follow the move to a child, because setParentNodeImage reads the selection's
            ' Parent, which is Nothing for a root.
            Me.setParentNodeImage()
            pc.m_PS = Me
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' Selecting the new root makes following AddPage calls nest under it.
    ''' </summary>
    Public Function AddRootNode(ByVal name As String) As TreeNode
        Dim Node As TreeNode = K2Tree.Nodes.Add(name)
        K2Tree.SelectedNode = Node
        Return Node
    End Function

    ''' <summary>
    ''' Adds under whatever node is selected; the Tag object is later called late-bound for
    ''' GetControl, Validate and Save.
    ''' </summary>
    Public Function AddPage(ByVal name As String, ByVal obj As Object) As TreeNode
        Dim Node As TreeNode = K2Tree.SelectedNode.Nodes.Add(name)
        Node.Tag = obj
        Return Node
    End Function

    Private Sub setParentNodeImage()
        Dim n As TreeNode = K2Tree.SelectedNode.Parent
        ' Image 1 marks the group holding the selected page.
        n.ImageIndex = 1
        n.SelectedImageIndex = 1
    End Sub


    Private Sub K2Tree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles K2Tree.AfterSelect

        Dim tn As TreeNode = K2Tree.SelectedNode
        ' Root nodes only group pages, so selecting one leaves the panel as it is.
        If tn.Parent Is Nothing Then Exit Sub

        Dim ucc As Object
        Dim ucPage As System.Windows.Forms.UserControl
        If Not i_MselectedNode Is Nothing Then
            i_MselectedNode.ImageIndex = 0
            i_MselectedNode.SelectedImageIndex = 0

            ' Hides every control in the panel, not only the last page, since pages remain in
            ' Panel1 once added.
            For Each ucc In Panel1.Controls
                ucc.Visible = False
            Next
        End If

        i_MselectedNode = tn
        ' Image 2 marks the page being shown; 0 is used for pages not shown.
        i_MselectedNode.ImageIndex = 2
        i_MselectedNode.SelectedImageIndex = 2

        ucPage = SelectNode(ucc)

        ucPage.Visible = True
    End Sub

    ''' <summary>
    ''' Reuses the placeholder already in the panel so repeated empty selections do not pile up new
    ''' ones; a new one is made only when none exists yet.
    ''' </summary>
    Private Function GetNothingControl() As NothingControl
        For Each c As Control In Panel1.Controls
            If TypeOf c Is NothingControl Then Return CType(c, NothingControl)
        Next
        Return New NothingControl()
    End Function

    ''' <summary>
    ''' Resolves the selected node to a control: the Tag's GetControl result, or the placeholder
    ''' when the Tag is Nothing or GetControl returns Nothing. The Tag is also written back through
    ''' obj.
    ''' </summary>
    Function SelectNode(ByRef obj As Object) As System.Windows.Forms.UserControl
        Dim OtherControl As NothingControl = GetNothingControl()
        Dim oTag As Object
        Dim ucPage As UserControl

        If Not K2Tree.SelectedNode Is Nothing Then
            oTag = K2Tree.SelectedNode.Tag
            obj = oTag

            If oTag Is Nothing Then
                ucPage = OtherControl
                Panel1.Controls.Add(ucPage)
            Else
                ucPage = CType(oTag.GetControl(), System.Windows.Forms.UserControl)
                If Not ucPage Is Nothing Then
                    Panel1.Controls.Add(ucPage)
                Else
                    ucPage = OtherControl
                    Panel1.Controls.Add(OtherControl)
                End If
            End If

        End If

        SelectNode = ucPage

    End Function

    ''' <summary>
    ''' Stops at the first object whose Validate returns False or whose Validate or Save throws
    ''' (message shown), returning False; objects before it stay saved. For pages A, B, C where B
    ''' fails, A is saved, False is returned and C is not touched. Root-node Tags are never read.
    ''' </summary>
    Function Save() As Boolean

        Try
            Me.Cursor = Cursors.WaitCursor

            Dim nParentNode As New TreeNode
            Dim nChildNode As New TreeNode
            Dim obj As Object

            For Each nParentNode In K2Tree.Nodes
                For Each nChildNode In nParentNode.Nodes
                    Try

                        obj = nChildNode.Tag
                        If Not obj Is Nothing Then
                            Try
                                If obj.Validate() Then
                                    obj.Save()
                                Else
                                    Me.Cursor = Cursors.Default
                                    Return False
                                End If
                            Catch ex As Exception
                                Me.Cursor = Cursors.Default
                                MsgBox(ex.Message)
                                Return False
                            End Try
                        End If
                    Catch ex As Exception
                        ' Shows the message and goes on to the next node rather than stopping.
                        Me.Cursor = Cursors.Default
                        MsgBox(ex.Message)
                    End Try

                Next
            Next
            Me.Cursor = Cursors.Default

            Return True

        Catch ex As Exception
            ' The function then ends without Return, so the result is the Boolean default, False.
            Me.Cursor = Cursors.Default
        End Try

    End Function

    Private Sub OK_cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_cmd.Click
        Try
            ' The dialog stays open after a failed Save so the offending page can be corrected.
            If Save() Then
                Me.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Cancel_cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_cmd.Click
        Me.Close()
    End Sub


    Private Function GetControlFromTemplate(ByVal obj As Object) As System.Windows.Forms.UserControl
        ' A result that is not a UserControl makes CType throw InvalidCastException.
        Dim ctrl As System.Windows.Forms.UserControl = CType(obj.GetControl(), System.Windows.Forms.UserControl)
        Return ctrl
    End Function

    ''' <summary>
    ''' Returns a new instance of the type whose full name matches the template's Type exactly
    ''' (StrComp defaults to binary, case-sensitive comparison), or Nothing when the template is
    ''' Nothing, no type matches, or construction fails. Failures from LoadFrom or GetTypes are not
    ''' caught here and reach the caller.
    ''' </summary>
    Function InstantiateObjectFromTemplate(ByVal template As K2Studio.PropertyTemplate, ByVal name As String) As Object

        'adding the page link from template
        Dim OtherControl As NothingControl = New NothingControl()
        Dim objectName As String
        Dim obj As Object
        Dim s As String
        Dim k As Integer


        If Not template Is Nothing Then
            Dim tmpName As String = CType(template, K2Studio.IPropertyTemplate).AssemblyPath
            ' A relative path is taken from the folder holding ixreno.dll. For example,
            ' "C:\App\IxreNo.dll" and "Pages\P.dll" give "c:\app\Pages\P.dll", with the prefix
            ' lowercased.
            If Not System.IO.Path.IsPathRooted(tmpName) Then
                s = System.Reflection.Assembly.GetExecutingAssembly().Location
                s = s.ToLower
                ' If the lowercased path lacks that name, k is -1 and Substring throws
                ' ArgumentOutOfRangeException.
                k = s.IndexOf("ixreno.dll")
                s = s.Substring(0, k)
                tmpName = s & tmpName
            End If
            Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(tmpName)
            Dim types() As System.Type = asm.GetTypes()
            Dim i As Integer
            Dim tmp As String = CType(template, K2Studio.IPropertyTemplate).Type
            Dim t As String

            For i = 0 To types.Length - 1
                t = types(i).FullName
                If (StrComp(t, tmp) = 0) Then
                    Try
                        Try
                            obj = System.Activator.CreateInstance(types(i))
                        Catch excp As System.Exception
                            ' Activator wraps constructor exceptions, so the inner exception
                            ' carries the real message.
                            If excp.InnerException Is Nothing Then
                                MsgBox(excp.Message)
                            Else
                                MsgBox(excp.InnerException.Message)
                            End If
                        End Try

                    Catch excp As System.Exception
                    End Try

                    ' A failed construction leaves obj Nothing, which ends the search and returns
                    ' Nothing.
                    If obj Is Nothing Then
                        Exit For
                    End If
                    Return obj
                End If
            Next

        End If
        Return Nothing

    End Function

    Private Sub K2Tree_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles K2Tree.MouseDown
        Dim tn As TreeNode = K2Tree.GetNodeAt(e.X, e.Y)
        ' Clicking a page selects it; clicking a group toggles its expansion instead of selecting
        ' it.
        If Not tn Is Nothing Then
            If Not tn.Parent Is Nothing Then
                tn.ImageIndex = 0
                tn.SelectedImageIndex = 2
                Try
                    ' The empty catch absorbs any exception thrown while the selection changes.
                    K2Tree.SelectedNode = tn
                Catch
                    'do nothing
                End Try
            ElseIf tn.IsExpanded = True Then
                tn.Collapse()
            Else
                tn.Expand()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Leaving the shown page requires its object's Validate to pass; otherwise Cancel keeps the
    ''' selection and focus returns to the tree. With no page shown yet or a Tag of Nothing,
    ''' selection proceeds.
    ''' </summary>
    Private Sub K2Tree_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles K2Tree.BeforeSelect
        Dim obj As Object = New Object()
        If Not i_MselectedNode Is Nothing Then
            If i_MselectedNode Is K2Tree.SelectedNode Then

                obj = i_MselectedNode.Tag
                If Not obj Is Nothing Then
                    If obj.Validate() Then
                        e.Cancel = False ' must be explicit
                    Else
                        K2Tree.Select()
                        e.Cancel = True
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub Help_cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Help_cmd.Click
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim s As String = asm.Location
        ' Gives the folder of this assembly, e.g. "C:\App" from "C:\App\IxreNo.dll". The manual is
        ' then looked for in the sibling Help folder.
        Dim n As Integer = s.LastIndexOf("\")
        s = s.Substring(0, n)

        Try
            ' hh opens the compiled help file in the HTML Help viewer; errors from Shell are
            ' ignored.
            s = "hh " & s & "\..\Help\K22003.chm"
            Shell(s, AppWinStyle.MaximizedFocus)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        Try
            ' Saves without closing, and the result is not used, so the dialog stays open either
            ' way.
            If Save() Then
            End If
        Catch Excep As System.Exception
            MsgBox(Excep.Message)
        End Try
    End Sub
End Class
