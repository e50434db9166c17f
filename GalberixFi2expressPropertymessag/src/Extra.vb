' Converts trees of view items to and from XML, with each item inside a wrapper element named
' fi2<type>item. ReadViewItemCollection turns each wrapper name back into a type, creates the
' matching item and lets that item's ReadXml read the inside. WriteViewItemCollection builds the
' same names when writing. ViewItem and UntypedViewItem call both routines again for their
' children, so reading and writing recurse down the tree.
Imports System.Xml
Imports System.Xml.Schema
Imports System.Xml.Serialization

Public Module Extra

    ''' <summary>
    ''' Skips the attribute only when the value is Nothing, so an empty string still gives an empty
    ''' attribute.
    ''' </summary>
    Public Sub WriteOptionalAttribute(ByVal writer As XmlWriter, ByVal attributeName As String, ByVal attributeValue As Object)
        If attributeValue IsNot Nothing Then
            writer.WriteAttributeString(attributeName, CStr(attributeValue))
        End If
    End Sub

    Friend Sub ReadViewItemCollection(ByVal reader As XmlReader, ByVal coll As ViewItemCollection, Optional ByVal untyped As Boolean = False)
        With reader
            ' Like with * matches any middle part, and the loop ends at the first content node
            ' that is not such an element, usually the parent's end tag.
            Dim wild As String = "fi2*item"
            While .MoveToContent = Xml.XmlNodeType.Element And .LocalName.ToLower Like wild
                'the wrapper element name fi2xxxitem gives the item name xxx
                '      fi2appareaitem   apparea
                '      fi2propertyitem  property
                Dim id As String = .Item("id")
                Dim elementName As String = .LocalName

                ' Drops fi2 (3 characters) and item (4 characters): fi2buildingitem has 15
                ' characters, so Substring(3, 8) gives building.
                Dim itemname = elementName.Substring(3, elementName.Length - 7)

                Dim wrapperViewItem As ViewItem
                ' In this case the reader stays on the wrapper start tag, so the identification is
                ' read from the wrapper itself, and that read also consumes the wrapper's end tag.
                If itemname = "propertyview" Then
                    wrapperViewItem = New ViewItem
                ElseIf itemname = "untyped" Then
                    itemname = .Item("itemtype")
                    ' Throws for an unknown type name and accepts any casing; Read then steps to
                    ' the identification element.
                    wrapperViewItem = New UntypedViewItem(Type.GetType("Galberix.Fi2Express." & itemname & ",GalberixFi2ExpressBase", True, True))
                    reader.Read()
                Else
                    wrapperViewItem = New ViewItem(Type.GetType("Galberix.Fi2Express." & itemname & ",GalberixFi2ExpressBase", True, True))
                    reader.Read()
                End If

                wrapperViewItem.IdAttribute = id
                wrapperViewItem.ReadXml(reader)
                'call Read as viewitem is an empty element - therefore without and end tag
                coll.Add(wrapperViewItem)
                If itemname <> "propertyview" Then
                    .Read()
                End If

            End While
        End With

    End Sub

    Friend Sub WriteViewItemCollection(ByVal writer As XmlWriter, ByVal coll As ViewItemCollection)
        With writer
            For Each item As ViewItem In coll
                Dim elementName As String
                If TypeOf item Is UntypedViewItem Then
                    elementName = "fi2untypeditem"
                Else
                    ' Needs ItemType set; type Building gives fi2buildingitem.
                    elementName = "fi2" & item.ItemType.Name.ToLower & "item"
                End If

                .WriteStartElement(elementName)
                item.WriteXml(writer)
                .WriteEndElement()
            Next
        End With
    End Sub

End Module
