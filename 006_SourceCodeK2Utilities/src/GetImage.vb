''' <summary>
''' Returns the icon for each IconName value by loading a matching embedded resource file, creating
''' a new Icon object on every call, so each caller owns and should dispose what it receives.
''' </summary>
Public Class GetImage
    ''' <summary>
    ''' The numeric values are not in declaration order: for example, 6 is XMLField and 9 is
    ''' XML_Node, so stored or cast integers map by value, not by position.
    ''' </summary>
    Public Enum IconName
        Data = 0
        Directory = 1
        Directory_Folder_Child = 2
        Directory_Folder_Closed = 3
        Directory_Folder_Open = 4
        Properties = 5
        ''' <summary>
        ''' Uses the xml_node2 file, while the closed and open node variants use xml_node1 files.
        ''' </summary>
        XML_Node = 9
        XML_Node_Closed = 7
        XML_Node_Open = 8
        XML_Root = 10
        XML_Root_Closed = 11
        XML_Root_Open = 12
        XMLField = 6
    End Enum
    Public Function GetIcon(ByVal iImageName As IconName) As System.Drawing.Icon
        Dim retVal As System.Drawing.Icon
        Select Case iImageName
            Case GetImage.IconName.Data
                ' The Type-and-name Icon constructor looks up a manifest resource scoped to this
                ' type's namespace, and the call fails when no such resource is embedded.
                Return New Icon(Me.GetType(), "data.ico")
            Case GetImage.IconName.Directory
                Return New Icon(Me.GetType(), "directory.ico")
            Case GetImage.IconName.Directory_Folder_Child

                Return New Icon(Me.GetType(), "directory_folder_child.ico")
            Case GetImage.IconName.Directory_Folder_Closed
                Return New Icon(Me.GetType(), "directory_folder_closed.ico")
            Case GetImage.IconName.Directory_Folder_Open
                Return New Icon(Me.GetType(), "directory_folder_open.ico")
            Case GetImage.IconName.Properties
                Return New Icon(Me.GetType(), "properties.ico")
            Case GetImage.IconName.XML_Node
                Return New Icon(Me.GetType(), "xml_node2.ico")
            Case GetImage.IconName.XML_Node_Closed
                Return New Icon(Me.GetType(), "xml_node1_closed.ico")
            Case GetImage.IconName.XML_Node_Open
                Return New Icon(Me.GetType(), "xml_node1_open.ico")
            Case GetImage.IconName.XML_Root
                Return New Icon(Me.GetType(), "xml_root.ico")
            Case GetImage.IconName.XML_Root_Closed
                Return New Icon(Me.GetType(), "xml_root_closed.ico")
            Case GetImage.IconName.XML_Root_Open
                Return New Icon(Me.GetType(), "xml_root_open.ico")
            Case GetImage.IconName.XMLField
                Return New Icon(Me.GetType(), "xmlfield.ico")
            ' Reached by any integer outside the enum, such as 13 cast to IconName, and returns
            ' Nothing because retVal is never assigned.
            Case Else
                Return retVal
        End Select
    End Function
End Class
