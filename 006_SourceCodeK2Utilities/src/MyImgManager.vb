''' <summary>
''' Maps each MyImgManagerEnum value to a new Icon loaded from a resource embedded beside this
''' class, resolved through its own type. Every call creates a fresh Icon, which the caller owns and
''' can dispose. Some values share a file: folder_general, folder_general_open and org_unit all load
''' the closed-folder icon. All thirteen enum values have a case. An integer cast to the enum
''' outside that range matches none and returns Nothing.
''' </summary>
Friend Class MyImgManager

  Public Enum MyImgManagerEnum
    folder_general = 0
    folder_general_open = 1
    user = 2
    group = 3
    org_unit = 4
    org_unit_drill = 5
    domain = 6
    directory = 7
    destination = 8
    send_to = 9
    send_to_manager = 10
    send_to_peers = 11
    exclude = 12
  End Enum

  Public Function GetIcon(ByVal MyImg As MyImgManagerEnum) As System.Drawing.Icon
    Select Case MyImg
      Case MyImgManagerEnum.destination : Return New System.Drawing.Icon(Me.GetType(), "new-destinations.ico")
      Case MyImgManagerEnum.directory : Return New System.Drawing.Icon(Me.GetType(), "directory.ico")
      Case MyImgManagerEnum.domain : Return New System.Drawing.Icon(Me.GetType(), "domain.ico")
      Case MyImgManagerEnum.exclude : Return New System.Drawing.Icon(Me.GetType(), "exclude.ico")
      Case MyImgManagerEnum.folder_general : Return New System.Drawing.Icon(Me.GetType(), "directory_folder_closed.ico")
      Case MyImgManagerEnum.folder_general_open : Return New System.Drawing.Icon(Me.GetType(), "directory_folder_closed.ico")
      Case MyImgManagerEnum.group : Return New System.Drawing.Icon(Me.GetType(), "groups.ico")
      Case MyImgManagerEnum.org_unit : Return New System.Drawing.Icon(Me.GetType(), "directory_folder_closed.ico")
      Case MyImgManagerEnum.org_unit_drill : Return New System.Drawing.Icon(Me.GetType(), "directory_folder_child.ico")
      Case MyImgManagerEnum.send_to : Return New System.Drawing.Icon(Me.GetType(), "send-to.ico")
      Case MyImgManagerEnum.send_to_manager : Return New System.Drawing.Icon(Me.GetType(), "send-to-manager.ico")
      Case MyImgManagerEnum.send_to_peers : Return New System.Drawing.Icon(Me.GetType(), "send-to-peers.ico")
      Case MyImgManagerEnum.user : Return New System.Drawing.Icon(Me.GetType(), "user.ico")
    End Select
  End Function

End Class
