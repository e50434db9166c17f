' Declares the salecontract Fi2 entity: the parties, the object sold as text, the price, the
' payment date and an annulment note, each mapped to an fi2salecontract_ element.
Imports System.Xml.serialization
Imports GalberixFi2Express
<Fi2Serializable("salecontract")> _
Public Class SaleContract
    Inherits DescribedStandardBase

    ''' <summary>
    ''' Actors starts as an empty collection; the other members stay Nothing until they are
    ''' assigned.
    ''' </summary>
    <Fi2Collection("", "actor", 100)> _
    <System.Xml.Serialization.XmlElementAttribute("fi2salecontract_actor", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Actors() As ActorCollection = New ActorCollection

    <Fi2Element("object", 110)> _
    <System.Xml.Serialization.XmlElementAttribute("fi2salecontract_object", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property [Object]() As String

    <Fi2Element("price")> _
    <System.Xml.Serialization.XmlElementAttribute("fi2salecontract_price", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Price() As CurrencyValue

    ''' <summary>
    ''' DataType date makes XmlSerializer write only the calendar date, so any time of day is lost
    ''' on a round trip; the Nullable type lets the date stay unset.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2salecontract_paymentdate", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> _
    <Fi2Element("paymentdate")> _
    Public Property PaymentDate() As System.Nullable(Of Date)

    <Fi2Element("annulment")> _
    <System.Xml.Serialization.XmlElementAttribute("fi2salecontract_annulment", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Annulment() As String

End Class
Partial Public Class SaleContractCollection
    Inherits Fi2ObjectCollection(Of SaleContract)
End Class
