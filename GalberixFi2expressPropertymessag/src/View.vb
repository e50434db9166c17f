' Reads and writes one property view as id and usage attributes followed by its item elements,
' which are handled through Extra. The view Number is neither read nor written here.
' ViewCollection chooses the subclass by number.
Imports System.Xml.Serialization
Imports System.Xml.Schema
Imports System.ComponentModel

Public Class View
    Inherits ViewBase
    Implements IXmlSerializable


    Private mNumber As SByte
    Private mUsage As String


#Region "Constructors"

    Public Sub New()
        MyBase.New()
        ' Minus one is the number that ViewCollection maps to a custom property view.
        mNumber = -1
    End Sub

    Public Sub New(ByVal number As SByte)
        MyBase.new()
        mNumber = number
    End Sub

#End Region

#Region "Properties"

    'number of property view. 0 for flat property view and -1 for custom propertyview. Stored as SByte
    Public Property Number() As SByte
        Get
            Return mNumber
        End Get
        Set(ByVal value As SByte)
            mNumber = value
        End Set
    End Property

    Public Property Usage() As String
        Get
            Return mUsage
        End Get
        Set(ByVal value As String)
            mUsage = value
        End Set
    End Property

#End Region

#Region "Methods"

    <EditorBrowsable(EditorBrowsableState.Never)> _
      Public Function GetSchema() As System.Xml.Schema.XmlSchema Implements System.Xml.Serialization.IXmlSerializable.GetSchema
        Throw New NotImplementedException
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overridable Sub ReadXml(ByVal reader As System.Xml.XmlReader) Implements System.Xml.Serialization.IXmlSerializable.ReadXml
        ' Expects the reader on the view start tag, and the attributes must be read before Read
        ' leaves it.
        IdAttribute = reader("id")
        mUsage = reader("usage")

        ' Taken before Read, because IsEmptyElement describes only the node the reader is on.
        Dim isEmpty = reader.IsEmptyElement
        reader.Read()
        ' An empty view has no end tag.
        If isEmpty Then Return
        Extra.ReadViewItemCollection(reader, Me.ViewItems)
        ' Consumes the view end tag on which the item loop stopped.
        reader.Read()
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overridable Sub WriteXml(ByVal writer As System.Xml.XmlWriter) Implements System.Xml.Serialization.IXmlSerializable.WriteXml
        Extra.WriteOptionalAttribute(writer, "id", Me.IdAttribute)
        Extra.WriteOptionalAttribute(writer, "usage", mUsage)
        Extra.WriteViewItemCollection(writer, Me.ViewItems)
    End Sub


#End Region

End Class
