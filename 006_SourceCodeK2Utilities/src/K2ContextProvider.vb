''' <summary>
''' Builds an XML snapshot of a workflow line-rule context, or an empty skeleton of the same shape
''' when no live object is supplied. CreateRuntimeContextXML sets the RunTime flag and dispatches on
''' the object's type name to CreateLineRuleContextXML. That method walks the object graph through a
''' chain of private Create...XML helpers. Each helper creates one element in the shared oXMLDoc,
''' attaches it to the parent it is handed, fills its attributes and children, and returns it. A
''' helper reads a property only when RunTime is set and its object is not Nothing; otherwise it
''' writes the same elements with empty values, and missing or empty collections get one placeholder
''' item. Because the document is a field, an instance can produce only one context: a second call
''' appends a second root element to a document that already has one.
''' </summary>
Public Class K2ContextProvider

    ''' <summary>
    ''' Only CreateRuntimeContextXML sets this, and nothing clears it. Once a runtime call has run,
    ''' later calls on the same instance also read live values. A fresh instance starts False, so
    ''' calling CreateLineRuleContextXML directly yields the empty design-time skeleton even if an
    ''' object is passed.
    ''' </summary>
    Private RunTime As Boolean = False 'To handle Design time circumstances
    ''' <summary>
    ''' One document owns every node the helpers create. XmlDocument only lets its own nodes be
    ''' attached inside it, which is why every helper creates elements and attributes through this
    ''' field rather than a local document.
    ''' </summary>
    Private oXMLDoc As New System.Xml.XmlDocument()
    ''' <summary>
    ''' Holds the K2ContextData element. It is set on each CreateLineRuleContextXML call and its
    ''' markup is that method's result.
    ''' </summary>
    Private oContextRoot As System.Xml.XmlElement

    ''' <summary>
    ''' Entry point for live data. It marks the instance as runtime before looking at the argument,
    ''' then picks a builder by the argument's full type name; the object's members are then reached
    ''' by late binding rather than a compile-time reference. For any type other than the one
    ''' matched below, no Case runs, nothing is built, the function returns Nothing, and RunTime
    ''' stays True.
    ''' </summary>
    Public Function CreateRuntimeContextXML(ByVal K2 As Object) As String
        RunTime = True
        ' This is an exact string comparison of full type names, so a derived type or a look-alike
        ' type under another name does not match. A Nothing argument fails at GetType with a
        ' NullReferenceException before any XML is built.
        Select Case K2.GetType().FullName

            Case "SourceCode.KO.LineRuleContext"
                Return CreateLineRuleContextXML(K2)

        End Select
    End Function

    ''' <summary>
    ''' Builds the K2ContextData root with one LineRuleContext child, which carries a LineRule
    ''' attribute and LineInstance, ProcessInstance and StringTable children. It returns the root's
    ''' markup. The method is public, so design code can call it with no argument to get the full
    ''' skeleton with every attribute present but empty.
    ''' </summary>
    Public Function CreateLineRuleContextXML(Optional ByVal LineRuleContextObject As Object = Nothing) As String
        Try
            Dim LineRuleContext As Object = LineRuleContextObject
            ' The root becomes the document element. XmlDocument accepts only one document
            ' element, so a second call on the same instance throws here, and the caller sees it
            ' as a plain Exception from the Catch below.
            oContextRoot = oXMLDoc.CreateElement("K2ContextData")
            oXMLDoc.AppendChild(oContextRoot)

            Dim tmpElement As System.Xml.XmlElement
            Dim tmpAttr As System.Xml.XmlAttribute

            Dim lctxt As System.Xml.XmlElement = oXMLDoc.CreateElement("LineRuleContext")
            oContextRoot.AppendChild(lctxt)

            ' This RunTime-and-not-Nothing test is repeated before every property read in the
            ' class. In design mode the context object is never touched, and each helper is called
            ' without its optional argument, which makes it emit empty values.
            If RunTime And Not IsNothing(LineRuleContext) Then
                ' True asks the line instance to include its Start and Finish activity instances.
                ' Those are built with their own line instances switched off, which stops the
                ' line/activity nesting after two levels instead of looping between the two
                ' builders.
                tmpElement = CreateLineInstanceXML(lctxt, "LineInstance", True, LineRuleContext.LineInstance)
            Else
                tmpElement = CreateLineInstanceXML(lctxt, "LineInstance", True)
            End If
            ' Each helper has already appended its node to the parent it was given.
            ' XmlNode.AppendChild first removes a node that is already in the tree, so
            ' re-appending the node that is currently the last child leaves it in place. The same
            ' pattern follows every helper call in the class.
            lctxt.AppendChild(tmpElement)

            ' The attribute is appended even when no value is set, so consumers can rely on
            ' LineRule being present in both modes, just with an empty value in design mode.
            tmpAttr = oXMLDoc.CreateAttribute("LineRule")
            If RunTime And Not IsNothing(LineRuleContext) Then
                ' This is a late-bound read; whatever the property returns is converted to the
                ' attribute's string value.
                tmpAttr.Value = LineRuleContext.LineRule
            End If
            lctxt.Attributes.Append(tmpAttr)

            If RunTime And Not IsNothing(LineRuleContext) Then
                tmpElement = CreateProcessInstanceXML(lctxt, LineRuleContext.ProcessInstance)
            Else
                tmpElement = CreateProcessInstanceXML(lctxt)
            End If
            lctxt.AppendChild(tmpElement)


            If RunTime And Not IsNothing(LineRuleContext) Then
                tmpElement = CreateStringTableXML(lctxt, LineRuleContext.StringTable)
            Else
                tmpElement = CreateStringTableXML(lctxt)
            End If
            lctxt.AppendChild(tmpElement)

            ' OuterXml of the root element is the serialized tree only; no XML declaration is
            ' produced, because none was added to the document.
            Return oContextRoot.OuterXml
        Catch ex As Exception
            ' A new Exception keeps only the message text, so the original exception type, stack
            ' trace and inner exception are not passed on. Every helper in the class does the
            ' same, so a failure deep in the graph reaches the caller as one message with no inner
            ' exception.
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Serializes one line instance under an element named by RootNodeText: "LineInstance" from the
    ''' context, "FinishLineInstance" from an activity instance, or "Item" from a list. It adds the
    ''' ID attribute and, in order, FinishActivityInstance, Line, Result and StartActivityInstance
    ''' children. CreateTheActivityInstance decides whether the two activity-instance children are
    ''' written. Calls from inside an activity instance pass False, so the two builders cannot
    ''' recurse into each other.
    ''' </summary>
    Private Function CreateLineInstanceXML(ByVal ParentNode As System.Xml.XmlElement, ByVal RootNodeText As String, ByVal CreateTheActivityInstance As Boolean, Optional ByVal LineInstance As Object = Nothing) As System.Xml.XmlElement
        Try
            Dim lineInst As Object = LineInstance
            Dim tmpElement As System.Xml.XmlElement
            Dim tmpAttr As System.Xml.XmlAttribute

            Dim nn As System.Xml.XmlNode = oXMLDoc.CreateElement(RootNodeText)
            ParentNode.AppendChild(nn)

            'Finish Activity Instance
            If CreateTheActivityInstance Then
                If RunTime And Not IsNothing(lineInst) Then
                    ' False stops the finish activity instance from writing its own
                    ' FinishLineInstance, which would otherwise call back into this method for
                    ' another level.
                    tmpElement = CreateActivityInstanceXML(nn, "FinishActivityInstance", False, lineInst.FinishActivityInstance)
                Else
                    tmpElement = CreateActivityInstanceXML(nn, "FinishActivityInstance", False)
                End If
                nn.AppendChild(tmpElement)
            End If

            tmpAttr = oXMLDoc.CreateAttribute("ID")
            If RunTime And Not IsNothing(lineInst) Then
                tmpAttr.Value = lineInst.ID
            End If
            nn.Attributes.Append(tmpAttr)

            'Line
            If RunTime And Not IsNothing(lineInst) Then
                ' The line definition becomes a single Line element with Description, MetaData and
                ' Name attributes, with no children.
                tmpElement = CreateLineXML(nn, lineInst.Line)
            Else
                tmpElement = CreateLineXML(nn)
            End If
            nn.AppendChild(tmpElement)


            ' Result
            If RunTime And Not IsNothing(lineInst) Then
                ' The rule result is written as the element's text from ToString, not as
                ' attributes; in design mode the Result element is empty.
                tmpElement = CreateLineRuleResultXML(nn, "Result", lineInst.Result)
            Else
                tmpElement = CreateLineRuleResultXML(nn, "Result")
            End If
            nn.AppendChild(tmpElement)


            'Start Activity Instance
            If CreateTheActivityInstance Then
                If RunTime And Not IsNothing(lineInst) Then
                    ' The start activity instance is built after Line and Result, so it is the
                    ' last child; the order of the calls here fixes the child order in the output.
                    tmpElement = CreateActivityInstanceXML(nn, "StartActivityInstance", False, lineInst.StartActivityInstance)
                Else
                    tmpElement = CreateActivityInstanceXML(nn, "StartActivityInstance", False)
                End If
                nn.AppendChild(tmpElement)
            End If

            Return nn
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Wraps a collection of line instances in a LineInstances element, with one Item per entry and
    ''' a Count attribute. Each Item is a full line instance including its activity instances.
    ''' </summary>
    Private Function CreateLineInstancesXML(ByVal ParentNode As System.Xml.XmlElement, Optional ByVal LineInstances As Object = Nothing) As System.Xml.XmlElement
        Try
            Dim nTmp As System.Xml.XmlNode = oXMLDoc.CreateElement("LineInstances")
            Dim tmpNode As Object = LineInstances
            ParentNode.AppendChild(nTmp)
            Dim tmpElement As System.Xml.XmlElement
            Dim tmpAttr As System.Xml.XmlAttribute
            If RunTime And Not IsNothing(tmpNode) Then
                Dim i As Integer = 0
                ' An empty but present collection still gets one empty Item, so the shape matches
                ' the design-time skeleton; Count then reads 0. A missing collection also gets one
                ' Item, but Count is left empty. For a collection of three, three Items are
                ' written and Count is 3.
                If tmpNode.count > 0 Then
                    ' Count and Item(i) are resolved by late binding on each pass. A Nothing entry
                    ' still produces an empty placeholder Item, so the number of Item children
                    ' equals Count.
                    For i = 0 To tmpNode.Count - 1 'creates a line Instance for every line Instance in the model
                        If Not IsNothing(tmpNode.Item(i)) Then
                            tmpElement = CreateLineInstanceXML(nTmp, "Item", True, tmpNode.Item(i))
                        Else
                            tmpElement = CreateLineInstanceXML(nTmp, "Item", True)
                        End If
                    Next
                Else
                    tmpElement = CreateLineInstanceXML(nTmp, "Item", True)
                End If
            Else
                tmpElement = CreateLineInstanceXML(nTmp, "Item", True)
            End If
            ' Each Item was already attached inside CreateLineInstanceXML. This re-appends only
            ' the last one built, which is already the last child, so the order does not change.
            nTmp.AppendChild(tmpElement)

            'Add Count Attribute
            tmpAttr = oXMLDoc.CreateAttribute("Count")
            If RunTime And Not IsNothing(tmpNode) Then
                tmpAttr.Value = tmpNode.Count
            End If
            nTmp.Attributes.Append(tmpAttr)


            Return nTmp
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Serializes the process instance as a ProcessInstance element with ExpectedDuration, Folio,
    ''' ID, Priority and StartDate attributes. Its children are ActivityInstances, Originator,
    ''' Process and Status, in the order they are built below. Attributes are added in between, but
    ''' they do not affect child order.
    ''' </summary>
    Private Function CreateProcessInstanceXML(ByVal ParentNode As System.Xml.XmlElement, Optional ByVal ProcessInstance As Object = Nothing) As System.Xml.XmlElement
        Try
            Dim processInst As Object = ProcessInstance
            Dim tmpElement As System.Xml.XmlElement
            Dim tmpAttr As System.Xml.XmlAttribute

            Dim nodeProcInst As System.Xml.XmlNode = oXMLDoc.CreateElement("ProcessInstance")
            ParentNode.AppendChild(nodeProcInst)

            'ActivityInstances
            If RunTime And Not IsNothing(processInst) Then
                ' Activity instances are written with their finish line instance. That line
                ' instance omits activity instances, which keeps the nesting finite.
                tmpElement = CreateActivityInstancesXML(nodeProcInst, processInst.ActivityInstances)
            Else
                tmpElement = CreateActivityInstancesXML(nodeProcInst)
            End If
            nodeProcInst.AppendChild(tmpElement)

            'Expected Duration
            tmpAttr = oXMLDoc.CreateAttribute("ExpectedDuration")
            If RunTime And Not IsNothing(processInst) Then
                ' Like every scalar here, the value is converted by late binding when assigned. In
                ' design mode the attribute stays present but empty.
                tmpAttr.Value = processInst.ExpectedDuration
            End If
            nodeProcInst.Attributes.Append(tmpAttr)

            'Folio
            tmpAttr = oXMLDoc.CreateAttribute("Folio")
            If RunTime And Not IsNothing(processInst) Then
                tmpAttr.Value = processInst.Folio
            End If
            nodeProcInst.Attributes.Append(tmpAttr)

            'ID
            tmpAttr = oXMLDoc.CreateAttribute("ID")
            If RunTime And Not IsNothing(processInst) Then
                tmpAttr.Value = processInst.ID
            End If
            nodeProcInst.Attributes.Append(tmpAttr)

            'Originator
            If RunTime And Not IsNothing(processInst) Then
                ' True makes the originator carry its ManagedUsers list as a child element.
                tmpElement = CreateUserXML(nodeProcInst, "Originator", True, processInst.Originator)
            Else
                tmpElement = CreateUserXML(nodeProcInst, "Originator", True)
            End If
            nodeProcInst.AppendChild(tmpElement)

            'Priority
            tmpAttr = oXMLDoc.CreateAttribute("Priority")
            If RunTime And Not IsNothing(processInst) Then
                tmpAttr.Value = processInst.Priority
            End If
            nodeProcInst.Attributes.Append(tmpAttr)

            'Process
            If RunTime And Not IsNothing(processInst) Then
                ' The process definition is written with its activities and lines. These are
                ' definitions only, so nothing below this call reaches an instance builder again.
                tmpElement = CreateProcessXML(nodeProcInst, "Process", processInst.Process)
            Else
                tmpElement = CreateProcessXML(nodeProcInst, "Process")
            End If
            nodeProcInst.AppendChild(tmpElement)

            'StartDate
            tmpAttr = oXMLDoc.CreateAttribute("StartDate")
            If RunTime And Not IsNothing(processInst) Then
                ' No explicit date format is applied; the attribute holds whatever text the
                ' late-bound conversion produces.
                tmpAttr.Value = processInst.StartDate
            End If
            nodeProcInst.Attributes.Append(tmpAttr)


            'Status
            If RunTime And Not IsNothing(processInst) Then
                ' Status text comes from ToString through CreateProcInstStatusXML; in design mode
                ' the Status element is empty.
                tmpElement = CreateProcInstStatusXML(nodeProcInst, "Status", processInst.Status)
            Else
                tmpElement = CreateProcInstStatusXML(nodeProcInst, "Status")
            End If
            nodeProcInst.AppendChild(tmpElement)

            Return nodeProcInst
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes a StringTable element holding a single empty Item child; the output has the same
    ''' shape in both modes.
    ''' </summary>
    Private Function CreateStringTableXML(ByVal ParentNode As System.Xml.XmlElement, Optional ByVal StringTable As Object = Nothing) As System.Xml.XmlElement
        Try
            Dim tmpElement As System.Xml.XmlElement
            Dim nodeStringTable As System.Xml.XmlNode = oXMLDoc.CreateElement("StringTable")
            Dim oStringTable As Object = StringTable
            ParentNode.AppendChild(nodeStringTable)

            If RunTime Then
                tmpElement = oXMLDoc.CreateElement("Item")
            Else
                tmpElement = oXMLDoc.CreateElement("Item")
            End If
            nodeStringTable.AppendChild(tmpElement)

            Return nodeStringTable
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Wraps the process instance's activity instances in an ActivityInstances element with a Count
    ''' attribute. Each Item is a full activity instance, including a FinishLineInstance; that line
    ''' instance omits activity instances, so the nesting stops there.
    ''' </summary>
    Private Function CreateActivityInstancesXML(ByVal ParentNode As System.Xml.XmlElement, Optional ByVal ActivityInstances As Object = Nothing) As System.Xml.XmlElement
        Try
            Dim c As Object = ActivityInstances
            Dim tmpElement As System.Xml.XmlElement
            Dim tmpAttr As System.Xml.XmlAttribute

            Dim nTmp As System.Xml.XmlNode = oXMLDoc.CreateElement("ActivityInstances")
            ParentNode.AppendChild(nTmp)

            If RunTime And Not IsNothing(c) Then
                Dim i As Integer = 0
                ' Worked case: with Count 2, indexes 0 and 1 are read, two Item elements appear
                ' and Count is "2". With Count 0, one empty Item appears and Count is "0". With no
                ' collection, one empty Item appears and Count is empty.
                If c.count > 0 Then
                    For i = 0 To c.Count - 1 'creates a Activity Instance for every Task activity Instances in the process instance
                        ' A Nothing entry still produces an Item with empty attributes, keeping
                        ' the Item count equal to Count.
                        If Not IsNothing(c.Item(i)) Then
                            tmpElement = CreateActivityInstanceXML(nTmp, "Item", True, c.Item(i))
                        Else
                            tmpElement = CreateActivityInstanceXML(nTmp, "Item", True)
                        End If
                    Next

                Else 'if it's set, but empty still give it all the nodes so the table will be there, but clean of actual values
                    tmpElement = CreateActivityInstanceXML(nTmp, "Item", True)
                End If
            Else ' if it's runtime and it's nothing or not runtime at all then provide an empty table
                tmpElement = CreateActivityInstanceXML(nTmp, "Item", True)
            End If
            ' The Items were already attached inside CreateActivityInstanceXML; this re-append of
            ' the last one keeps it where it is.
            nTmp.AppendChild(tmpElement)

            'Add Count Attribute
            tmpAttr = oXMLDoc.CreateAttribute("Count")
            If RunTime And Not IsNothing(c) Then
                tmpAttr.Value = c.Count
            End If
            nTmp.Attributes.Append(tmpAttr)


            Return nTmp
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Serializes one activity instance under RootNodeText, with Destinations, an optional
    ''' FinishLineInstance and Status children, plus ExpectedDuration, FinishDate, ID, Priority,
    ''' Slots and StartDate attributes. CreateLineInstances is True when called from a list and
    ''' False when called from a line instance. That switch breaks the cycle between this builder
    ''' and CreateLineInstanceXML.
    ''' </summary>
    Private Function CreateActivityInstanceXML(ByVal ParentNode As System.Xml.XmlElement, ByVal RootNodeText As String, ByVal CreateLineInstances As Boolean, Optional ByVal ActivityInstance As Object = Nothing) As System.Xml.XmlElement
        Try
            Dim ActInst As Object = ActivityInstance
            Dim tmpElement As System.Xml.XmlElement
            Dim tmpAttr As System.Xml.XmlAttribute

            Dim nodeActInst As System.Xml.XmlNode = oXMLDoc.CreateElement(RootNodeText)
            ParentNode.AppendChild(nodeActInst)

            'Destinations
            If RunTime And Not IsNothing(ActInst) Then
                ' Each destination carries its user, its event instances and its own status, so
                ' this branch holds most of the per-user detail in the output.
                tmpElement = CreateDestinationsXML(nodeActInst, ActInst.Destinations)
            Else
                tmpElement = CreateDestinationsXML(nodeActInst)
            End If
            nodeActInst.AppendChild(tmpElement)

            'Expected Duration
            tmpAttr = oXMLDoc.CreateAttribute("ExpectedDuration")
            If RunTime And Not IsNothing(ActInst) Then
                tmpAttr.Value = ActInst.ExpectedDuration
            End If
            nodeActInst.Attributes.Append(tmpAttr)

            'Finish Date
            tmpAttr = oXMLDoc.CreateAttribute("FinishDate")
            If RunTime And Not IsNothing(ActInst) Then
                tmpAttr.Value = ActInst.FinishDate
            End If
            nodeActInst.Attributes.Append(tmpAttr)

            'FinishLineInstance
            If CreateLineInstances Then
                If RunTime And Not IsNothing(ActInst) Then
                    ' False keeps the finish line instance from writing activity instances of its
                    ' own, which is the second half of the recursion stop.
                    tmpElement = CreateLineInstanceXML(nodeActInst, "FinishLineInstance", False, ActInst.FinishLineInstance)
                Else
                    tmpElement = CreateLineInstanceXML(nodeActInst, "FinishLineInstance", False)
                End If
                nodeActInst.AppendChild(tmpElement)
            End If

            'ID
            tmpAttr = oXMLDoc.CreateAttribute("ID")
            If RunTime And Not IsNothing(ActInst) Then
                tmpAttr.Value = ActInst.ID
            End If
            nodeActInst.Attributes.Append(tmpAttr)

            'Priority
            tmpAttr = oXMLDoc.CreateAttribute("Priority")
            If RunTime And Not IsNothing(ActInst) Then
                tmpAttr.Value = ActInst.Priority
            End If
            nodeActInst.Attributes.Append(tmpAttr)

            'Slots
            tmpAttr = oXMLDoc.CreateAttribute("Slots")
            If RunTime And Not IsNothing(ActInst) Then
                tmpAttr.Value = ActInst.Slots
            End If
            nodeActInst.Attributes.Append(tmpAttr)

            'Start Date
            tmpAttr = oXMLDoc.CreateAttribute("StartDate")
            If RunTime And Not IsNothing(ActInst) Then
                tmpAttr.Value = ActInst.StartDate
            End If
            nodeActInst.Attributes.Append(tmpAttr)

            'Status
            If RunTime And Not IsNothing(ActInst) Then
                ' Status text comes from ToString; in design mode the Status element exists but is
                ' empty.
                tmpElement = CreateActInstStatusXML(nodeActInst, "Status", ActInst.Status)
            Else
                tmpElement = CreateActInstStatusXML(nodeActInst, "Status")
            End If
            nodeActInst.AppendChild(tmpElement)

            Return nodeActInst
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Follows the same rules as the other collection builders. Each entry gets one Destination
    ''' element, and a Nothing entry gets a placeholder. An empty or missing collection gets one
    ''' placeholder Destination. Count is empty only when the collection itself is missing.
    ''' </summary>
    Private Function CreateDestinationsXML(ByVal ParentNode As System.Xml.XmlElement, Optional ByVal Destinations As Object = Nothing) As System.Xml.XmlElement
        Try
            Dim tmpElement As System.Xml.XmlElement
            Dim tmpAttr As System.Xml.XmlAttribute

            Dim nTmp As System.Xml.XmlNode = oXMLDoc.CreateElement("Destinations")
            Dim o As Object = Destinations

            ParentNode.AppendChild(nTmp)

            If RunTime And Not IsNothing(o) Then
                Dim i As Integer = 0
                If o.count > 0 Then
                    For i = 0 To o.Count - 1 'creates a Destination for every Destination in the Activity
                        If Not IsNothing(o.Item(i)) Then
                            ' Late-bound Item(i) is read twice, once for the Nothing test and once
                            ' for the call, so an indexer with side effects would run twice per
                            ' entry.
                            tmpElement = CreateDestinationXML(nTmp, "Destination", o.Item(i))
                        Else
                            tmpElement = CreateDestinationXML(nTmp, "Destination")
                        End If
                    Next
                Else
                    tmpElement = CreateDestinationXML(nTmp, "Destination")
                End If
            Else
                tmpElement = CreateDestinationXML(nTmp, "Destination")
            End If
            ' Every Destination was already attached inside CreateDestinationXML; this re-append
            ' does not move the last one.
            nTmp.AppendChild(tmpElement)

            'Add Count Attribute
            tmpAttr = oXMLDoc.CreateAttribute("Count")
            If RunTime And Not IsNothing(o) Then
                tmpAttr.Value = o.Count
            End If
            nTmp.Attributes.Append(tmpAttr)


            Return nTmp
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Wraps an activity definition's events in an Events element with a Count attribute. It uses
    ''' the same one-placeholder rule for empty, missing or Nothing entries as the other collection
    ''' builders.
    ''' </summary>
    Private Function CreateEventsXML(ByVal ParentNode As System.Xml.XmlElement, Optional ByVal Events As Object = Nothing) As System.Xml.XmlElement
        Try
            Dim tmpElement As System.Xml.XmlElement
            Dim tmpAttr As System.Xml.XmlAttribute

            Dim nTmp As System.Xml.XmlNode = oXMLDoc.CreateElement("Events")
            Dim o As Object = Events

            ParentNode.AppendChild(nTmp)

            If RunTime And Not IsNothing(o) Then
                Dim i As Integer = 0
                If o.count > 0 Then
                    For i = 0 To o.Count - 1 'creates an Event for every Event in the Activity
                        If Not IsNothing(o.Item(i)) Then
                            tmpElement = CreateEventXML(nTmp, "Event", o.Item(i))
                        Else
                            tmpElement = CreateEventXML(nTmp, "Event")
                        End If
                    Next
                Else
                    tmpElement = CreateEventXML(nTmp, "Event")
                End If
            Else
                ' This branch covers both design mode and a runtime activity whose Events is
                ' Nothing; both give one empty Event and an empty Count.
                tmpElement = CreateEventXML(nTmp, "Event")
            End If
            nTmp.AppendChild(tmpElement)

            'Add Count Attribute
            tmpAttr = oXMLDoc.CreateAttribute("Count")
            If RunTime And Not IsNothing(o) Then
                tmpAttr.Value = o.Count
            End If
            nTmp.Attributes.Append(tmpAttr)


            Return nTmp
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Serializes one event definition as Description, ExpectedDuration, MetaData, Name and
    ''' Priority attributes with no children. The parameter name is bracketed because Event is a
    ''' Visual Basic keyword.
    ''' </summary>
    Private Function CreateEventXML(ByVal ParentNode As System.Xml.XmlElement, ByVal RootNodeText As String, Optional ByVal [Event] As Object = Nothing) As System.Xml.XmlElement
        Try
            Dim nTmp As System.Xml.XmlNode = oXMLDoc.CreateElement(RootNodeText)
            Dim tmpAttr As System.Xml.XmlAttribute
            Dim e As Object = [Event]
            ParentNode.AppendChild(nTmp)


            'Description
            tmpAttr = oXMLDoc.CreateAttribute("Description")
            If RunTime And Not IsNothing(e) Then
                ' The Description is read by late binding; each later attribute is read the same
                ' way, one property per attribute.
                tmpAttr.Value = e.Description
            End If
            nTmp.Attributes.Append(tmpAttr)


            'ExpectedDuration
            tmpAttr = oXMLDoc.CreateAttribute("ExpectedDuration")
            If RunTime And Not IsNothing(e) Then
                tmpAttr.Value = e.ExpectedDuration
            End If
            nTmp.Attributes.Append(tmpAttr)


            'MetaData
            tmpAttr = oXMLDoc.CreateAttribute("MetaData")
            If RunTime And Not IsNothing(e) Then
                tmpAttr.Value = e.MetaData
            End If
            nTmp.Attributes.Append(tmpAttr)


            'Name
            tmpAttr = oXMLDoc.CreateAttribute("Name")
            If RunTime And Not IsNothing(e) Then
                tmpAttr.Value = e.Name
            End If
            nTmp.Attributes.Append(tmpAttr)

            'Priority
            tmpAttr = oXMLDoc.CreateAttribute("Priority")
            If RunTime And Not IsNothing(e) Then
                tmpAttr.Value = e.Priority
            End If
            nTmp.Attributes.Append(tmpAttr)

            Return nTmp
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Wraps a process's activities in an Activities element with a Count attribute. Here the guard
    ''' and loop read Activities directly while the Count test uses tmpNode, but both refer to the
    ''' same object.
    ''' </summary>
    Private Function CreateActivitiesXML(ByVal ParentNode As System.Xml.XmlElement, Optional ByVal Activities As Object = Nothing) As System.Xml.XmlElement
        Try
            Dim tmpElement As System.Xml.XmlElement
            Dim tmpAttr As System.Xml.XmlAttribute

            Dim nTmp As System.Xml.XmlNode = oXMLDoc.CreateElement("Activities")
            Dim tmpNode As Object = Activities

            ParentNode.AppendChild(nTmp)

            If RunTime And Not IsNothing(Activities) Then
                Dim i As Integer = 0
                ' With Count 0, one empty Activity appears and Count is "0"; with no collection,
                ' one empty Activity appears and Count is empty.
                If tmpNode.Count > 0 Then
                    For i = 0 To Activities.Count - 1 'creates an Activity for every Activity in the process
                        If Not IsNothing(Activities.Item(i)) Then
                            tmpElement = CreateActivityXML(nTmp, Activities.Item(i))
                        Else
                            tmpElement = CreateActivityXML(nTmp)
                        End If
                    Next
                Else
                    tmpElement = CreateActivityXML(nTmp)
                End If
            Else
                tmpElement = CreateActivityXML(nTmp)
            End If
            nTmp.AppendChild(tmpElement)

            'Add Count Attribute
            tmpAttr = oXMLDoc.CreateAttribute("Count")
            If RunTime And Not IsNothing(Activities) Then
                tmpAttr.Value = Activities.Count
            End If
            nTmp.Attributes.Append(tmpAttr)

            Return nTmp
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Serializes one activity definition as attributes plus Events, FinishLines and StartLines
    ''' children. Lines here are definitions only, so this branch never returns to the instance
    ''' builders.
    ''' </summary>
    Private Function CreateActivityXML(ByVal ParentNode As System.Xml.XmlElement, Optional ByVal Activity As Object = Nothing) As System.Xml.XmlElement
        Try
            Dim nActivity As System.Xml.XmlNode = oXMLDoc.CreateElement("Activity")
            Dim a As Object = Activity
            Dim tmpElement As System.Xml.XmlElement
            Dim tmpAttr As System.Xml.XmlAttribute
            ParentNode.AppendChild(nActivity)

            'Description
            tmpAttr = oXMLDoc.CreateAttribute("Description")
            If RunTime And Not IsNothing(a) Then
                tmpAttr.Value = a.Description
            End If
            nActivity.Attributes.Append(tmpAttr)

            'Events
            If RunTime And Not IsNothing(a) Then
                ' Events are event definitions, not event instances; instances are written under
                ' destinations instead.
                tmpElement = CreateEventsXML(nActivity, a.Events)
            Else
                tmpElement = CreateEventsXML(nActivity)
            End If
            nActivity.AppendChild(tmpElement)
            'end event node in xml

            'ExpectedDuration
            tmpAttr = oXMLDoc.CreateAttribute("ExpectedDuration")
            If RunTime And Not IsNothing(a) Then
                tmpAttr.Value = a.ExpectedDuration
            End If
            nActivity.Attributes.Append(tmpAttr)

            'FinishLines
            If RunTime And Not IsNothing(a) Then
                ' The RootNodeText argument lets one lines builder serve FinishLines and
                ' StartLines here, and Lines for the process.
                tmpElement = CreateLinesXML(nActivity, "FinishLines", a.FinishLines)
            Else
                tmpElement = CreateLinesXML(nActivity, "FinishLines")
            End If
            nActivity.AppendChild(tmpElement)


            'MetaData
            tmpAttr = oXMLDoc.CreateAttribute("MetaData")
            If RunTime And Not IsNothing(a) Then
                tmpAttr.Value = a.MetaData
            End If
            nActivity.Attributes.Append(tmpAttr)

            'Name
            tmpAttr = oXMLDoc.CreateAttribute("Name")
            If RunTime And Not IsNothing(a) Then
                tmpAttr.Value = a.Name
            End If
            nActivity.Attributes.Append(tmpAttr)

            'Priority
            tmpAttr = oXMLDoc.CreateAttribute("Priority")
            If RunTime And Not IsNothing(a) Then
                tmpAttr.Value = a.Priority
            End If
            nActivity.Attributes.Append(tmpAttr)

            'Slots
            tmpAttr = oXMLDoc.CreateAttribute("Slots")
            If RunTime And Not IsNothing(a) Then
                tmpAttr.Value = a.Slots
            End If
            nActivity.Attributes.Append(tmpAttr)

            'StartLines
            If RunTime And Not IsNothing(a) Then
                tmpElement = CreateLinesXML(nActivity, "StartLines", a.StartLines)
            Else
                tmpElement = CreateLinesXML(nActivity, "StartLines")
            End If
            nActivity.AppendChild(tmpElement)

            Return nActivity
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Wraps line definitions under an element named by RootNodeText, one Line per entry, with a
    ''' Count attribute. It uses the same placeholder rule as the other collection builders: empty,
    ''' missing and Nothing entries each give an empty Line.
    ''' </summary>
    Private Function CreateLinesXML(ByVal ParentNode As System.Xml.XmlElement, ByVal RootNodeText As String, Optional ByVal Lines As Object = Nothing) As System.Xml.XmlElement
        Try
            Dim tmpElement As System.Xml.XmlElement
            Dim tmpAttr As System.Xml.XmlAttribute

            Dim nTmp As System.Xml.XmlNode = oXMLDoc.CreateElement(RootNodeText)
            Dim tmpNode As Object = Lines

            ParentNode.AppendChild(nTmp)

            If RunTime And Not IsNothing(tmpNode) Then
                Dim i As Integer = 0
                ' For two start lines, two Line elements appear with Count "2". For an activity
                ' with an empty list, one empty Line appears and Count is "0".
                If tmpNode.Count > 0 Then
                    For i = 0 To tmpNode.Count - 1
                        If Not IsNothing(tmpNode.Item(i)) Then
                            tmpElement = CreateLineXML(nTmp, tmpNode.Item(i))
                        Else
                            tmpElement = CreateLineXML(nTmp)
                        End If
                    Next
                Else
                    tmpElement = CreateLineXML(nTmp)
                End If
            Else
                tmpElement = CreateLineXML(nTmp)
            End If
            nTmp.AppendChild(tmpElement)

            'Add Count Attribute
            tmpAttr = oXMLDoc.CreateAttribute("Count")
            If RunTime And Not IsNothing(tmpNode) Then
                tmpAttr.Value = tmpNode.Count
            End If
            nTmp.Attributes.Append(tmpAttr)

            Return nTmp
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Serializes a line definition as Description, MetaData and Name attributes. In design mode
    ''' all three are present and empty.
    ''' </summary>
    Private Function CreateLineXML(ByVal ParentNode As System.Xml.XmlElement, Optional ByVal Line As Object = Nothing) As System.Xml.XmlElement
        Try
            Dim nLine As System.Xml.XmlNode = oXMLDoc.CreateElement("Line")
            Dim l As Object = Line
            Dim tmpAttr As System.Xml.XmlAttribute
            ParentNode.AppendChild(nLine)

            'Description
            tmpAttr = oXMLDoc.CreateAttribute("Description")
            If RunTime And Not IsNothing(l) Then
                tmpAttr.Value = l.Description
            End If
            nLine.Attributes.Append(tmpAttr)

            'MetaData
            tmpAttr = oXMLDoc.CreateAttribute("MetaData")
            If RunTime And Not IsNothing(l) Then
                tmpAttr.Value = l.MetaData
            End If
            nLine.Attributes.Append(tmpAttr)

            'Name
            tmpAttr = oXMLDoc.CreateAttribute("Name")
            If RunTime And Not IsNothing(l) Then
                tmpAttr.Value = l.Name
            End If
            nLine.Attributes.Append(tmpAttr)

            Return nLine
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Writes the line rule result as element text from ToString, under the name the caller
    ''' supplies. In design mode, or when the result is Nothing, the element is empty.
    ''' </summary>
    Private Function CreateLineRuleResultXML(ByVal ParentNode As System.Xml.XmlElement, ByVal RootNodeText As String, Optional ByVal LineRuleResult As Object = Nothing) As System.Xml.XmlElement
        Try
            Dim nNode As System.Xml.XmlNode = oXMLDoc.CreateElement(RootNodeText)
            Dim r As Object = LineRuleResult
            ParentNode.AppendChild(nNode)

            If RunTime And Not IsNothing(r) Then
                nNode.InnerText = r.ToString
            End If

            Return nNode
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes a list of user entries as User elements under RootNodeText, with a Count attribute.
    ''' Unlike the other collection builders, a Nothing entry is skipped rather than written as a
    ''' placeholder, so the number of User elements can be lower than Count.
    ''' </summary>
    Private Function CreateUserListXML(ByVal ParentNode As System.Xml.XmlElement, ByVal RootNodeText As String, Optional ByVal UserList As Object = Nothing) As System.Xml.XmlElement
        Try
            Dim tmpAttr As System.Xml.XmlAttribute
            Dim userListNode As System.Xml.XmlNode = oXMLDoc.CreateElement(RootNodeText)
            Dim oUserList As Object = UserList
            Dim tmpElement As System.Xml.XmlElement

            ParentNode.AppendChild(userListNode)

            If RunTime And Not IsNothing(oUserList) Then
                Dim i As Integer = 0
                If oUserList.Count > 0 Then
                    ' Worked case: three entries with the middle one Nothing give two User
                    ' elements and Count "3". An empty list gives one empty User element and Count
                    ' "0".
                    For i = 0 To oUserList.Count - 1
                        If Not IsNothing(oUserList.Item(i)) Then
                            tmpElement = oXMLDoc.CreateElement("User")
                            ' Each entry becomes plain text through a late-bound conversion, not a
                            ' nested user element with attributes.
                            tmpElement.InnerText = oUserList.Item(i)
                            userListNode.AppendChild(tmpElement)
                        End If
                    Next
                Else 'set, but empty given an empty node
                    tmpElement = oXMLDoc.CreateElement("User")
                    userListNode.AppendChild(tmpElement)

                End If
            Else 'nothing given an empty node
                tmpElement = oXMLDoc.CreateElement("User")
                userListNode.AppendChild(tmpElement)

            End If
            'Count
            tmpAttr = oXMLDoc.CreateAttribute("Count")
            If RunTime And Not IsNothing(oUserList) Then
                tmpAttr.Value = oUserList.Count
            End If
            userListNode.Attributes.Append(tmpAttr)

            Return userListNode

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Serializes one user as Description, Email, Manager and Name attributes. When
    ''' DisplayManagedUsers is set, it also writes a ManagedUsers list child. Both callers in the
    ''' class pass True, so every originator and destination user carries that list, empty in design
    ''' mode.
    ''' </summary>
    Private Function CreateUserXML(ByVal ParentNode As System.Xml.XmlElement, ByVal RootNodeText As String, ByVal DisplayManagedUsers As Boolean, Optional ByVal User As Object = Nothing) As System.Xml.XmlElement
        Try
            Dim userNode As System.Xml.XmlNode = oXMLDoc.CreateElement(RootNodeText)
            Dim oUser As Object = User
            Dim tmpAttr As System.Xml.XmlAttribute
            Dim tmpElement As System.Xml.XmlElement
            ParentNode.AppendChild(userNode)

            'Description
            tmpAttr = oXMLDoc.CreateAttribute("Description")
            If RunTime And Not IsNothing(oUser) Then
                tmpAttr.Value = oUser.Description
            End If
            userNode.Attributes.Append(tmpAttr)

            'Email
            tmpAttr = oXMLDoc.CreateAttribute("Email")
            If RunTime And Not IsNothing(oUser) Then
                tmpAttr.Value = oUser.Email
            End If
            userNode.Attributes.Append(tmpAttr)


            If DisplayManagedUsers Then
                If RunTime And Not IsNothing(oUser) Then
                    ' ManagedUsers goes through CreateUserListXML, so Nothing entries in it are
                    ' dropped while Count keeps the full number.
                    tmpElement = CreateUserListXML(userNode, "ManagedUsers", oUser.ManagedUsers)
                Else
                    tmpElement = CreateUserListXML(userNode, "ManagedUsers")
                End If
                userNode.AppendChild(tmpElement)
            End If

            'Manager
            tmpAttr = oXMLDoc.CreateAttribute("Manager")
            If RunTime And Not IsNothing(oUser) Then
                ' Manager is written as an attribute value, not as a nested user, so only its
                ' converted text appears.
                tmpAttr.Value = oUser.Manager
            End If
            userNode.Attributes.Append(tmpAttr)

            'Name
            tmpAttr = oXMLDoc.CreateAttribute("Name")
            If RunTime And Not IsNothing(oUser) Then
                tmpAttr.Value = oUser.Name
            End If
            userNode.Attributes.Append(tmpAttr)

            Return userNode
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Serializes the process definition under RootNodeText, with Activities and Lines children and
    ''' Description, ExpectedDuration, MetaData, Name and Priority attributes. It contains no
    ''' instance data.
    ''' </summary>
    Private Function CreateProcessXML(ByVal ParentNode As System.Xml.XmlElement, ByVal RootNodeText As String, Optional ByVal Process As Object = Nothing) As System.Xml.XmlElement
        Try
            Dim processNode As System.Xml.XmlNode = oXMLDoc.CreateElement(RootNodeText)
            Dim oProcess As Object = Process
            Dim tmpAttr As System.Xml.XmlAttribute
            Dim tmpElement As System.Xml.XmlElement
            ParentNode.AppendChild(processNode)

            'Activities
            If RunTime And Not IsNothing(oProcess) Then
                ' Activities come first among the children because they are appended before Lines.
                tmpElement = CreateActivitiesXML(processNode, oProcess.Activities)
            Else
                tmpElement = CreateActivitiesXML(processNode)
            End If
            processNode.AppendChild(tmpElement)

            'Description
            tmpAttr = oXMLDoc.CreateAttribute("Description")
            If RunTime And Not IsNothing(oProcess) Then
                tmpAttr.Value = oProcess.Description
            End If
            processNode.Attributes.Append(tmpAttr)

            'ExpectedDuration
            tmpAttr = oXMLDoc.CreateAttribute("ExpectedDuration")
            If RunTime And Not IsNothing(oProcess) Then
                tmpAttr.Value = oProcess.ExpectedDuration
            End If
            processNode.Attributes.Append(tmpAttr)

            'Lines
            If RunTime And Not IsNothing(oProcess) Then
                ' The process-wide lines reuse the same lines builder as an activity's start and
                ' finish lines, under the element name Lines.
                tmpElement = CreateLinesXML(processNode, "Lines", oProcess.Lines)
            Else
                tmpElement = CreateLinesXML(processNode, "Lines")
            End If
            processNode.AppendChild(tmpElement)


            'MetaData
            tmpAttr = oXMLDoc.CreateAttribute("MetaData")
            If RunTime And Not IsNothing(oProcess) Then
                tmpAttr.Value = oProcess.MetaData
            End If
            processNode.Attributes.Append(tmpAttr)

            'Name
            tmpAttr = oXMLDoc.CreateAttribute("Name")
            If RunTime And Not IsNothing(oProcess) Then
                tmpAttr.Value = oProcess.Name
            End If
            processNode.Attributes.Append(tmpAttr)

            'Priority
            tmpAttr = oXMLDoc.CreateAttribute("Priority")
            If RunTime And Not IsNothing(oProcess) Then
                tmpAttr.Value = oProcess.Priority
            End If
            processNode.Attributes.Append(tmpAttr)


            Return processNode
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes the process instance status as ToString text under RootNodeText. It is empty in
    ''' design mode or when the status is Nothing.
    ''' </summary>
    Private Function CreateProcInstStatusXML(ByVal ParentNode As System.Xml.XmlElement, ByVal RootNodeText As String, Optional ByVal ProcInstStatus As Object = Nothing) As System.Xml.XmlElement
        Try
            Dim statusNode As System.Xml.XmlNode = oXMLDoc.CreateElement(RootNodeText)
            Dim status As Object = ProcInstStatus
            ParentNode.AppendChild(statusNode)

            If RunTime And Not IsNothing(status) Then
                statusNode.InnerText = status.ToString()
            End If

            Return statusNode
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes an activity instance's status as ToString text. Its behavior matches the process and
    ''' destination status helpers; only the caller differs.
    ''' </summary>
    Private Function CreateActInstStatusXML(ByVal ParentNode As System.Xml.XmlElement, ByVal RootNodeText As String, Optional ByVal ActInstStatus As Object = Nothing) As System.Xml.XmlElement
        Try
            Dim statusNode As System.Xml.XmlNode = oXMLDoc.CreateElement(RootNodeText)
            Dim status As Object = ActInstStatus
            ParentNode.AppendChild(statusNode)

            If RunTime And Not IsNothing(status) Then
                statusNode.InnerText = status.ToString()
            End If

            Return statusNode
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Shared by destinations and event instances. Both write their Status through this method, so
    ''' their status text is formatted the same way.
    ''' </summary>
    Private Function CreateActInstDestStatusXML(ByVal ParentNode As System.Xml.XmlElement, ByVal RootNodeText As String, Optional ByVal ActInstDestStatus As Object = Nothing) As System.Xml.XmlElement
        Try
            Dim statusNode As System.Xml.XmlNode = oXMLDoc.CreateElement(RootNodeText)
            Dim status As Object = ActInstDestStatus
            ParentNode.AppendChild(statusNode)

            If RunTime And Not IsNothing(status) Then
                statusNode.InnerText = status.ToString()
            End If

            Return statusNode
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Serializes one activity-instance destination with EventInstances, Status and User children,
    ''' plus FinishDate, ID and StartDate attributes. Child order follows the build order below.
    ''' </summary>
    Private Function CreateDestinationXML(ByVal ParentNode As System.Xml.XmlElement, ByVal RootNodeText As String, Optional ByVal Destination As Object = Nothing) As System.Xml.XmlElement
        Try
            Dim destinationNode As System.Xml.XmlNode = oXMLDoc.CreateElement(RootNodeText)
            Dim d As Object = Destination
            Dim tmpAttr As System.Xml.XmlAttribute
            Dim tmpElement As System.Xml.XmlElement
            ParentNode.AppendChild(destinationNode)

            'EventInstances
            If RunTime And Not IsNothing(d) Then
                ' Event instances are built before any attribute, so EventInstances is the first
                ' child of the destination.
                tmpElement = CreateEventInstancesXML(destinationNode, d.EventInstances)
            Else
                tmpElement = CreateEventInstancesXML(destinationNode)
            End If
            destinationNode.AppendChild(tmpElement)


            'Finish Date
            tmpAttr = oXMLDoc.CreateAttribute("FinishDate")
            If RunTime And Not IsNothing(d) Then
                tmpAttr.Value = d.FinishDate
            End If
            destinationNode.Attributes.Append(tmpAttr)

            'ID
            tmpAttr = oXMLDoc.CreateAttribute("ID")
            If RunTime And Not IsNothing(d) Then
                tmpAttr.Value = d.ID
            End If
            destinationNode.Attributes.Append(tmpAttr)


            'Start Date
            tmpAttr = oXMLDoc.CreateAttribute("StartDate")
            If RunTime And Not IsNothing(d) Then
                tmpAttr.Value = d.StartDate
            End If
            destinationNode.Attributes.Append(tmpAttr)


            'Status
            If RunTime And Not IsNothing(d) Then
                tmpElement = CreateActInstDestStatusXML(destinationNode, "Status", d.Status)
            Else
                tmpElement = CreateActInstDestStatusXML(destinationNode, "Status")
            End If
            destinationNode.AppendChild(tmpElement)

            'User
            If RunTime And Not IsNothing(d) Then
                ' Each destination's user gets a full User element, including a ManagedUsers list,
                ' through the same builder used for the originator.
                tmpElement = CreateUserXML(destinationNode, "User", True, d.User)
            Else
                tmpElement = CreateUserXML(destinationNode, "User", True)
            End If
            destinationNode.AppendChild(tmpElement)

            Return destinationNode
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Wraps a destination's event instances in an EventInstances element with a Count attribute.
    ''' It uses the same one-placeholder rule for empty, missing and Nothing entries as the other
    ''' collection builders.
    ''' </summary>
    Private Function CreateEventInstancesXML(ByVal ParentNode As System.Xml.XmlElement, Optional ByVal EventInstances As Object = Nothing) As System.Xml.XmlElement
        Try
            Dim eventInstancesNode As System.Xml.XmlNode = oXMLDoc.CreateElement("EventInstances")
            Dim tmpAttr As System.Xml.XmlAttribute
            Dim oEventInstances As Object = EventInstances
            Dim tmpElement As System.Xml.XmlElement
            ParentNode.AppendChild(eventInstancesNode)

            If RunTime And Not IsNothing(EventInstances) Then
                Dim i As Integer = 0
                ' For one event instance, one EventInstance is written and Count is "1". For an
                ' empty collection, one empty EventInstance is written and Count is "0".
                If oEventInstances.Count > 0 Then
                    For i = 0 To EventInstances.Count - 1
                        If Not IsNothing(EventInstances.Item(i)) Then
                            tmpElement = CreateEventInstanceXML(eventInstancesNode, "EventInstance", EventInstances.Item(i))
                        Else
                            tmpElement = CreateEventInstanceXML(eventInstancesNode, "EventInstance")
                        End If
                    Next
                Else
                    tmpElement = CreateEventInstanceXML(eventInstancesNode, "EventInstance")
                End If
            Else
                tmpElement = CreateEventInstanceXML(eventInstancesNode, "EventInstance")
            End If
            ' The EventInstance elements were attached inside CreateEventInstanceXML; re-appending
            ' the last one leaves the order unchanged.
            eventInstancesNode.AppendChild(tmpElement)

            'Count
            tmpAttr = oXMLDoc.CreateAttribute("Count")
            If RunTime And Not IsNothing(oEventInstances) Then
                tmpAttr.Value = oEventInstances.Count
            End If
            eventInstancesNode.Attributes.Append(tmpAttr)

            Return eventInstancesNode
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Serializes one event instance as ExpectedDuration, FinishDate, ID, Priority and StartDate
    ''' attributes plus a Status child. The Status goes through the destination status helper.
    ''' </summary>
    Private Function CreateEventInstanceXML(ByVal ParentNode As System.Xml.XmlElement, ByVal RootNodeText As String, Optional ByVal EventInstance As Object = Nothing) As System.Xml.XmlElement
        Try
            Dim eventNode As System.Xml.XmlNode = oXMLDoc.CreateElement(RootNodeText)
            Dim oEventInstance As Object = EventInstance
            Dim tmpAttr As System.Xml.XmlAttribute
            Dim tmpElement As System.Xml.XmlElement
            ParentNode.AppendChild(eventNode)

            'ExpectedDuration
            tmpAttr = oXMLDoc.CreateAttribute("ExpectedDuration")
            If RunTime And Not IsNothing(oEventInstance) Then
                tmpAttr.Value = oEventInstance.ExpectedDuration
            End If
            eventNode.Attributes.Append(tmpAttr)

            'FinishDate
            tmpAttr = oXMLDoc.CreateAttribute("FinishDate")
            If RunTime And Not IsNothing(oEventInstance) Then
                tmpAttr.Value = oEventInstance.FinishDate
            End If
            eventNode.Attributes.Append(tmpAttr)

            'ID
            tmpAttr = oXMLDoc.CreateAttribute("ID")
            If RunTime And Not IsNothing(oEventInstance) Then
                tmpAttr.Value = oEventInstance.ID
            End If
            eventNode.Attributes.Append(tmpAttr)

            'Priority
            tmpAttr = oXMLDoc.CreateAttribute("Priority")
            If RunTime And Not IsNothing(oEventInstance) Then
                tmpAttr.Value = oEventInstance.Priority
            End If
            eventNode.Attributes.Append(tmpAttr)

            'StartDate
            tmpAttr = oXMLDoc.CreateAttribute("StartDate")
            If RunTime And Not IsNothing(oEventInstance) Then
                tmpAttr.Value = oEventInstance.StartDate
            End If
            eventNode.Attributes.Append(tmpAttr)

            'Status
            If RunTime And Not IsNothing(oEventInstance) Then
                tmpElement = CreateActInstDestStatusXML(eventNode, "Status", oEventInstance.Status)
            Else
                tmpElement = CreateActInstDestStatusXML(eventNode, "Status")
            End If
            eventNode.AppendChild(tmpElement)

            Return eventNode
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes a destination type as ToString text under RootNodeText. It is empty in design mode or
    ''' when the value is Nothing, following the same pattern as the status helpers.
    ''' </summary>
    Private Function CreateDestinationTypeXML(ByVal ParentNode As System.Xml.XmlElement, ByVal RootNodeText As String, Optional ByVal DestinationType As Object = Nothing) As System.Xml.XmlElement
        Try
            Dim destinationTypeNode As System.Xml.XmlNode = oXMLDoc.CreateElement(RootNodeText)
            Dim oDestinationType As Object = DestinationType
            ParentNode.AppendChild(destinationTypeNode)

            If RunTime And Not IsNothing(oDestinationType) Then
                destinationTypeNode.InnerText = oDestinationType.ToString()
            End If

            Return destinationTypeNode
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function


End Class
