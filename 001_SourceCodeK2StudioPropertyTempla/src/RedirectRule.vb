' Acts as an escalation action plug-in that lets the user set up redirect destinations and turns
' that setup into destination rule code for a code item. Initialize gives a shared CMyProperties
' instance to the editing control and loads any XML saved on the property template into it. Save
' later writes generated code, unless the user chose to keep their own, and stores the same
' properties back as XML. CMyProperties holds the settings and a CDestinations collection and
' emits VB or C# source: a Main routine that runs one numbered CDest class per destination and
' adds users, queues or managers as destinations, plus an XML lookup helper when one is needed.
' Initialize must run before Save, since Save reads the code item that Initialize stores.
Imports SourceCode.K2Utilities
Imports SourceCode.K2Utilities.InternalSharedClasses
Imports SourceCode.K2Utilities.CodeBuilder
Imports SourceCode.K2PTI

Public Class RedirectRule
	Implements SourceCode.K2PTI.IPTEscalationAction

#Region " Declarations "
	''' <summary>
	''' Held as Object so the control's members (oProperties, tvDest_Setup, oCodeItem, oParent) are
	''' reached through late binding; GetControl hands this same instance to the host as a
	''' UserControl.
	''' </summary>
	Public m_control As Object = New RedirectEscalationItem
	Private m_FirstRule As Boolean

	''' <summary>
	''' Set only by Initialize; Save dereferences it, so it is Nothing until Initialize has run.
	''' </summary>
	Private myCodeItem As K2Studio.CodeItem
	''' <summary>
	''' The single settings instance, shared with the control by reference, so the edits made in the
	''' control are what Save serializes and generates code from.
	''' </summary>
	Private oProperties As New CMyProperties
#End Region

#Region " Interface Functions "
	Public Function GetControl() As System.Windows.Forms.UserControl Implements SourceCode.K2PTI.IPTEscalationAction.GetControl
		Return m_control
	End Function

#End Region

#Region " K2.net Studio Settings Events "

       Public Sub Save() Implements SourceCode.K2PTI.IPTEscalationAction.Save

		' The project supplies both the target for the references and the language that picks VB
		' or C# generation.
		Dim oK2Proj As K2Studio.Project = myCodeItem.Parent.Project
		' A failure to add references is only reported in a message box; the save still goes on to
		' write code and data.
		Try
			AddReferences(oK2Proj)
		Catch oex As System.Exception
			MsgBox(oex.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "K2.net Studio")
		End Try

		' When UseCode is True the code item's existing code is left untouched, so hand edits
		' survive; otherwise it is regenerated from the current settings, replacing whatever was
		' there.
		If oProperties.UseCode = False Then
       myCodeItem.Code = oProperties.GenCode(oK2Proj.Language)
		End If
		' The settings are stored whether or not code was generated, so Initialize can reload them
		' next time.
		myCodeItem.PropertyTemplate.Data = oProperties.XML
	End Sub

   Public Function Validate() As Boolean Implements SourceCode.K2PTI.IPTEscalationAction.Validate
       ' Any configuration is accepted; no check is made here.
       Return True
   End Function


#End Region

