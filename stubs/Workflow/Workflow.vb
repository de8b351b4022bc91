' Stand-in for the workflow server's client library (SourceCode.K2ROM), which cannot be had here.
' It has the members the smart forms call. Instead of a server it keeps process definitions and
' process instances in one XML store file, so that a process started on one web request can be
' opened again by its serial number on the next.
'
' Where the store is: the appSettings key "K2ROMStore" names the file (a relative path is taken
' from the application's base folder, the site root under ASP.NET); without the key it is
' K2ROMStore.xml beside this assembly.
'
' Store format. Definitions are written by hand; instances are written by this library.
'
'   <K2ROMStore lastId="0">                              lastId: the last instance or item id given
'     <Process name="Project\Process">                   the name CreateProcessInstance is given
'       <DataField name="Amount" type="Double">0</DataField>
'                                                        type: String (default), Boolean, Date,
'                                                        Decimal, Double, Integer, Long, Binary
'                                                        (base64); the text is the value in XML
'                                                        form (2024-01-31, 12.5, true)
'       <XmlField name="Order">
'         <Schema>the XSD as text (escaped or in CDATA)</Schema>
'         <MetaData>text</MetaData>
'         <Value>the starting document as text</Value>
'       </XmlField>
'       <Activity name="Submit">                         activities, in the order Finish follows
'         <DataField .../> <XmlField>...</XmlField>      the activity's own fields
'       </Activity>
'     </Process>
'
'     <ProcessInstance id="1" process="Project\Process" folio="" status="Active" originator="user"
'                      server="srv">                     status: Active or Completed
'       <DataField .../> <XmlField>...</XmlField>        copied from the definition, then saved values
'       <WorklistItem id="2" serialNumber="srv,1_2" activity="Submit" status="Available" user="">
'         <DataField .../> <XmlField>...</XmlField>      the activity's fields with saved values
'       </WorklistItem>                                  status: Available, Allocated (opened with
'     </ProcessInstance>                                 allocate), Completed (Finish) or Moved
'   </K2ROMStore>                                        (GotoActivity); user: who holds the item
'
' A serial number is "<server>,<instance id>_<item id>"; the forms take the part before the comma
' as the server to connect to.
Namespace SourceCode.K2ROM

    Public Class Connection
        Private _server As String = ""
        Private _connectionString As String = ""

        ' Records the server. The store stands in for the server, so it must exist.
        Public Sub Open(ByVal Server As String, Optional ByVal ConnectionString As String = "")
            If Server Is Nothing OrElse Server.Trim = "" Then Throw New Exception("No server name was given.")
            If Not File.Exists(Store.FilePath) Then
                Throw New Exception("Cannot connect to the server " & Server & ": the store " & Store.FilePath & " does not exist.")
            End If
            _server = Server.Trim
            _connectionString = ConnectionString
        End Sub

        ' Gives a new instance of the named definition, not saved until StartProcessInstance.
        Public Function CreateProcessInstance(ByVal Name As String) As ProcessInstance
            Dim oDefinition As XmlElement
            CheckOpen()
            SyncLock Store.Lock
                oDefinition = Store.FindProcess(Store.Load(), Name)
            End SyncLock
            Dim oDoc As New XmlDocument
            Dim oInstance As XmlElement = oDoc.CreateElement("ProcessInstance")
            oDoc.AppendChild(oInstance)
            oInstance.SetAttribute("process", oDefinition.GetAttribute("name"))
            oInstance.SetAttribute("folio", "")
            oInstance.SetAttribute("status", "New")
            Store.CopyFields(oDefinition, oInstance)
            Return New ProcessInstance(oInstance)
        End Function

        ' Saves the instance with a new id and a worklist item for the first activity. Sync is
        ' accepted for the callers' sake: this stand-in always works synchronously.
        Public Sub StartProcessInstance(ByVal ProcessInstance As ProcessInstance, Optional ByVal Sync As Boolean = False)
            Dim oInstance As XmlElement = ProcessInstance.Element
            CheckOpen()
            If oInstance.GetAttribute("status") <> "New" Then Throw New Exception("The process instance has already been started.")
            SyncLock Store.Lock
                Dim oDoc As XmlDocument = Store.Load()
                Dim oFirst As XmlElement = Store.FindProcess(oDoc, oInstance.GetAttribute("process")).SelectSingleNode("Activity")
                oInstance.SetAttribute("id", Store.NewId(oDoc).ToString)
                oInstance.SetAttribute("status", "Active")
                oInstance.SetAttribute("originator", Store.CurrentUser())
                oInstance.SetAttribute("server", _server)
                If oFirst Is Nothing Then
                    oInstance.SetAttribute("status", "Completed")
                Else
                    Store.AddItem(oDoc, oInstance, oFirst)
                End If
                oDoc.DocumentElement.AppendChild(oDoc.ImportNode(oInstance, True))
                Store.Save(oDoc)
            End SyncLock
        End Sub

        ' Opens the open item with this serial number. With Allocate the item is marked Allocated
        ' and, when it has no user yet, given to the current user. Platform is accepted and not used.
        Public Function OpenWorklistItem(ByVal SerialNumber As String, ByVal Platform As String, Optional ByVal Allocate As Boolean = True) As WorklistItem
            Dim sIds() As String
            Dim oSnapshot As New XmlDocument
            CheckOpen()
            If SerialNumber Is Nothing Then SerialNumber = ""
            sIds = SerialNumber.Substring(SerialNumber.LastIndexOf(",") + 1).Trim.Split("_"c)
            If sIds.Length <> 2 OrElse Not IsNumeric(sIds(0)) OrElse Not IsNumeric(sIds(1)) Then
                Throw New Exception("The serial number " & SerialNumber & " is not valid.")
            End If
            SyncLock Store.Lock
                Dim oDoc As XmlDocument = Store.Load()
                Dim oInstance As XmlElement = Store.FindInstance(oDoc, sIds(0))
                Dim oItem As XmlElement = Nothing
                If Not oInstance Is Nothing Then oItem = Store.FindOpenItem(oInstance, sIds(1))
                If oItem Is Nothing Then
                    Throw New Exception("The worklist item " & SerialNumber & " does not exist or has already been completed.")
                End If
                If Allocate Then
                    oItem.SetAttribute("status", "Allocated")
                    If oItem.GetAttribute("user") = "" Then oItem.SetAttribute("user", Store.CurrentUser())
                    Store.Save(oDoc)
                End If
                oSnapshot.AppendChild(oSnapshot.ImportNode(oInstance, True))
            End SyncLock
            Return New WorklistItem(oSnapshot.DocumentElement, Store.FindOpenItem(oSnapshot.DocumentElement, sIds(1)))
        End Function

        Private Sub CheckOpen()
            If _server = "" Then Throw New Exception("The connection is not open.")
        End Sub

    End Class

    ' An instance read from the store (or new from its definition). Its fields are kept in a
    ' private copy of the instance's element until a worklist item or StartProcessInstance saves it.
    Public Class ProcessInstance
        Friend ReadOnly Element As XmlElement
        Private ReadOnly _dataFields As DataFields
        Private ReadOnly _xmlFields As XmlFields

        Friend Sub New(ByVal oElement As XmlElement)
            Element = oElement
            _dataFields = New DataFields(oElement)
            _xmlFields = New XmlFields(oElement)
        End Sub

        Public Property Folio() As String
            Get
                Return Element.GetAttribute("folio")
            End Get
            Set(ByVal Value As String)
                Element.SetAttribute("folio", Value)
            End Set
        End Property

        Public ReadOnly Property DataFields() As DataFields
            Get
                Return _dataFields
            End Get
        End Property

        Public ReadOnly Property XmlFields() As XmlFields
            Get
                Return _xmlFields
            End Get
        End Property
    End Class

    ' The activity's part of a worklist item: the activity's own fields.
    Public Class ActivityInstanceDestination
        Friend ReadOnly Element As XmlElement
        Private ReadOnly _dataFields As DataFields
        Private ReadOnly _xmlFields As XmlFields

        Friend Sub New(ByVal oElement As XmlElement)
            Element = oElement
            _dataFields = New DataFields(oElement)
            _xmlFields = New XmlFields(oElement)
        End Sub

        Public ReadOnly Property DataFields() As DataFields
            Get
                Return _dataFields
            End Get
        End Property

        Public ReadOnly Property XmlFields() As XmlFields
            Get
                Return _xmlFields
            End Get
        End Property
    End Class

    Public Class WorklistItem
        Private ReadOnly _processInstance As ProcessInstance
        Private ReadOnly _destination As ActivityInstanceDestination

        Friend Sub New(ByVal oInstance As XmlElement, ByVal oItem As XmlElement)
            _processInstance = New ProcessInstance(oInstance)
            _destination = New ActivityInstanceDestination(oItem)
        End Sub

        Public ReadOnly Property ProcessInstance() As ProcessInstance
            Get
                Return _processInstance
            End Get
        End Property

        Public ReadOnly Property ActivityInstanceDestination() As ActivityInstanceDestination
            Get
                Return _destination
            End Get
        End Property

        ' Saves the folio and the field values of the instance and of this item.
        Public Sub Update()
            Commit("Update", "")
        End Sub

        ' Saves, completes this item and makes an item for the next activity, or completes the
        ' instance after the last one.
        Public Sub Finish()
            Commit("Finish", "")
        End Sub

        ' Saves, closes this item as Moved and makes an item for the named activity. Sync is
        ' accepted for the callers' sake: this stand-in always works synchronously.
        Public Sub GotoActivity(ByVal ActivityName As String, Optional ByVal Sync As Boolean = False)
            Commit("Goto", ActivityName)
        End Sub

        ' Saves and gives the item to another user.
        Public Sub Redirect(ByVal User As String)
            Commit("Redirect", User)
        End Sub

        ' The action is applied to the private copy first, so that the copy stays as the store has
        ' it; the copy then replaces the stored instance, provided this item is still open there.
        Private Sub Commit(ByVal sAction As String, ByVal sArgument As String)
            Dim oInstance As XmlElement = _processInstance.Element
            Dim oItem As XmlElement = _destination.Element
            SyncLock Store.Lock
                Dim oDoc As XmlDocument = Store.Load()
                Dim oStored As XmlElement = Store.FindInstance(oDoc, oInstance.GetAttribute("id"))
                If oStored Is Nothing OrElse Store.FindOpenItem(oStored, oItem.GetAttribute("id")) Is Nothing Then
                    Throw New Exception("The worklist item " & oItem.GetAttribute("serialNumber") & " does not exist or has already been completed.")
                End If
                Select Case sAction
                    Case "Finish", "Goto"
                        Dim oActivities As XmlNodeList = Store.FindProcess(oDoc, oInstance.GetAttribute("process")).SelectNodes("Activity")
                        Dim oNext As XmlElement = Nothing
                        Dim i As Integer
                        For i = 0 To oActivities.Count - 1
                            Dim sName As String = CType(oActivities(i), XmlElement).GetAttribute("name")
                            If sAction = "Goto" AndAlso String.Compare(sName, sArgument, True) = 0 Then oNext = oActivities(i)
                            If sAction = "Finish" AndAlso sName = oItem.GetAttribute("activity") AndAlso i + 1 < oActivities.Count Then oNext = oActivities(i + 1)
                        Next
                        If sAction = "Goto" AndAlso oNext Is Nothing Then Throw New Exception("The activity " & sArgument & " does not exist.")
                        oItem.SetAttribute("status", IIf(sAction = "Finish", "Completed", "Moved"))
                        If oNext Is Nothing Then
                            oInstance.SetAttribute("status", "Completed")
                        Else
                            Store.AddItem(oDoc, oInstance, oNext)
                        End If
                    Case "Redirect"
                        If sArgument Is Nothing OrElse sArgument.Trim = "" Then Throw New Exception("No user was given.")
                        oItem.SetAttribute("user", sArgument.Trim)
                End Select
                oDoc.DocumentElement.ReplaceChild(oDoc.ImportNode(oInstance, True), oStored)
                Store.Save(oDoc)
            End SyncLock
        End Sub
    End Class

    ' The fields of a process or activity: by 0-based index, or by name without regard to case.
    Public Class StoreFields(Of T As StoreField)
        Implements IEnumerable
        Private ReadOnly _fields As New List(Of T)
        Private ReadOnly _kind As String

        Friend Sub New(ByVal oOwner As XmlElement, ByVal sTag As String, ByVal sKind As String, ByVal oMake As Func(Of XmlElement, T))
            _kind = sKind
            For Each oElement As XmlElement In oOwner.SelectNodes(sTag)
                _fields.Add(oMake(oElement))
            Next
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return _fields.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As T
            Get
                Return _fields(Index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Name As String) As T
            Get
                For Each oField As T In _fields
                    If String.Compare(oField.Name, Name, True) = 0 Then Return oField
                Next
                Throw New ArgumentException("The " & _kind & " " & Name & " does not exist.")
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _fields.GetEnumerator()
        End Function
    End Class

    ' A field kept in its store element, named by its name attribute.
    Public MustInherit Class StoreField
        Protected ReadOnly _element As XmlElement

        Friend Sub New(ByVal oElement As XmlElement)
            _element = oElement
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return _element.GetAttribute("name")
            End Get
        End Property
    End Class

    Public Class DataFields
        Inherits StoreFields(Of DataField)
        Friend Sub New(ByVal oOwner As XmlElement)
            MyBase.New(oOwner, "DataField", "data field", Function(e) New DataField(e))
        End Sub
    End Class


    ' A typed value kept as text in its store element.
    Public Class DataField
        Inherits StoreField

        Friend Sub New(ByVal oElement As XmlElement)
            MyBase.New(oElement)
        End Sub

        ' Empty text reads as "" for a String field and Nothing for the other types. A value set
        ' is converted to the field's type (text in the current culture, as a user typed it), or
        ' an InvalidCastException says why not.
        Public Property Value() As Object
            Get
                Dim sText As String = _element.InnerText
                If sText = "" Then
                    If FieldType() = "String" Then Return "" Else Return Nothing
                End If
                Select Case FieldType()
                    Case "Boolean" : Return CBool(sText)
                    Case "Date" : Return XmlConvert.ToDateTime(sText, XmlDateTimeSerializationMode.RoundtripKind)
                    Case "Decimal" : Return XmlConvert.ToDecimal(sText)
                    Case "Double" : Return XmlConvert.ToDouble(sText)
                    Case "Integer" : Return XmlConvert.ToInt32(sText)
                    Case "Long" : Return XmlConvert.ToInt64(sText)
                    Case "Binary" : Return Convert.FromBase64String(sText)
                    Case Else : Return sText
                End Select
            End Get
            Set(ByVal Value As Object)
                Dim sText As String = ""
                Try
                    If Not Value Is Nothing AndAlso Not (TypeOf Value Is String AndAlso CStr(Value) = "" AndAlso FieldType() <> "String") Then
                        Select Case FieldType()
                            Case "Boolean" : sText = XmlConvert.ToString(CBool(Value))
                            Case "Date" : sText = XmlConvert.ToString(CDate(Value), XmlDateTimeSerializationMode.RoundtripKind)
                            Case "Decimal" : sText = XmlConvert.ToString(CDec(Value))
                            Case "Double" : sText = XmlConvert.ToString(CDbl(Value))
                            Case "Integer" : sText = XmlConvert.ToString(CInt(Value))
                            Case "Long" : sText = XmlConvert.ToString(CLng(Value))
                            Case "Binary"
                                If TypeOf Value Is Byte() Then
                                    sText = Convert.ToBase64String(CType(Value, Byte()))
                                Else
                                    sText = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(CStr(Value)))
                                End If
                            Case Else : sText = CStr(Value)
                        End Select
                    End If
                Catch ex As Exception
                    Throw New InvalidCastException("The data field " & Name & " takes a " & FieldType() & " value, not '" & CStr(Value) & "'.", ex)
                End Try
                _element.InnerText = sText
            End Set
        End Property

        Private Function FieldType() As String
            If _element.GetAttribute("type") = "" Then Return "String"
            Return _element.GetAttribute("type")
        End Function
    End Class

    Public Class XmlFields
        Inherits StoreFields(Of XmlField)
        Friend Sub New(ByVal oOwner As XmlElement)
            MyBase.New(oOwner, "XmlField", "XML field", Function(e) New XmlField(e))
        End Sub
    End Class

    ' An XML document kept as text, with the schema and metadata of its definition.
    Public Class XmlField
        Inherits StoreField

        Friend Sub New(ByVal oElement As XmlElement)
            MyBase.New(oElement)
        End Sub

        ' A value that is not well-formed XML is refused with the parser's XmlException.
        Public Property Value() As String
            Get
                Return Part("Value").InnerText
            End Get
            Set(ByVal Value As String)
                If Value Is Nothing Then Value = ""
                If Value.Trim <> "" Then
                    Dim oCheck As New XmlDocument
                    oCheck.XmlResolver = Nothing
                    oCheck.LoadXml(Value)
                End If
                Part("Value").InnerText = Value
            End Set
        End Property

        Public ReadOnly Property Schema() As String
            Get
                Return Part("Schema").InnerText
            End Get
        End Property

        Public ReadOnly Property MetaData() As String
            Get
                Return Part("MetaData").InnerText
            End Get
        End Property

        Private Function Part(ByVal sName As String) As XmlElement
            Dim oPart As XmlElement = _element.SelectSingleNode(sName)
            If oPart Is Nothing Then oPart = _element.AppendChild(_element.OwnerDocument.CreateElement(sName))
            Return oPart
        End Function
    End Class

    ' The store file and the lookups in it. Every read-modify-write of the file holds Lock.
    Friend Class Store
        Friend Shared ReadOnly Lock As New Object

        Friend Shared ReadOnly Property FilePath() As String
            Get
                Dim sPath As String = System.Configuration.ConfigurationManager.AppSettings("K2ROMStore")
                If sPath Is Nothing OrElse sPath.Trim = "" Then
                    Return Path.Combine(Path.GetDirectoryName(New Uri(GetType(Store).Assembly.CodeBase).LocalPath), "K2ROMStore.xml")
                End If
                Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, sPath.Trim)
            End Get
        End Property

        Friend Shared Function Load() As XmlDocument
            Dim oDoc As New XmlDocument
            oDoc.XmlResolver = Nothing
            oDoc.Load(FilePath)
            Return oDoc
        End Function

        Friend Shared Sub Save(ByVal oDoc As XmlDocument)
            oDoc.Save(FilePath)
        End Sub

        Friend Shared Function NewId(ByVal oDoc As XmlDocument) As Integer
            Dim iId As Integer = CInt(Val(oDoc.DocumentElement.GetAttribute("lastId"))) + 1
            oDoc.DocumentElement.SetAttribute("lastId", iId.ToString)
            Return iId
        End Function

        Friend Shared Function FindProcess(ByVal oDoc As XmlDocument, ByVal sName As String) As XmlElement
            For Each oProcess As XmlElement In oDoc.DocumentElement.SelectNodes("Process")
                If String.Compare(oProcess.GetAttribute("name"), sName, True) = 0 Then Return oProcess
            Next
            Throw New Exception("The process " & sName & " does not exist.")
        End Function

        Friend Shared Function FindInstance(ByVal oDoc As XmlDocument, ByVal sId As String) As XmlElement
            Return oDoc.DocumentElement.SelectSingleNode("ProcessInstance[@id='" & CInt(Val(sId)) & "'][@status='Active']")
        End Function

        ' The item with this id, if it is Available or Allocated.
        Friend Shared Function FindOpenItem(ByVal oInstance As XmlElement, ByVal sId As String) As XmlElement
            Return oInstance.SelectSingleNode("WorklistItem[@id='" & CInt(Val(sId)) & "'][@status='Available' or @status='Allocated']")
        End Function

        ' Appends an Available item for the activity to the instance, with the activity's fields.
        Friend Shared Sub AddItem(ByVal oDoc As XmlDocument, ByVal oInstance As XmlElement, ByVal oActivity As XmlElement)
            Dim iId As Integer = NewId(oDoc)
            Dim sServer As String = oInstance.GetAttribute("server")
            Dim oItem As XmlElement = oInstance.OwnerDocument.CreateElement("WorklistItem")
            oItem.SetAttribute("id", iId.ToString)
            oItem.SetAttribute("serialNumber", IIf(sServer = "", "", sServer & ",") & oInstance.GetAttribute("id") & "_" & iId)
            oItem.SetAttribute("activity", oActivity.GetAttribute("name"))
            oItem.SetAttribute("status", "Available")
            oItem.SetAttribute("user", "")
            CopyFields(oActivity, oItem)
            oInstance.AppendChild(oItem)
        End Sub

        Friend Shared Sub CopyFields(ByVal oFrom As XmlElement, ByVal oTo As XmlElement)
            For Each oField As XmlNode In oFrom.SelectNodes("DataField|XmlField")
                oTo.AppendChild(oTo.OwnerDocument.ImportNode(oField, True))
            Next
        End Sub

        Friend Shared Function CurrentUser() As String
            Dim sUser As String = ""
            If Not System.Threading.Thread.CurrentPrincipal Is Nothing Then sUser = System.Threading.Thread.CurrentPrincipal.Identity.Name
            If sUser = "" Then sUser = Environment.UserName
            Return sUser
        End Function
    End Class

End Namespace
