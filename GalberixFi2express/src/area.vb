' Models a measured area made of a code, a scheme, a value with unit, status classes, measurement
' metadata, shapes and a perimeter. A short constructor sets just the code and value.
' AreaCollection.Add builds and stores an area from the same three inputs. Statuses and shapes are
' written as repeated elements without a wrapper.
Imports System.Xml.Serialization
Imports Schema = System.Xml.Schema
<Serializable(), Fi2Serializable("area")>
<System.ComponentModel.DesignerCategory("code"), System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.1432")> _
Public Class Area
    Inherits ObjectBase

    <XmlElement("fi2area_code", Form:=Schema.XmlSchemaForm.Unqualified), _
     Fi2Element("code", 100)> _
    Public Property Code() As String

    <XmlElement("fi2area_scheme", Form:=Schema.XmlSchemaForm.Unqualified), _
     Fi2Element("scheme")> _
    Public Property Scheme() As Scheme

    <XmlElement("fi2area_value", Form:=Schema.XmlSchemaForm.Unqualified), _
     Fi2Element("value")> _
    Public Property Value() As UnitValue

    ''' <summary>
    ''' Status and Shapes start as empty collections; the other reference properties stay Nothing
    ''' until set.
    ''' </summary>
    <XmlElement("fi2area_status", Form:=Schema.XmlSchemaForm.Unqualified), _
     Fi2Collection("", "status")> _
    Public Property Status() As New ClassCollection
    <XmlElement("fi2area_measuredby", Form:=Schema.XmlSchemaForm.Unqualified), _
       Fi2Element("measuredby")> _
      Public Property MeasuredBy() As String
    ''' <summary>
    ''' DataType date keeps only the calendar date of MeasuredDate when serialized.
    ''' </summary>
    <XmlElement("fi2area_measureddate", Form:=Schema.XmlSchemaForm.Unqualified, DataType:="date"), _
    Fi2Element("measureddate")> _
    Public Property MeasuredDate() As Date?
    <XmlElement("fi2area_measuretype", Form:=Schema.XmlSchemaForm.Unqualified), _
       Fi2Element("measuretype")> _
      Public Property MeasureType() As String
    <XmlElement("fi2area_derivedfrom", Form:=Schema.XmlSchemaForm.Unqualified), _
       Fi2Element("derivedfrom")> _
      Public Property DerivedFrom() As String

    <XmlElement("fi2area_shape", Form:=Schema.XmlSchemaForm.Unqualified), _
     Fi2Collection("", "shape")> _
    Public Property Shapes() As New ShapeCollection


    <XmlElement("fi2area_perimeter", Form:=Schema.XmlSchemaForm.Unqualified), _
     Fi2Element("perimeter")> _
    Public Property Perimeter() As UnitValue
    Public Sub New()
    End Sub
    ''' <summary>
    ''' The decimal and optional unit are handed to the UnitValue constructor. For example,
    ''' Area("A1", 120.5D, "m2") gets code A1 and a UnitValue built from 120.5 and "m2", while all
    ''' other fields stay unset.
    ''' </summary>
    Public Sub New(ByVal code As String, ByVal value As Decimal, Optional ByVal unit As String = Nothing)
        Me.Code = code
        Me.Value = New UnitValue(value, unit)
    End Sub
End Class
Public Class AreaCollection
    Inherits Fi2ObjectCollection(Of Area)
    Public Overloads Function Add(ByVal code As String, ByVal value As Decimal, Optional ByVal unit As String = Nothing) As Area
        Dim area As New Area(code, value, unit)
        MyBase.Add(area)
        Return area
    End Function
End Class
