' Declares the valueunit Fi2 entity: a number, a factor and a base value given in currency.
Imports System.Xml.serialization
Imports GalberixFi2Express

<Fi2Serializable("valueunit")> _
  Partial Public Class ValueUnit
    Inherits StandardBase

    <Fi2Element("number")> _
      <System.Xml.Serialization.XmlElementAttribute("valueunit_number", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=100)> _
    Public Property Number() As String

    ''' <summary>
    ''' Factor is a string, so it is not parsed or checked as a number here.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("valueunit_factor", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=110)> _
    <Fi2Element("factor")> _
    Public Property Factor() As String


    ''' <summary>
    ''' BaseValue stays Nothing until it is assigned.
    ''' </summary>
    <Fi2Element("basevalue")> _
    <System.Xml.Serialization.XmlElementAttribute("valueunit_basevalue", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=120)> _
    Public Property BaseValue() As CurrencyValue
End Class

Public Class ValueUnitCollection
    Inherits Fi2ObjectCollection(Of ValueUnit)

End Class
