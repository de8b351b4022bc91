' Reads and writes values in an XML string or document by XPath, adding namespace prefixes so
' callers can write plain element names. Each module function loads the string into a new
' XmlFieldHelper and delegates to it; SetXMLValue then returns the document re-serialized. The
' helper's properties route into XMLValueInternal with an operation name ("GET", "GETNODE", "SET",
' "GetNodeList"), compared case-insensitively. A path containing "//" is evaluated as written
' after the document's own prefixes are registered; any other path is rebuilt step by step with
' generated prefixes. The namespace manager is a shared field that XMLValueInternal recreates on
' each call, and the prefix-registering methods fill it.
Imports System.Xml

Public Module XMLFieldMod

    ''' <summary>
    ''' Returns the inner text of the first node whose named attribute matches the value, ignoring
    ''' case. Nodes without attributes or without that attribute are skipped, and an empty string is
    ''' returned when nothing matches.
    ''' </summary>
    Public Function GetXmlValFromAttributeLookup(ByVal oXmlNodeList As XmlNodeList, ByVal AttributeName As String, ByVal AttributeValue As String) As String

        Dim oXmlNode As XmlNode
        Dim sRetVal As String = ""

        For Each oXmlNode In oXmlNodeList
            If oXmlNode.Attributes IsNot Nothing AndAlso oXmlNode.Attributes(AttributeName) IsNot Nothing AndAlso CStr(oXmlNode.Attributes(AttributeName).Value).ToUpper = AttributeValue.ToUpper Then
                sRetVal = oXmlNode.InnerText
                Exit For
            End If
        Next
        Return sRetVal
    End Function

    ''' <summary>
    ''' Null or whitespace-only XML is rejected before parsing. The value comes back as inner text
    ''' for "//" paths and as inner XML for other paths.
    ''' </summary>
    Public Function GetXMLValue(ByVal xml As String, ByVal XPath As String) As String
        If xml Is Nothing OrElse xml.Trim = "" Then
            Throw New System.Exception("XML value not supplied")
        End If
        Dim x As New XmlFieldHelper
        x.XML = xml
        Return x.XMLValue(XPath)
    End Function

    Public Function GetXMLNode(ByVal xml As String, ByVal XPath As String) As XmlNode
        If xml Is Nothing OrElse xml.Trim = "" Then
            Throw New System.Exception("XML value not supplied")
        End If
        Dim x As New XmlFieldHelper
        x.XML = xml
        Return x.XMLNode(XPath)
    End Function

    Public Function GetXMLNodeList(ByVal xml As String, ByVal XPath As String) As System.Xml.XmlNodeList
        If xml Is Nothing OrElse xml.Trim = "" Then
            Throw New System.Exception("XML value not supplied")
        End If
        Dim x As New XmlFieldHelper
        x.XML = xml
        Return x.XMLNodeList(XPath)
    End Function

    ''' <summary>
    ''' The XPath is trimmed before lookup, and the result is the whole document after the change,
    ''' not just the node.
    ''' </summary>
    Public Function SetXMLValue(ByVal xml As String, ByVal XPath As String, ByVal value As String) As String
        Dim x As New XmlFieldHelper
        x.XML = xml
        x.XMLValue(XPath.Trim) = value
        Return x.XML
    End Function

End Module

Public Class XmlFieldHelper
    ''' <summary>
    ''' Each helper owns one document, and setting XML replaces its contents.
    ''' </summary>
    Dim oXMLDoc As XmlDocument = New XmlDocument
    ''' <summary>
    ''' The manager is replaced on every XMLValueInternal call, and XMLValuesInternal also replaces
    ''' it when the root element has a namespace.
    ''' </summary>
    Dim oNSManager As XmlNamespaceManager

    Public Property XMLDoc() As XmlDocument
        Get
            Return oXMLDoc
        End Get
        Set(ByVal Value As XmlDocument)
            oXMLDoc = Value
        End Set
    End Property

    Public Property XML() As String
        Get
            Return oXMLDoc.OuterXml
        End Get
        Set(ByVal Value As String)
            ' Trimming lets input with leading whitespace load, since LoadXml rejects anything
            ' before an XML declaration.
            oXMLDoc.LoadXml(Value.Trim)
        End Set
    End Property

    ''' <summary>
    ''' As the default property, helper("a/b") reads or writes the value at that path.
    ''' </summary>
    Default Public Property XMLValue(ByVal XPath As String) As String
        Get
            Return CStr(GetXMLValue(oXMLDoc, XPath))
        End Get
        Set(ByVal Value As String)
            SetXMLValue(oXMLDoc, XPath, CStr(Value))
        End Set
    End Property

    Public ReadOnly Property XMLNode(ByVal XPath As String) As XmlNode
        Get
            Return CType(GetXMLNode(oXMLDoc, XPath), XmlNode)
        End Get
    End Property

    Friend ReadOnly Property XMLNodeList(ByVal psXPath As String) As XmlNodeList
        Get
            Return CType(XMLValueInternal(oXMLDoc, psXPath, Nothing, "GetNodeList"), XmlNodeList)
        End Get
    End Property

    Public Function GetXMLValue(ByVal poXMLDoc As XmlDocument, ByVal psXPath As String) As Object
        Return XMLValueInternal(poXMLDoc, psXPath, Nothing, "GET")
    End Function

    Public Function GetXMLNode(ByVal poXMLDoc As XmlDocument, ByVal psXPath As String) As Object
        Return XMLValueInternal(poXMLDoc, psXPath, Nothing, "GETNODE")
    End Function

    Public Function SetXMLValue(ByVal poXMLDoc As XmlDocument, ByVal psXPath As String, ByVal pValue As Object) As Object
        XMLValueInternal(poXMLDoc, psXPath, pValue, "SET")
    End Function

    ''' <summary>
    ''' Returns the single node at the path, which SetXMLValues uses as the parent for appending.
    ''' </summary>
    Public Function GetXMLValues(ByVal RepeatingXPath As String) As XmlNode
        Return CType(XMLValuesInternal(oXMLDoc, RepeatingXPath, Nothing, "Get"), XmlNode)
    End Function

    Public Function SetXMLValues(ByVal RepeatingXPath As String, ByVal newNode As XmlNode) As Object
        XMLValuesInternal(oXMLDoc, RepeatingXPath, newNode, "Set")
    End Function

    ''' <summary>
    ''' Works on the document element. When it has a namespace, every step of the path gets the "my"
    ''' prefix bound to that URI: "a/b" becomes "my:a/my:b/", and the trailing slash is cut.
    ''' Otherwise the path is used unchanged.
    ''' </summary>
    Private Overloads Function XMLValuesInternal(ByVal poXMLDoc As XmlDocument, ByVal RepeatingXPath As String, Optional ByVal newNode As XmlNode = Nothing, Optional ByVal psMethod As String = "SET") As Object
        Dim oXMLNode As XmlNode
        Try
            For Each oXMLNode In poXMLDoc.ChildNodes
                If oXMLNode.NodeType = XmlNodeType.Element Then
                    If Trim(oXMLNode.NamespaceURI) <> "" Then
                        Dim oNTable As XmlNameTable = poXMLDoc.NameTable
                        oNSManager = New XmlNamespaceManager(oNTable)
                        oNSManager.AddNamespace("my", oXMLNode.NamespaceURI)
                        Dim poXPath As String = RepeatingXPath
                        Dim arrXPath() As String = poXPath.Split(CChar("/"))
                        Dim sXPath As String
                        Dim i As Integer
                        For i = 0 To arrXPath.GetUpperBound(0)
                            sXPath = CStr(sXPath + ("my:" & arrXPath.GetValue(i) & "/"))
                        Next
                        sXPath = Mid(sXPath, 1, sXPath.Length - 1)
                        oXMLNode = poXMLDoc.SelectSingleNode(sXPath, oNSManager)
                    Else
                        oXMLNode = poXMLDoc.SelectSingleNode(RepeatingXPath)
                    End If
                End If
            Next
            If Not IsNothing(oXMLNode) Then
                ' "Set" in any letter case appends newNode under the found node; any other
                ' operation returns that node.
                If psMethod.ToLower() = "set" Then
                    oXMLNode.AppendChild(newNode)
                Else
                    Return oXMLNode
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Both strategies end in one SelectSingleNode or SelectNodes call. "set" writes InnerText on
    ''' the "//" route but InnerXml on the step-by-step route, and "get" reads the matching one.
    ''' </summary>
    Private Overloads Function XMLValueInternal(ByVal poXMLDoc As XmlDocument, ByVal psXPath As String, Optional ByVal pValue As Object = Nothing, Optional ByVal psMethod As String = "SET") As Object
        Dim oNode As XmlNode
        Dim oNodeList, oParentNodeList As XmlNodeList
        Dim arrNodes() As String
        Dim sTempXPath As String
        Dim sMatchTo As String = String.Empty
        Dim sXPath As String
        Dim bFlag As Boolean = False
        Dim i As Integer
        Try
            oParentNodeList = oXMLDoc.ChildNodes
            sXPath = psXPath
            Dim oNTable As XmlNameTable = oXMLDoc.NameTable
            oNSManager = New XmlNamespaceManager(oNTable)
            ' A "//" anywhere in the path selects this route, so the path must use prefixes the
            ' document itself declares.
            If InStr(sXPath, "//") > 0 Then
                AddNameSpacePrefixIntoHolder(oXMLDoc)
                ' A node list is returned before any null check, so an unmatched path gives an
                ' empty list rather than an error.
                If psMethod.ToLower() = "getnodelist" Then
                    oNodeList = oXMLDoc.SelectNodes(sXPath, oNSManager)
                    Return oNodeList
                Else
                    oNode = oXMLDoc.SelectSingleNode(sXPath, oNSManager)
                End If

                If psMethod.ToLower() = "set" Then
                    ' A Nothing value leaves the node unchanged instead of clearing it.
                    If Not pValue Is Nothing Then
                        oNode.InnerText = CStr(pValue)
                    End If
                ElseIf psMethod.ToLower() = "get" Then
                    Return oNode.InnerText
                ElseIf psMethod.ToLower() = "getnode" Then
                    Return oNode
                Else
                    ' An unrecognized operation name ends up as the generic resolution error
                    ' thrown below.
                    Throw New System.Exception("")
                End If
            Else
                ' One leading and one trailing slash are stripped so that splitting yields no
                ' empty first or last step.
                If sXPath.EndsWith("/") Then
                    sXPath = Left(sXPath, sXPath.Length - 1)
                End If
                If sXPath.StartsWith("/") Then
                    sXPath = Right(sXPath, sXPath.Length - 1)
                End If
                arrNodes = sXPath.Split(CChar("/"))
                sTempXPath = ""
                ' Each step is matched by local name against the element children of the node
                ' selected by the path built so far. Any caller prefix is dropped, and a prefix is
                ' written that is registered for the matched node's namespace.
                For i = 0 To arrNodes.GetUpperBound(0)

                    bFlag = False
                    ' From the second step on, the parent is found with the partial path minus its
                    ' trailing slash. If that selects nothing, the walk stops and the partial path
                    ' is evaluated as is.
                    If sTempXPath.Length > 0 Then
                        oNode = oXMLDoc.SelectSingleNode(Mid(sTempXPath, 1, sTempXPath.Length - 1), oNSManager)
                        If Not IsNothing(oNode) Then
                            oParentNodeList = oNode.ChildNodes
                        Else
                            bFlag = True
                            Exit For
                        End If
                    End If
                    ' In the first step the candidates are the document's top-level children set
                    ' before the try block.
                    For Each oNode In oParentNodeList
                        If oNode.NodeType = XmlNodeType.Element Then
                            If InStr(arrNodes.GetValue(i).Trim(), ":") > 0 Then
                                sMatchTo = arrNodes.GetValue(i).ToString().Trim().Split(CChar(":")).GetValue(1).ToString().Trim()
                            Else
                                sMatchTo = arrNodes.GetValue(i).Trim()
                            End If
                            If oNode.LocalName.Trim() = sMatchTo Then

                                ' Example: root and item both in one namespace URI. Step 0
                                ' registers "my0" and builds "my0:root/", then step 1 finds "my0"
                                ' already bound and builds "my0:root/my0:item/".
                                If Trim(oNode.NamespaceURI) <> "" Then
                                    If IsNothing(oNSManager.LookupPrefix(oNode.NamespaceURI)) Then
                                        oNSManager.AddNamespace("my" & i, oNode.NamespaceURI)
                                        sTempXPath = (sTempXPath & "my" & i & ":" & sMatchTo & "/")
                                    Else
                                        sTempXPath = (sTempXPath & oNSManager.LookupPrefix(oNode.NamespaceURI).Trim() & ":" & sMatchTo & "/")
                                    End If
                                Else
                                    sTempXPath = (sTempXPath & sMatchTo & "/")
                                End If

                                bFlag = True
                                Exit For
                            End If
                        End If
                    Next
                    ' A step with no matching child, such as "item[2]" whose predicate defeats the
                    ' name comparison, is appended exactly as written. An empty step clears the
                    ' built path.
                    If bFlag = False Then
                        If arrNodes.GetValue(i).Trim.Length > 0 Then
                            sTempXPath = CStr(sTempXPath + (arrNodes.GetValue(i) & "/"))
                        Else
                            sTempXPath = ""
                        End If
                    Else
                        bFlag = False
                    End If
                Next
                oNode = Nothing
                ' An empty built path, as from an empty XPath, ends in the resolution error.
                If sTempXPath.Length > 0 Then
                    If psMethod.ToLower() = "getnodelist" Then
                        oNodeList = oXMLDoc.SelectNodes(Mid(sTempXPath, 1, sTempXPath.Length - 1), oNSManager)
                        Return oNodeList
                    Else
                        oNode = oXMLDoc.SelectSingleNode(Mid(sTempXPath, 1, sTempXPath.Length - 1), oNSManager)
                        If psMethod.ToLower() = "set" Then
                            If Not pValue Is Nothing Then
                                ' Assigning InnerXml parses the value as markup, so text
                                ' containing "<" or "&" must already be escaped.
                                oNode.InnerXml = CStr(pValue)
                            End If
                        ElseIf psMethod.ToLower() = "get" Then
                            Return oNode.InnerXml
                        ElseIf psMethod.ToLower() = "getnode" Then
                            Return oNode
                        Else
                            Throw New System.Exception("")
                        End If
                    End If
                Else
                    Throw New System.Exception("")
                End If
            End If
        Catch exc As Exception
            Throw New Exception("XPath : """ & psXPath & """ could not be resolved on this document.")
        End Try
    End Function

    ''' <summary>
    ''' Registers the prefix and URI of each namespaced top-level node, recursing through
    ''' FindNextNode. The first URI seen for a prefix is kept. The shared manager must already
    ''' exist, which XMLValueInternal ensures. The returned string is the document's markup and is
    ''' not used by that caller.
    ''' </summary>
    Public Function AddNameSpacePrefixIntoHolder(ByVal oxmlDoc As XmlDocument) As String

        Dim oNode As XmlNode

        For Each oNode In oxmlDoc.ChildNodes
            If oNode.NamespaceURI.Length > 0 Then
                If Not oNSManager.HasNamespace(oNode.Prefix) Then
                    oNSManager.AddNamespace(oNode.Prefix, oNode.NamespaceURI)
                End If
                If oNode.ChildNodes.Count > 0 Then
                    FindNextNode(oxmlDoc, oNode)
                End If
            End If
        Next
        Return oxmlDoc.OuterXml()
    End Function

    Public Function FindNextNode(ByVal oxmlDoc As XmlDocument, ByVal oNode As XmlNode) As String

        Dim oNewNode As XmlNode

        ' Descent stops at any node without a namespace URI, so namespaced elements nested under
        ' an un-namespaced element are never registered.
        For Each oNewNode In oNode.ChildNodes
            If oNewNode.NamespaceURI.Length > 0 Then
                If Not oNSManager.HasNamespace(oNewNode.Prefix) Then
                    oNSManager.AddNamespace(oNewNode.Prefix, oNewNode.NamespaceURI)
                End If
                If oNewNode.ChildNodes.Count > 0 Then
                    FindNextNode(oxmlDoc, oNewNode)
                End If
            End If
        Next

    End Function

End Class
