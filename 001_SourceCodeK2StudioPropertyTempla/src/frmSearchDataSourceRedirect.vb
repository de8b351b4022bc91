' Searches an Active Directory domain for users, groups or organizational units and lets the user
' check the matches to pick. On load, a nested searcher is built once from DomainReference, the
' category and match-condition combo boxes are filled, and OK is disabled. The Find handler copies
' the chosen category and condition indexes into the searcher, which escapes the typed values,
' joins them into an AND-ed LDAP filter and returns the hits. Each hit becomes a checked list row
' whose Tag holds its directory path. OK is enabled or disabled as rows are checked, and clicking
' it sets DialogResult.
#Region "Imports"

Imports System.DirectoryServices

#End Region

#Region "Public Class frmSearchDataSourceRedirect"

Partial Public Class frmSearchDataSourceRedirect

#Region "Variables"

  ''' <summary>
  ''' Created once in InitializeLoad; its public fields are overwritten on every Find click before
  ''' FindUsers is called.
  ''' </summary>
  Private dsSearcher As CDSSearcher
  ''' <summary>
  ''' Directory path handed to the searcher's DirectoryEntry; it must be set before the form loads,
  ''' because the searcher copies it only at load time.
  ''' </summary>
  Public DomainReference As String

#End Region

#Region "Constructor"

  Public Sub New()

    MyBase.New()

    InitializeComponent()

  End Sub

#End Region

#Region "Functions"

  ''' <summary>
  ''' The item order matters: the selected index 0 to 3 is passed straight to BuildSearchString as
  ''' the match mode, so "Contains" (index 2) becomes a value wrapped in wildcards.
  ''' </summary>
  Private Sub LoadConditions(ByVal ComboBox As System.Windows.Forms.ComboBox)

    ComboBox.Items.Clear()

    With ComboBox

      .Items.Add("Starts with")
      .Items.Add("Ends with")
      .Items.Add("Contains")
      .Items.Add("Equals to")

      .SelectedIndex = 0

    End With

  End Sub

  ''' <summary>
  ''' The cboFind indexes 0, 1 and 2 are mapped in cmdFind_Click to the categories user, group and
  ''' organizationalUnit.
  ''' </summary>
  Private Sub LoadComboBoxes()

    With cboFind
      .Items.Add("Users")
      .Items.Add("Groups")
      .Items.Add("Organizational Units")
      .SelectedItem = cboFind.Items.Item(0)
    End With

    LoadConditions(cboFindName)
    LoadConditions(cboFindDesc)
    LoadConditions(cboFindEmail)

  End Sub

  Private Sub InitializeLoad()

    dsSearcher = New CDSSearcher(DomainReference)

    LoadComboBoxes()

    ' OK stays off until a result row is checked, which lvResults_ItemCheck tracks.
    cmdOk.Enabled = False

  End Sub

#End Region

