' Shows the fields of an import process as a checkable tree, so the user can pick which DataFields
' and XMLFields to import. PopulateTreeView reads oDataImport.ImportProcess and adds a process
' node. When activity fields are enabled it also adds an Activities branch, and it calls
' PopulateFields for the process and for each activity that has fields of the chosen import type.
' PopulateFields sorts names through a ComboBox and a name-keyed Hashtable, which are shared
' scratch state cleared for each section. IsValid, called through ITemplateItem, walks the tree
' for a checked field node and then defers to oDataImport.ValidateSelectedFields.
Imports System.DirectoryServices
Imports System.Runtime.InteropServices
Imports System.Drawing.Design
Imports K2Studio

Public Class DataFieldImportSelectDataFields
    Inherits System.Windows.Forms.UserControl
    Implements SourceCode.K2Utilities.TemplateController.ITemplateItem

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    ''' <summary>
    ''' Shared import settings assigned from outside. PopulateTreeView tolerates Nothing, but
    ''' PopulateFields and IsValid dereference it directly, so it must be set first.
    ''' </summary>
    Public oDataImport As DataFieldImportObject
    ''' <summary>
    ''' Scratch map from field name to field object, cleared at the start of each DataFields or
    ''' XMLFields section. Hashtable.Add throws on a repeated name, which ends that PopulateFields
    ''' call at its message box.
    ''' </summary>
    Private oTempHashTable As New Hashtable
    ''' <summary>
    ''' Used here only as a sorting buffer: PopulateTreeView sets Sorted, so names added to it come
    ''' back in alphabetical order.
    ''' </summary>
    Private oDropDown As New ComboBox

    Public Sub PopulateTreeView()
        trDataFields.Nodes.Clear()
        oDropDown.Sorted = True
        Try
            If Not IsNothing(oDataImport) AndAlso Not IsNothing(oDataImport.ImportProcess) Then
                Dim oNode As TreeNode
                Dim oActivityNode As TreeNode
                Dim iLoop As Integer
                Dim iCount As Integer

                oNode = trDataFields.Nodes.Add(oDataImport.ImportProcess.Name)
                ' The root is tagged with a string rather than a field, so ValidateNodes never
                ' counts it as a selection even when it is checked.
                oNode.Tag = "Process"
                oNode.ImageIndex = 0
                PopulateFields(oDataImport.ImportProcess, oNode)

                If oDataImport.UseActivityFields And oDataImport.ImportProcess.Activities.Count > 0 Then
                    oActivityNode = oNode.Nodes.Add("Activities")
                    oActivityNode.Tag = "Activities"
                    oActivityNode.ImageIndex = 4
                    For iLoop = 0 To oDataImport.ImportProcess.Activities.Count - 1
                        iCount = 0
                        ' Decides whether the activity gets a node. For BothFields the XmlFields
                        ' count is consulted only when there are no DataFields, so 0 data fields
                        ' and 2 XML fields gives 2 and the activity is still listed.
                        Select Case oDataImport.ImportType
                            Case DataFieldImportObject.DataImportType.DataFields
                                iCount = oDataImport.ImportProcess.Activities.Item(iLoop).DataFields.Count
                            Case DataFieldImportObject.DataImportType.XMLFields
                                iCount = oDataImport.ImportProcess.Activities.Item(iLoop).XmlFields.Count
                            Case DataFieldImportObject.DataImportType.BothFields
                                iCount = oDataImport.ImportProcess.Activities.Item(iLoop).DataFields.Count
                                If iCount = 0 Then iCount = oDataImport.ImportProcess.Activities.Item(iLoop).XmlFields.Count
                        End Select
                        If iCount > 0 Then
                            Dim oNode3 As TreeNode
                            oNode3 = oActivityNode.Nodes.Add(oDataImport.ImportProcess.Activities.Item(iLoop).Name)
                            ' The tag holds the Activity object itself, which ValidateNodes
                            ' ignores because it is neither a DataField nor an XmlField.
                            oNode3.Tag = oDataImport.ImportProcess.Activities.Item(iLoop)
                            oNode3.ImageIndex = 4
                            PopulateFields(oDataImport.ImportProcess.Activities.Item(iLoop), oNode3)
                        End If
                    Next
                    oActivityNode.Expand()
                End If
                oNode.Expand()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' oProcAct is late bound, so any object exposing DataFields and XmlFields collections works,
    ''' such as the process or an activity. Each section adds its grouping node under ParentNode
    ''' only when its collection is non-empty.
    ''' </summary>
    Public Sub PopulateFields(ByVal oProcAct As Object, ByVal ParentNode As System.Windows.Forms.TreeNode)
        Try
            Dim iLoop As Integer
            Dim oDataField As K2Studio.DataField
            Dim oChildNode As TreeNode
            Dim oXMLField As XmlField
            Dim oParentNode As TreeNode

            If oDataImport.ImportType = DataFieldImportObject.DataImportType.DataFields Or oDataImport.ImportType = DataFieldImportObject.DataImportType.BothFields Then
                oDropDown.Items.Clear()
                oTempHashTable.Clear()
                If oProcAct.DataFields.Count > 0 Then
                    Dim oSourceLinkDataFields As DataFields

                    oSourceLinkDataFields = oProcAct.DataFields

                    oParentNode = ParentNode.Nodes.Add("DataFields")
                    oParentNode.ImageIndex = 1
                    For iLoop = 0 To CInt(oProcAct.DataFields.Count - 1)
                        oDataField = CType(oSourceLinkDataFields.Item(iLoop), K2Studio.DataField)
                        If Not IsNothing(oDataField) Then
                            oDropDown.Items.Add(oDataField.Name)
                            oTempHashTable.Add(oDataField.Name, oDataField)
                        End If
                    Next
                    ' Reads the names back in sorted order and looks each one up in the Hashtable.
                    ' Fields named Zeta and Alpha become nodes Alpha then Zeta, each labelled with
                    ' GetK2DataTypeString of its type.
                    For iLoop = 0 To oDropDown.Items.Count - 1
                        oDataField = oTempHashTable.Item(oDropDown.Items(iLoop).ToString)
                        If Not IsNothing(oDataField) Then
                            oChildNode = oParentNode.Nodes.Add(oDataField.Name & " - " & GetK2DataTypeString(oDataField.Type))
                            oChildNode.Tag = oDataField
                            oChildNode.ImageIndex = 1
                        End If
                    Next
                    oParentNode.Expand()
                End If
            End If

            ' With BothFields both sections run, so the scratch buffers are cleared again here to
            ' keep data field names out of the XML list.
            If oDataImport.ImportType = DataFieldImportObject.DataImportType.XMLFields Or oDataImport.ImportType = DataFieldImportObject.DataImportType.BothFields Then
                oDropDown.Items.Clear()
                oTempHashTable.Clear()
                If oProcAct.XMLFields.Count > 0 Then

                    Dim oXmlFields As XmlFields

                    oParentNode = ParentNode.Nodes.Add("XMLFields")
                    oParentNode.ImageIndex = 2

                    oXmlFields = oProcAct.XmlFields
                    For iLoop = 0 To CInt(oXmlFields.Count) - 1
                        oXMLField = CType(oXmlFields.Item(iLoop), XmlField)
                        oDropDown.Items.Add(oXMLField.Name)
                        oTempHashTable.Add(oXMLField.Name, oXMLField)
                    Next
                    For iLoop = 0 To oDropDown.Items.Count - 1
                        oXMLField = oTempHashTable.Item(oDropDown.Items(iLoop).ToString)
                        If Not IsNothing(oXMLField) Then
                            oChildNode = oParentNode.Nodes.Add(oXMLField.Name)
                            oChildNode.Tag = oXMLField
                            oChildNode.ImageIndex = 3
                        End If
                    Next
                    oParentNode.Expand()
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' Expects the tree to be populated, since it starts from Nodes(0). ValidateNodes only ever
    ''' sets bChecked to True, so it must start False.
    ''' </summary>
    Public Function IsValid(ByRef ErrorMessage As String) As Boolean Implements SourceCode.K2Utilities.TemplateController.ITemplateItem.IsValid
        Dim bChecked As Boolean = False
        'return true if any nodes are checked, otherwise, return false 
        'with error message

        ValidateNodes(trDataFields.Nodes(0), bChecked)

        If Not bChecked Then
            ErrorMessage = "Please select at least one DataField or XMLField to continue."
            Return False
        Else
            ' A True result from ValidateSelectedFields is treated as a failure, leaving whatever
            ' message it wrote in ErrorMessage.
            If oDataImport.ValidateSelectedFields(trDataFields, ErrorMessage) Then
                Return False
            End If
            Return True
        End If
    End Function

    Public Overloads Property SkipMe() As Boolean Implements SourceCode.K2Utilities.TemplateController.ITemplateItem.SkipMe
        Get

        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property
    ''' <summary>
    ''' Passes the new check state to every descendant, so ticking a process, activity or grouping
    ''' node selects all the fields beneath it.
    ''' </summary>
    Private Sub trDataFields_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trDataFields.AfterCheck
        CheckUncheckNodes(e.Node, e.Node.Checked)
    End Sub
    Public Function CheckUncheckNodes(ByVal oParentNode As TreeNode, ByVal Checked As Boolean)
        'loop through all nodes in this parent node
        Dim oNode As TreeNode
        For Each oNode In oParentNode.Nodes
            oNode.Checked = Checked
            CheckUncheckNodes(oNode, Checked)
        Next
    End Function
    Public Function ValidateNodes(ByVal oParentNode As TreeNode, ByRef Checked As Boolean) As Boolean
        'loop through all nodes in this parent node until checked node in found
        If oParentNode.Checked AndAlso (TypeOf oParentNode.Tag Is K2Studio.DataField Or TypeOf oParentNode.Tag Is XmlField) Then
            Checked = True
            Return True
        End If

        Dim oNode As TreeNode
        For Each oNode In oParentNode.Nodes
            ValidateNodes(oNode, Checked)
        Next
    End Function

    Private Sub trDataFields_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trDataFields.AfterSelect
        ' Makes the highlighted node keep its own icon instead of the tree's default selected
        ' image.
        trDataFields.SelectedNode.SelectedImageIndex = trDataFields.SelectedNode.ImageIndex
    End Sub
End Class
