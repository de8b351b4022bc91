' Copies an object's public properties and fields to a flat XML string, and back again by name
' through late binding. XMLFromClass writes one element per member, with a Type attribute of
' "Property" for simple types in InternalObjectsToHandle, "PropertyCollection" for
' PropertyCollection values, or "Object" for types registered in ObjectsToHandle, whose own XML
' property supplies the inner markup. ClassFromXML reads the root's children and dispatches on
' that attribute. Nested types must be registered before writing and need a readable and writable
' XML property. While reading, a failure on one member is swallowed and the rest still load.
Imports System.Collections
Imports System.Xml
Imports System.Reflection
''' <summary>
''' XMLHelper, allows to easy handle data writing and reading to and from XML.
''' </summary>
Public Class XMLHelper

  Public ObjectsToHandle As New ArrayList

  ''' <summary>
  ''' Membership is tested against the value's exact runtime type, so an enum or Decimal member is
  ''' skipped unless its type is in ObjectsToHandle.
  ''' </summary>
  Private InternalObjectsToHandle As New ArrayList

  Public Sub ClassFromXML(ByRef obj As Object, ByVal psXML As String)

    Dim xd As New XmlDocument
    ' No external resources referenced by the markup are fetched while loading.
    xd.XmlResolver = Nothing
    xd.LoadXml(psXML)

    Dim xn As XmlNode
    For Each xn In xd.FirstChild.ChildNodes

      Dim sType As String
      Try
        ' A child without a Type attribute, or a text node with no attributes, throws here and
        ' falls through as an empty type, so it is ignored.
        sType = xn.Attributes("Type").Value
      Catch
        sType = String.Empty
      End Try

      Select Case sType.ToLower
        Case "property"
          '// Handle as property
          Try
            ' Late binding converts the string to the property's type, e.g. "True" to Boolean;
            ' unknown names and failed conversions are ignored.
            CallByName(obj, xn.Name, CallType.Let, xn.InnerText)
          Catch ex As Exception
          End Try

        Case "propertycollection"

          Try
            CallByName(obj, xn.Name, CallType.Set, PropertyCollectionFromXML(xn.OuterXml))
          Catch ex As Exception

          End Try

        Case "object"


          '// An Embedded object.
          Try
            Dim [on] As Object = CallByName(obj, xn.Name, CallType.Get)
            ' The member must already hold an instance; its XML property receives the element's
            ' inner markup, and a Nothing member is skipped through the error.
            CallByName([on], "XML", CallType.Let, xn.InnerXml)
            [on] = Nothing
          Catch ex As Exception
          End Try

      End Select

    Next
    xn = Nothing
    xd = Nothing

  End Sub

  Public Function PropertyCollectionFromXML(ByVal psXML As String) As PropertyCollection

    Dim xd As New XmlDocument
    xd.XmlResolver = Nothing
    xd.LoadXml(psXML)

    PropertyCollectionFromXML = New PropertyCollection
    Dim xn As XmlNode
    For Each xn In xd.FirstChild.ChildNodes
      Try
        PropertyCollectionFromXML.Add(xn.Name, xn.InnerText)
      Catch
        ' If Add throws, the value is set through Item instead.
        PropertyCollectionFromXML.Item(xn.Name) = xn.InnerText
      End Try
    Next

    xd = Nothing

  End Function

  Public Function XMLFromPropertyCollection(ByVal psRootName As String, ByRef o As PropertyCollection) As XmlNode

    Dim xd As New XmlDocument
    Dim ot As Type = o.GetType
    xd.LoadXml("<" & psRootName & "></" & psRootName & "> ")

    Dim xe As Xml.XmlElement
    For Each psn As String In o.PropertyNamesList
      xe = xd.CreateNode(XmlNodeType.Element, psn, "")
      xe.InnerText = o.Item(psn)
      xd.DocumentElement.AppendChild(xe)
    Next

    ' The node belongs to a private document, so XMLFromClass copies its InnerXml rather than
    ' appending the node.
    XMLFromPropertyCollection = xd.FirstChild

  End Function

  Public Function XMLFromClass(ByVal o As Object, Optional ByVal psRootName As String = Nothing) As String

    Dim xd As New XmlDocument
    Dim xe As Xml.XmlElement

    If Not psRootName Is Nothing Then
      xd.LoadXml("<" & psRootName & "></" & psRootName & "> ")
    Else
      xd.LoadXml("<xml></xml> ")
    End If

    'Get Properties First

    Dim ot As Type = o.GetType
    ' GetMembers returns only public members. A member named xml in any letter case is excluded,
    ' so the object's own XML property is not written into itself.
    Dim members As MemberInfo() = ot.GetMembers

    Dim m As MemberInfo
    For Each m In members

      If m.MemberType = MemberTypes.Property Or m.MemberType = MemberTypes.Field Then
        If m.Name.ToLower <> "xml" Then

          xe = xd.CreateNode(XmlNodeType.Element, m.Name, "")
          Dim v As Object = CallByName(o, m.Name, CallType.Get)
          ' A Nothing value writes no element, so ClassFromXML leaves that member unchanged.
          If v Is Nothing Then Continue For

          If InternalObjectsToHandle.Contains(v.GetType) Then

            '
            ' Internally handled types should have their values saved like this ...
            '

            If TypeOf v Is PropertyCollection Then
              Dim mt As XmlAttribute = xd.CreateNode(XmlNodeType.Attribute, "Type", "")
              mt.InnerText = "PropertyCollection"

              xe.Attributes.Append(mt)

              xe.InnerXml = XMLFromPropertyCollection(m.Name, v).InnerXml
              xd.DocumentElement.AppendChild(xe)
            Else
              ' ToString uses the current culture, so Date and floating-point text follows that
              ' culture's format.
              xe.InnerText = CallByName(o, m.Name, CallType.Get).ToString
              Dim mt As XmlAttribute = xd.CreateNode(XmlNodeType.Attribute, "Type", "")
              mt.InnerText = "Property"

              xe.Attributes.Append(mt)

              xd.DocumentElement.AppendChild(xe)
            End If

          Else

            '
            ' These are our special classes which should already implement an XML property ...
            '
            Dim sXML As String = ""

            If ObjectsToHandle.Contains(v.GetType) Then
              sXML = CallByName(v, "XML", CallType.Get)

              'Ok Item Handled let's see about the rest ...
              xe.InnerXml = sXML
              Dim mt As XmlAttribute = xd.CreateNode(XmlNodeType.Attribute, "Type", "")
              mt.InnerText = "Object"

              xe.Attributes.Append(mt)

              xd.DocumentElement.AppendChild(xe)
            End If

          End If

        End If
      End If
    Next

    XMLFromClass = xd.OuterXml.ToString

  End Function

  Public Sub New()
    '// Now add the object types which need to be handled internally and these can also demand to be handled specially at a later stage.
    With InternalObjectsToHandle
      .Add(GetType(String))
      .Add(GetType(Boolean))
      .Add(GetType(Int64))
      .Add(GetType(Short))
      .Add(GetType(Integer))
      .Add(GetType(Long))
      .Add(GetType(Integer))
      .Add(GetType(Single))
      .Add(GetType(Double))
      .Add(GetType(Date))
      .Add(GetType(Byte))
      .Add(GetType(Char))
      .Add(GetType(Short))

      .Add(GetType(PropertyCollection))
    End With
  End Sub

End Class