#Region " K2.net Studio Project Functions "
	
	''' <summary>
	''' Adds the framework assemblies the generated code relies on: System.XML for the XmlDocument
	''' in GetXMLValue and System.DirectoryServices for the DirectoryEntry used in the manager
	''' lookup. Errors are rethrown to Save, which shows them.
	''' </summary>
	Private Sub AddReferences(ByVal oK2Proj As K2Studio.Project)
		Dim oARefs As ArrayList = New ArrayList
		Dim oAR As AddReference = New AddReference
		Dim sSourcePath As String = oAR.GetExecutingAssemblyPath()
		Try
			oAR.AddReference("System.XML.dll", oK2Proj, True, "")
			oAR.AddReference("System.DirectoryServices.dll", oK2Proj, True, "")
			oAR.AddReference("System.dll", oK2Proj, True, "")
		Catch ex As System.Exception
			Throw ex
		End Try
       End Sub
       ''' <summary>
       ''' Wires the control to the shared settings and the code item, then loads previously saved
       ''' settings. Returns False on success, and also after an error once the message box has been
       ''' shown, because the function then ends without a Return.
       ''' </summary>
       Public Function Initialize(ByVal K2CodeItem As K2Studio.CodeItem, ByVal parent As SourceCode.K2PTI.IPTParent) As Boolean Implements SourceCode.K2PTI.IPTEscalationAction.Initialize

           Try
               myCodeItem = K2CodeItem

               'Load the propertries
               m_control.oProperties = oProperties
               m_control.tvDest_Setup()

               'Check if we need to load the data from before
               Try
                   ' If the template holds no data, or only whitespace, the defaults of
                   ' CMyProperties stay in place. Any error here, including a Data value of
                   ' Nothing, is replaced by a generic message that the outer handler displays.
                   Dim sData As String = myCodeItem.PropertyTemplate.Data.Trim()
                   If sData.Length > 0 Then
                       oProperties.XML = sData
                   End If
               Catch ex As Exception
                   Throw New Exception("Unable to load destination data.")
               End Try

               ' The control also gets the code item and the parent host, after the saved data has
               ' been loaded.
               m_control.oCodeItem = myCodeItem
               m_control.oParent = parent

               Return False
           Catch ex As System.Exception
               MsgBox("The following exception has occured:" + vbNewLine + ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "K2.net Studio")
           End Try

       End Function

	''' <summary>
	''' Does nothing; a refreshed code item is not reloaded into the settings or the control.
	''' </summary>
	Public Sub Refresh(ByVal K2CodeItem As K2Studio.CodeItem) Implements SourceCode.K2PTI.IPTEscalationAction.Refresh
		
	End Sub

#End Region

	''' <summary>
	''' Settings for the redirect: the generation switches and the destination list, where each
	''' destination carries its own rule code and send-to behaviours. Serializes itself to XML and
	''' writes the destination rule code in either language.
	''' </summary>
	Public Class CMyProperties


#Region " Destination Properties "

           ''' <summary>
           ''' True keeps the code item's existing code when Save runs; False lets Save regenerate
           ''' it.
           ''' </summary>
           Public UseCode As Boolean = False
           ''' <summary>
           ''' Becomes bAllTrue in the generated Main. When False, Main returns right after the
           ''' first destination whose rule succeeded; when True, every destination is tried and
           ''' each successful one adds its entries.
           ''' </summary>
           Public RulesAllTrue As Boolean = True
           Public DomainReference As String = ""

           Dim mDestinationXML As String = ""
		''' <summary>
		''' Iterated in order by both generators; a destination's position gives it its CDest
		''' number.
		''' </summary>
		Friend oDestinations As New CDestinations

           ''' <summary>
           ''' Reads and writes the destination list through the collection's own XML form.
           ''' </summary>
           Public Property DestinationXML() As String
               Get
                   Return oDestinations.XML
               End Get
               Set(ByVal Value As String)
                   oDestinations.XML = Value
               End Set
           End Property

		''' <summary>
		''' Round-trips this object through XMLHelper with a Settings root; Save stores the result
		''' on the property template and Initialize feeds it back here.
		''' </summary>
		Public Property XML() As String
			Get
				Dim oXMLHelp As New XMLHelper
				Return oXMLHelp.XMLFromClass(Me, "Settings")
               End Get
               Set(ByVal Value As String)
                   Dim oXMLHelp As New XMLHelper
                   oXMLHelp.ClassFromXML(Me, Value)
               End Set
           End Property
#End Region