#Region "Private Class CDSSearcher"

  ''' <summary>
  ''' The caller sets ObjectCategory and the three FindHow indexes before each FindUsers call; the
  ''' searcher keeps no other state.
  ''' </summary>
  Private Class CDSSearcher

    Public DomainReference As String
    Public FindHowName As Integer
    Public FindHowDesc As Integer
    Public FindHowEmail As Integer
    Public ObjectCategory As String

    Public Sub New(ByVal DomainReference As String)

      Me.DomainReference = DomainReference

    End Sub

    ''' <summary>
    ''' Replaces LDAP filter metacharacters with backslash hex escapes so that typed text matches
    ''' literally; for example "a*b" becomes "a\2ab", so the asterisk is no wildcard. Nothing is
    ''' returned unchanged.
    ''' </summary>
    Private Function EscapeFilterValue(ByVal psInput As String) As String

      If psInput Is Nothing Then Return psInput

      Dim loBuilder As New System.Text.StringBuilder

      For Each lcChar As Char In psInput
        Select Case lcChar
          Case "\"c
            loBuilder.Append("\5c")
          Case "*"c
            loBuilder.Append("\2a")
          Case "("c
            loBuilder.Append("\28")
          Case ")"c
            loBuilder.Append("\29")
          Case ChrW(0)
            loBuilder.Append("\00")
          Case Else
            loBuilder.Append(lcChar)
        End Select
      Next

      Return loBuilder.ToString

    End Function

    ''' <summary>
    ''' Returns the operator, the escaped value and any wildcards. For input "smi", mode 0 gives
    ''' "=smi*", 1 gives "=*smi", 2 gives "=*smi*" and 3 gives "=smi". Modes outside 0 to 3 give
    ''' Nothing.
    ''' </summary>
    Private Function BuildSearchString(ByVal psInput As String, _
                                        ByVal piFindHow As Integer) As String

      Dim lsReturn As String = Nothing

      psInput = EscapeFilterValue(psInput)

      Select Case piFindHow
        Case 0
          lsReturn = "=" & psInput & "*"
        Case 1
          lsReturn = "=*" & psInput
        Case 2
          lsReturn = "=*" & psInput & "*"
        Case 3
          lsReturn = "=" & psInput
      End Select

      Return lsReturn

    End Function

    ''' <summary>
    ''' Find all directory objects of the current category matching the search parameters
    ''' </summary>
    Public Function FindUsers(Optional ByVal psName As String = Nothing, _
                                Optional ByVal psDescription As String = Nothing, _
                                Optional ByVal psEmail As String = Nothing) As System.DirectoryServices.SearchResultCollection

      ' Only arguments that are not Nothing add clauses. For category "user", name "jo" with
      ' Starts with and email "x" with Contains, the filter is
      ' "(&(objectCategory=user)(samAccountName=jo*)(mail=*x*))". With no arguments, it matches
      ' the whole category.
      Dim foDES As New DirectoryServices.DirectoryEntry(DomainReference)
      Dim foDS As New DirectoryServices.DirectorySearcher(foDES)
      Dim loSRC As DirectoryServices.SearchResultCollection
      Dim lsFilter As String = "(objectCategory=" & ObjectCategory & ")"


      If psName IsNot Nothing Then

        ' ToLower lets "organizationalUnit" match the lower-case case label. Users are matched on
        ' samAccountName, and groups and OUs on name. Any other category adds no name clause.
        Select Case ObjectCategory.ToLower
          Case "user"
            lsFilter += "(samAccountName" & BuildSearchString(psName, FindHowName) & ")"
          Case "group", "organizationalunit"
            lsFilter += "(name" & BuildSearchString(psName, FindHowName) & ")"
        End Select

      End If

      If psDescription IsNot Nothing Then lsFilter += "(description" & BuildSearchString(psDescription, FindHowDesc) & ")"
      If psEmail IsNot Nothing Then lsFilter += "(mail" & BuildSearchString(psEmail, FindHowEmail) & ")"
      lsFilter = "(&" & lsFilter & ")"

      foDS.Filter = lsFilter

      ' These are the attributes GetProp reads when the form fills the result columns.
      With foDS.PropertiesToLoad

        .Add("samAccountName")
        .Add("name")
        .Add("mail")
        .Add("description")

      End With

      Try

        ' The Finally disposes the searcher and entry. The returned collection is disposed by the
        ' caller after it has been enumerated.
        loSRC = foDS.FindAll

      Catch ex As Exception

        Throw ex

      Finally

        foDS.Dispose()
        foDES.Dispose()

      End Try

      Return loSRC

    End Function

  End Class

#End Region

#Region "Event Handlers"

  Private Sub frmSearchDataSource_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    InitializeLoad()

  End Sub

  ''' <summary>
  ''' Reads the three text boxes and the condition combos, runs one search for the chosen category
  ''' and fills lvResults with one checked row per hit.
  ''' </summary>
  Private Sub cmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFind.Click

    Try

      Dim lsName As String
      Dim lsDesc As String
      Dim lsEmail As String

      lsName = txtFindName.Text.Trim
      lsDesc = txtFindDesc.Text.Trim
      lsEmail = txtFindEmail.Text.Trim

      ' Blank fields become Nothing, so FindUsers leaves out their clauses instead of matching
      ' empty values.
      If lsName.Length = 0 Then lsName = Nothing
      If lsDesc.Length = 0 Then lsDesc = Nothing
      If lsEmail.Length = 0 Then lsEmail = Nothing

      lvResults.Items.Clear()
      ' BeginUpdate is matched by EndUpdate on both the normal path and the exception path below,
      ' so the list is never left frozen.
      lvResults.BeginUpdate()
      Cursor = Cursors.WaitCursor

      Select Case cboFind.SelectedIndex
        Case 0

          dsSearcher.ObjectCategory = "user"
          dsSearcher.FindHowName = cboFindName.SelectedIndex
          dsSearcher.FindHowDesc = cboFindDesc.SelectedIndex
          dsSearcher.FindHowEmail = cboFindEmail.SelectedIndex

          Dim loResult As DirectoryServices.SearchResult
          Dim loSRCUsersD As DirectoryServices.SearchResultCollection

          loSRCUsersD = dsSearcher.FindUsers(lsName, lsDesc, lsEmail)

          Try
          For Each loResult In loSRCUsersD

            ' Setting Checked after the item is added raises ItemCheck, which enables OK. Tag
            ' keeps the entry's directory path for later use.
            With lvResults.Items.Add(GetProp(loResult, "samAccountName"))
              .SubItems.Add(dsSearcher.ObjectCategory)
              .SubItems.Add(GetProp(loResult, "description"))
              .SubItems.Add(GetProp(loResult, "mail"))
              .Tag = loResult.Path
              .Checked = True
            End With

            ' DoEvents lets the window repaint while a large result set is enumerated.
            Application.DoEvents()

          Next
          Finally
            loSRCUsersD.Dispose()
          End Try

        ' Groups and OUs have no useful samAccountName here, so their rows are headed by the name
        ' attribute instead.
        Case 1, 2

          If cboFind.SelectedIndex = 1 Then
            dsSearcher.ObjectCategory = "group"
          Else
            dsSearcher.ObjectCategory = "organizationalUnit"
          End If

          dsSearcher.FindHowName = cboFindName.SelectedIndex
          dsSearcher.FindHowDesc = cboFindDesc.SelectedIndex
          dsSearcher.FindHowEmail = cboFindEmail.SelectedIndex

          Dim loResult As DirectoryServices.SearchResult
          Dim loSRCUsersD As DirectoryServices.SearchResultCollection

          loSRCUsersD = dsSearcher.FindUsers(lsName, lsDesc, lsEmail)

          Try
          For Each loResult In loSRCUsersD
            With lvResults.Items.Add(GetProp(loResult, "name"))
              .SubItems.Add(dsSearcher.ObjectCategory)
              .SubItems.Add(GetProp(loResult, "description"))
              .SubItems.Add(GetProp(loResult, "mail"))
              .Tag = loResult.Path
              .Checked = True
            End With
            Application.DoEvents()
          Next
          Finally
            loSRCUsersD.Dispose()
          End Try

      End Select

      Cursor = Cursors.Default
      lvResults.EndUpdate()

    Catch ex As Exception

      Cursor = Cursors.Default
      lvResults.EndUpdate()

      MsgBox("The following exception has occured:" + vbCrLf + vbCrLf + ex.Message, MsgBoxStyle.Exclamation, "K2.net Studio")

    End Try

  End Sub

  ''' <summary>
  ''' Returns the first value of the property as text. A property missing from the result throws on
  ''' Item(0) and yields "" instead.
  ''' </summary>
  Private Function GetProp(ByVal pResult As System.DirectoryServices.SearchResult, ByVal psPropName As String) As String

    Dim lsReturn As String

    Try
      lsReturn = pResult.Properties(psPropName).Item(0).ToString
    Catch
      lsReturn = ""
    End Try

    Return lsReturn

  End Function

  ''' <summary>
  ''' Resets every condition to index 0, Starts with, and empties the results.
  ''' </summary>
  Private Sub ClearForm()

    txtFindDesc.Text = ""
    txtFindEmail.Text = ""
    txtFindName.Text = ""
    cboFindDesc.SelectedIndex = 0
    cboFindEmail.SelectedIndex = 0
    cboFindName.SelectedIndex = 0
    txtFindName.Focus()
    lvResults.Items.Clear()

  End Sub

  Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    ClearForm()

  End Sub

  ''' <summary>
  ''' Each assignment raises ItemCheck, so the OK button follows a select-all or deselect-all.
  ''' </summary>
  Private Sub ToggleCheck(ByVal ListView As System.Windows.Forms.ListView, ByVal ItemsChecked As Boolean)

    Dim loLVI As ListViewItem

    For Each loLVI In ListView.Items
      loLVI.Checked = ItemsChecked
    Next

  End Sub

  Private Sub cmdDeselectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeselectAll.Click

    ToggleCheck(lvResults, False)

  End Sub

  Private Sub cmdSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectAll.Click

    ToggleCheck(lvResults, True)

  End Sub

  ''' <summary>
  ''' Setting DialogResult closes a form shown with ShowDialog and reports OK to its caller.
  ''' </summary>
  Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click

    DialogResult = System.Windows.Forms.DialogResult.OK

  End Sub

  ''' <summary>
  ''' ItemCheck fires before the change, so CheckedItems still holds the old set. With one row
  ''' checked, unchecking it leaves none and disables OK. With two checked, unchecking one leaves
  ''' one and OK stays on. With none checked, checking one enables OK.
  ''' </summary>
  Private Sub lvResults_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lvResults.ItemCheck

    If lvResults.CheckedItems.Count > 0 Then
      If lvResults.CheckedItems.Count = 1 Then
        If e.NewValue = CheckState.Checked Then
          cmdOk.Enabled = True
        Else
          cmdOk.Enabled = False
        End If
      Else
        cmdOk.Enabled = True
      End If
    Else
      If e.NewValue = CheckState.Checked Then
        cmdOk.Enabled = True
      Else
        cmdOk.Enabled = False
      End If
    End If

  End Sub

  ''' <summary>
  ''' The first tab's caption follows the chosen category, and any failure while setting it is
  ''' ignored.
  ''' </summary>
  Private Sub cboFind_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFind.SelectedIndexChanged

    Try
      TabControl1.TabPages(0).Text = cboFind.Text
    Catch ex As Exception
    End Try

  End Sub

  Private Sub lvResults_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvResults.SelectedIndexChanged

  End Sub

  Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged

  End Sub

  Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

  End Sub

#End Region

End Class

#End Region
