' Polygon holds a vertex collection and an interference collection and can defer parsing them.
' When the inherited DelayedDeserialization flag is set, ReadXml stores the raw element in
' fi2docElement instead of parsing it. The first get or set of either property then calls
' DeserializeMe. DeserializeMe parses that element into a temporary Polygon through
' Utils.DeserializeFi2Element and copies both collections across.
Option Strict Off

Imports System.Xml
Imports System.Xml.Serialization

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Serializable()> _
Public Class Polygon
    Inherits ObjectBase
    Private fi2vertexField As New VertexCollection

    Private fi2interferenceField As New InterferenceCollection
    Public Sub New()
        Me.fi2docElement = Nothing
    End Sub
    Private Sub DeserializeMe()
        ' Switched off so the nested deserialization parses this element fully, rather than
        ' storing it again.
        DelayedDeserialization = False
        Dim parsed = Utils.DeserializeFi2Element(Of Polygon)(Me.fi2docElement, Me.fi2docElement.Name)
        DelayedDeserialization = True
        ' Cleared before the property setters below run; otherwise they would see the stored
        ' element and call DeserializeMe again.
        Me.fi2docElement = Nothing
        Me.Vertices = parsed.Vertices
        Me.Interferences = parsed.Interferences
    End Sub

    <Fi2CollectionAttribute("", "fi2vertex")> _
    <System.Xml.Serialization.XmlElementAttribute("fi2vertex", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Vertices() As VertexCollection
        Get
            If Not Me.fi2docElement Is Nothing Then DeserializeMe()

            Return Me.fi2vertexField
        End Get
        Set(ByVal value As VertexCollection)
            ' Parsing happens first so that a later parse cannot overwrite the value assigned
            ' here.
            If Not Me.fi2docElement Is Nothing Then DeserializeMe()
            Me.fi2vertexField = value
        End Set
    End Property
    <Fi2CollectionAttribute("", "fi2interference")> _
    <System.Xml.Serialization.XmlElementAttribute("fi2interference", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Interferences() As InterferenceCollection
        Get
            If Not Me.fi2docElement Is Nothing Then DeserializeMe()
            Return Me.fi2interferenceField
        End Get
        Set(ByVal value As InterferenceCollection)
            If Not Me.fi2docElement Is Nothing Then DeserializeMe()
            Me.fi2interferenceField = value
        End Set
    End Property
    Public Overloads Overrides Sub ReadXml(ByVal reader As System.Xml.XmlReader)
        If Me.DelayedDeserialization Then
            ' ReadOuterXml consumes the whole element and leaves the reader positioned after it.
            Dim xml = reader.ReadOuterXml
            Dim xmlDoc As New System.Xml.XmlDocument
            xmlDoc.LoadXml(xml)
            Me.fi2docElement = xmlDoc.DocumentElement
        Else
            MyBase.ReadXml(reader)
        End If
    End Sub
End Class