#Region " Generate VB Rule Code "

           ''' <summary>
           ''' Returns one VB statement that adds a single destination for user, destq, datafield or
           ''' xmlfield items. user and destq embed the item's Name as a literal; datafield and
           ''' xmlfield read the value at run time from the process instance, using the item's Path.
           ''' Callers pass only these four types.
           ''' </summary>
           Private Function K2CodeLineFromTypeVB(ByVal Item As CSendToItem) As String

               Dim sType As String = Item.Type.ToLower()
               Select Case sType
                   Case "user" : Return "K2.Destinations.Add(DestinationType.User, """ + Item.Name + """)"
                   Case "destq" : Return "K2.Destinations.Add(DestinationType.Queue, """ + Item.Name + """)"
                   Case "datafield" : Return "K2.Destinations.Add(DestinationType.User, K2.ProcessInstance.DataFields(""" & Item.Path & """).Value)"
                   Case "xmlfield"
                       ' An xmlfield Path is the field name, a slash, then an XPath: for
                       ' Order/Approver/Login the field is Order and the XPath is Approver/Login.
                       ' A Path ending in the slash, such as Order/, leaves an empty XPath and
                       ' produces no line.
                       Dim sXMLField As String = Item.Path.Substring(0, Item.Path.IndexOf("/"))
                       Dim sPath As String = Item.Path.Substring(sXMLField.Length + 1)
                       If sPath.Length > 0 Then
                           Return "K2.Destinations.Add(DestinationType.User, GetXMLValue(K2.ProcessInstance.XMLFields(""" & sXMLField & """).Value, """ & sPath & """))"
                       End If
                       Return ""
               End Select
           End Function

           ''' <summary>
           ''' C# counterpart of K2CodeLineFromTypeVB: the same cases and the same Path split, but
           ''' with square-bracket indexers and trailing semicolons.
           ''' </summary>
           Private Function K2CodeLineFromTypeCS(ByVal Item As CSendToItem) As String

               Dim sType As String = Item.Type.ToLower()
               Select Case sType
                   Case "user" : Return "K2.Destinations.Add(DestinationType.User, """ + Item.Name + """);"
                   Case "destq" : Return "K2.Destinations.Add(DestinationType.Queue, """ + Item.Name + """);"
                   Case "datafield" : Return "K2.Destinations.Add(DestinationType.User, K2.ProcessInstance.DataFields[""" & Item.Path & """].Value);"
                   Case "xmlfield"
                       Dim sXMLField As String = Item.Path.Substring(0, Item.Path.IndexOf("/"))
                       Dim sPath As String = Item.Path.Substring(sXMLField.Length + 1)
                       If sPath.Length > 0 Then
                           Return "K2.Destinations.Add(DestinationType.User, GetXMLValue(K2.ProcessInstance.XMLFields[""" & sXMLField & """].Value, """ & sPath & """));"
                       End If
                       Return ""
               End Select
           End Function
           ''' <summary>
           ''' Any language other than VB gets C#.
           ''' </summary>
           Public Function GenCode(ByVal Language As K2Studio.EnumLanguage) As String
               If Language = K2Studio.EnumLanguage.VB Then
                   Return Me.GenCodeVB()
               Else
                   Return Me.GenCodeCS()
               End If
           End Function
           ''' <summary>
           ''' Builds C# in three blocks: the GetXMLValue helper (only if some item reads an XML
           ''' field), the Main that walks the destinations, and the numbered destination classes.
           ''' bXMLUsed is set while Main is built, which is why the helper is added afterwards.
           ''' </summary>
           Private Function GenCodeCS() As String
               ' Counts destinations from 1; it is reset before each pass so the class numbers
               ' used in Main match those in the class block.
               Dim iDestIndex As Object = 0
               Dim bXMLUsed As Boolean = False
               Dim cb As New CCodeBuilder
               Dim oDest As CDestination

               'GetXMLValue function
               Dim cboGetXMLValue As New CCodeBuilderObject()
               ' Generated helper: loads the XML text and returns the inner text of the first node
               ' matching the XPath, or an empty string when nothing matches; exceptions are
               ' rethrown.
               With cboGetXMLValue.CodeLines
                   .Add("private string GetXMLValue(string xml, string xpath) ")
                   .Add("{")
                   .Add(vbTab + "try ")
                   .Add(vbTab + "{")
                   .Add(vbTab + vbTab + "System.Xml.XmlDocument oXMLDoc = new System.Xml.XmlDocument();")
                   .Add(vbTab + vbTab + "System.Xml.XmlNode oXMLNode;")
                   .Add(vbTab + vbTab + "oXMLDoc.LoadXml(xml);")
                   .Add(vbTab + vbTab + "oXMLNode = oXMLDoc.SelectSingleNode(xpath);")
                   .Add(vbTab + vbTab + "if ((oXMLNode == null)) ")
                   .Add(vbTab + vbTab + "{")
                   .Add(vbTab + vbTab + vbTab + "return """";")
                   .Add(vbTab + vbTab + "}")
                   .Add(vbTab + vbTab + "else ")
                   .Add(vbTab + vbTab + "{")
                   .Add(vbTab + vbTab + vbTab + "return oXMLNode.InnerText;")
                   .Add(vbTab + vbTab + "}")

                   .Add(vbTab + "}")
                   .Add(vbTab + "catch (System.Exception ex) ")
                   .Add(vbTab + "{")
                   .Add(vbTab + vbTab + "throw ex;")
                   .Add(vbTab + "}")

                   .Add("}")
               End With

               Dim cboDestClasses As New CCodeBuilderObject("// Destination Classes", "", "codesnippet")
               iDestIndex = 0
               ' One class per destination, numbered in collection order. With a single
               ' destination whose rule code is blank, the output is CDest1 holding IsSuccess and
               ' a Main that sets it to true.
               For Each oDest In oDestinations
                   Dim sRuleCode As String = oDest.RulesCODE.Trim()
                   iDestIndex += 1
                   Dim cboDestClass As New CCodeBuilderObject("private class CDest" & iDestIndex.ToString() & " {", "}", "class")
                   With cboDestClass.CodeLines
                       .Add("public bool IsSuccess = false;")
                       ' Rule code that is not blank is inserted as written, untrimmed, and must
                       ' itself supply the Main the generated caller invokes and set IsSuccess.
                       ' Blank rule code gets a Main that always succeeds.
                       If sRuleCode.Length > 0 Then
                           .Add("")
                           .Add(oDest.RulesCODE)
                       Else
                           Dim cboDestMain As New CCodeBuilderObject("public void Main(ref DestinationRuleContext K2) {", "}", "sub")
                           cboDestMain.CodeLines.Add("this.IsSuccess = true;")
                           .Add(cboDestMain)
                       End If
                   End With
                   cboDestClasses.CodeLines.Add(cboDestClass)
               Next

               Dim cboMain As New CCodeBuilderObject("public void Main(ref DestinationRuleContext K2) {", "}", "sub")
               With cboMain.CodeLines
                   .Add("SourceCode.K2Utilities.DSHelper oDSH = new SourceCode.K2Utilities.DSHelper(SourceCode.K2Utilities.DSHelper.DSHelperNewOptionsEnum.DefaultLDAPDomain);")
                   .Add("System.DirectoryServices.DirectoryEntry oDEManager;")
                   .Add("string sManager;")
                   ' Boolean.ToString gives True or False, which is lowercased here to form a C#
                   ' literal.
                   .Add("bool bAllTrue = {0};", RulesAllTrue.ToString().ToLower())
                   iDestIndex = 0
                   For Each oDest In oDestinations
                       iDestIndex += 1
                       ' Each {0} becomes the destination number, so for the second destination
                       ' the line reads CDest2 oDest2 = new CDest2();
                       .Add("CDest{0} oDest{0} = new CDest{0}();", iDestIndex)
                       .Add("oDest{0}.Main(ref K2);", iDestIndex)
                       .Add("if (oDest{0}.IsSuccess == true) {", iDestIndex)
                       Dim oB As CSendToBehaviour
                       ' Behaviours without items emit nothing, not even their marker comment.
                       For Each oB In oDest.SendToBehaviours
                           Dim oSTICount As Long = oB.SendToItems.Count
                           If oSTICount > 0 Then
                               .Add("//== " + oB.Type)
                               Dim oSTI As CSendToItem
                               Dim sDEM As String
                               For Each oSTI In oB.SendToItems
                                   ' sendto adds destinations directly and sendtomanager looks up
                                   ' the manager of the resolved account; other behaviour types
                                   ' emit nothing for their items.
                                   Select Case oB.Type.ToLower()
                                       Case "sendto"
                                           Select Case oSTI.Type
                                               ' These four types share K2CodeLineFromTypeCS;
                                               ' originator uses the process originator's name at
                                               ' run time.
                                               Case "datafield", "xmlfield", "destq", "user"
                                                   If oSTI.Type.ToLower() = "xmlfield" Then
                                                       bXMLUsed = True
                                                   End If
                                                   Dim sDL As String
                                                   sDL = Me.K2CodeLineFromTypeCS(oSTI)
                                                   If sDL.Length > 0 Then
                                                       .Add("    " + sDL)
                                                   End If
                                               Case "originator"
                                                   .Add("    K2.Destinations.Add(DestinationType.User, K2.ProcessInstance.Originator.Name);")
                                           End Select
                                       Case "sendtomanager"
                                           ' sDEM is the C# expression passed to GetManager: the
                                           ' Path of the account resolved from a data field, an
                                           ' XML field, a fixed user name or the originator. For
                                           ' any other type it is the item's Path as a string
                                           ' literal.
                                           Select Case oSTI.Type.ToLower()
                                               Case "datafield"
                                                   sDEM = "oDSH.GetUser(K2.ProcessInstance.DataFields[""" & oSTI.Path & """].Value).Path"
                                               Case "xmlfield"
                                                   bXMLUsed = True
                                                   Dim sXMLField As String
                                                   Dim sPath As String
                                                   sXMLField = oSTI.Path.Substring(0, oSTI.Path.IndexOf("/"))
                                                   sPath = oSTI.Path.Substring(sXMLField.Length + 1)
                                                   If sPath.Length > 0 Then
                                                       sDEM = "oDSH.GetUser(GetXMLValue(K2.ProcessInstance.XMLFields[""" & sXMLField & """].Value, """ & sPath & """)).Path"
                                                   Else
                                                       sDEM = ""
                                                   End If
                                               Case "user"
                                                   sDEM = "oDSH.GetUser(""" & oSTI.Name & """).Path"
                                               Case "originator"
                                                   sDEM = "oDSH.GetUser(K2.ProcessInstance.Originator.Name).Path"
                                               Case Else
                                                   sDEM = """" & oSTI.Path & """"
                                           End Select
                                           ' An empty sDEM comes from an xmlfield Path with
                                           ' nothing after its slash and emits no lookup.
                                           If sDEM.Length > 0 Then
                                               ' Generated lookup: if a manager entry comes back,
                                               ' its first samAccountName value is added as a user
                                               ' destination and the entry is closed; with no
                                               ' manager, nothing is added.
                                               .Add("    oDEManager = oDSH.GetManager({0});", sDEM)
                                               .Add("    if (oDEManager != null) {")
                                               .Add("        sManager = oDEManager.Properties[""samAccountName""][0].ToString();")
                                               .Add("        K2.Destinations.Add(DestinationType.User, sManager);")
                                               .Add("        oDEManager.Close();")
                                               .Add("        oDEManager = null;")
                                               .Add("    }")
                                           End If
                                   End Select
                               Next oSTI
                               .Add("")
                           End If
                       Next oB
                       ' Placed inside the success block, so with RulesAllTrue False the first
                       ' destination that succeeds ends Main; failed destinations never reach this
                       ' return.
                       .Add("    if (bAllTrue == false) return;")
                       .Add("}")
                   Next oDest
               End With

               ' The helper is included only when some item reads an XML field; otherwise the
               ' output carries no helper.
               If bXMLUsed = True Then
                   cb.CodeBuilderObjects.Add(cboGetXMLValue)
               End If
               cb.CodeBuilderObjects.Add(cboMain)
               cb.CodeBuilderObjects.Add(cboDestClasses)
               ' Same nesting depth as the VB generator uses.
               Return cb.Code(2)
           End Function

           ''' <summary>
           ''' VB counterpart of GenCodeCS, with the same block order, numbering and rules. The
           ''' differences are syntax, plus GetXMLValue wrapping caught errors in a new exception
           ''' that carries only the message.
           ''' </summary>
           Private Function GenCodeVB() As String
               Dim iDestIndex As Object = 0
               Dim bXMLUsed As Boolean = False
               Dim cb As New CCodeBuilder
               Dim oDest As CDestination

               'GetXMLValue function
               Dim cboGetXMLValue As New CCodeBuilderObject()
               With cboGetXMLValue.CodeLines

                   .Add("Private Function GetXMLValue(ByVal xml As String, ByVal xpath As String) As String")
                   .Add("    Try")
                   .Add("        Dim oXMLDoc As New Xml.XmlDocument()")
                   .Add("        Dim oXMLNode As System.Xml.XmlNode")
                   .Add("")
                   .Add("        oXMLDoc.LoadXml(xml)")
                   .Add("        oXMLNode = oXMLDoc.SelectSingleNode(xpath)")
                   .Add("        If oXMLNode Is Nothing Then")
                   .Add("            Return """"")
                   .Add("        Else")
                   .Add("            Return oXMLNode.InnerText")
                   .Add("        End If")
                   .Add("    Catch ex As Exception")
                   .Add("        Throw New System.Exception(ex.Message)")
                   .Add("    End Try")
                   .Add("End Function")
               End With

               Dim cboDestClasses As New CCodeBuilderObject("'// Destination Classes", "", "codesnippet")
               iDestIndex = 0
               For Each oDest In oDestinations
                   Dim sRuleCode As String = oDest.RulesCODE.Trim()
                   iDestIndex += 1
                   ' The class header and footer are passed as separate lines, giving CDest1
                   ' through CDestN in collection order.
                   Dim cboDestClass As New CCodeBuilderObject("Private Class CDest" & iDestIndex.ToString(), "End Class", "class")
                   With cboDestClass.CodeLines
                       .Add("Public IsSuccess As Boolean = False")
                       If sRuleCode.Length > 0 Then
                           .Add("")
                           .Add(oDest.RulesCODE)
                       Else
                           ' Blank rule code gets a Main that always succeeds; otherwise RulesCODE
                           ' is pasted in and must define Main(K2) and set IsSuccess.
                           Dim cboDestMain As New CCodeBuilderObject("Sub Main(ByVal K2 As DestinationRuleContext)", "End Sub", "sub")
                           cboDestMain.CodeLines.Add("Me.IsSuccess = True")
                           .Add(cboDestMain)
                       End If
                   End With
                   cboDestClasses.CodeLines.Add(cboDestClass)
               Next

               Dim cboMain As New CCodeBuilderObject("Sub Main(ByVal K2 As DestinationRuleContext)", "End Sub", "sub")
               With cboMain.CodeLines
                   .Add("Dim oDSH As New SourceCode.K2Utilities.DSHelper(SourceCode.K2Utilities.DSHelper.DSHelperNewOptionsEnum.DefaultLDAPDomain)")
                   .Add("Dim oDEManager As System.DirectoryServices.DirectoryEntry")
                   .Add("Dim sManager As String")
                   ' A Boolean formats as True or False, which is already valid VB, so no
                   ' lowercasing is needed here.
                   .Add("Dim bAllTrue As Boolean = {0}", RulesAllTrue)
                   iDestIndex = 0
                   For Each oDest In oDestinations
                       iDestIndex += 1
                       .Add("Dim oDest{0} As New CDest{0}", iDestIndex)
                       .Add("oDest{0}.Main(K2)", iDestIndex)
                       .Add("If oDest{0}.IsSuccess Then", iDestIndex)
                       Dim oB As CSendToBehaviour
                       For Each oB In oDest.SendToBehaviours
                           Dim oSTICount As Long = oB.SendToItems.Count
                           If oSTICount > 0 Then
                               .Add("'== " + oB.Type)
                               Dim oSTI As CSendToItem
                               Dim sDEM As String
                               For Each oSTI In oB.SendToItems
                                   Select Case oB.Type.ToLower()
                                       Case "sendto"
                                           ' The same four direct types as in the C# path;
                                           ' originator is resolved at run time.
                                           Select Case oSTI.Type
                                               Case "datafield", "xmlfield", "destq", "user"
                                                   If oSTI.Type.ToLower() = "xmlfield" Then
                                                       bXMLUsed = True
                                                   End If
                                                   Dim sDL As String
                                                   sDL = Me.K2CodeLineFromTypeVB(oSTI)
                                                   If sDL.Length > 0 Then
                                                       .Add("    " + sDL)
                                                   End If
                                               Case "originator"
                                                   .Add("    K2.Destinations.Add(DestinationType.User, K2.ProcessInstance.Originator.Name)")
                                           End Select
                                       Case "sendtomanager"
                                           ' The sDEM choice mirrors the C# path, with parentheses
                                           ' in place of the C# indexers.
                                           Select Case oSTI.Type.ToLower()
                                               Case "datafield"
                                                   sDEM = "oDSH.GetUser(K2.ProcessInstance.DataFields(""" & oSTI.Path & """).Value).Path"
                                               Case "xmlfield"
                                                   bXMLUsed = True
                                                   Dim sXMLField As String
                                                   Dim sPath As String
                                                   ' Same split as in K2CodeLineFromTypeVB: the text
                                                   ' before the first slash names the XML field and the
                                                   ' rest is the XPath.
                                                   sXMLField = oSTI.Path.Substring(0, oSTI.Path.IndexOf("/"))
                                                   sPath = oSTI.Path.Substring(sXMLField.Length + 1)
                                                   If sPath.Length > 0 Then
                                                       sDEM = "oDSH.GetUser(GetXMLValue(K2.ProcessInstance.XMLFields(""" & sXMLField & """).Value, """ & sPath & """)).Path"
                                                   Else
                                                       sDEM = ""
                                                   End If
                                               Case "user"
                                                   sDEM = "oDSH.GetUser(""" & oSTI.Name & """).Path"
                                               Case "originator"
                                                   sDEM = "oDSH.GetUser(K2.ProcessInstance.Originator.Name).Path"
                                               Case Else
                                                   sDEM = """" & oSTI.Path & """"
                                           End Select
                                           ' The generated VB does the manager lookup the same way
                                           ' as the C# path.
                                           If sDEM.Length > 0 Then
                                               .Add("    oDEManager = oDSH.GetManager({0})", sDEM)
                                               .Add("    If Not oDEManager Is Nothing Then")
                                               .Add("        sManager = oDEManager.Properties(""samAccountName"")(0).ToString")
                                               .Add("        K2.Destinations.Add(DestinationType.User, sManager)")
                                               .Add("        oDEManager.Close")
                                               .Add("        oDEManager = Nothing")
                                               .Add("    End If")
                                           End If
                                   End Select
                               Next oSTI
                               .Add("")
                           End If
                       Next oB
                       ' Exits Main after a successful destination when RulesAllTrue is False.
                       .Add("    If Not bAllTrue Then Exit Sub")
                       .Add("End If")
                   Next oDest
               End With

               ' The helper comes before Main and the classes, and is added only when an XML field
               ' is read.
               If bXMLUsed = True Then
                   cb.CodeBuilderObjects.Add(cboGetXMLValue)
               End If
               cb.CodeBuilderObjects.Add(cboMain)
               cb.CodeBuilderObjects.Add(cboDestClasses)
               ' At depth 1 the destination classes' snippet would be asked for a negative tab count
               ' (StringBuilder.Append throws), so the code is built one level deeper.
               Return cb.Code(2)
           End Function
#End Region

	End Class
End Class
