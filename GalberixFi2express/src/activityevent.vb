' Models one scheduled activity event for XML exchange, pairing planned dates and estimated cost
' with actual dates, actual cost and a status. Each property carries both an XmlSerializer element
' name and a Fi2 element name. The Order values fix the sequence in which XmlSerializer writes and
' expects the child elements. The collection class holds several events.
Imports System.Xml.Serialization
Imports Schema = System.Xml.Schema
<Serializable(), Fi2Serializable("activityevent"), DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.1432"), System.ComponentModel.DesignerCategory("code")>
Public Class ActivityEvent
    Inherits ElementBase

    ''' <summary>
    ''' Order values rise in steps of ten from 100 to 180. XmlSerializer requires every serialized
    ''' member of this type to have an Order once any does, so a new property needs one that places
    ''' it in sequence.
    ''' </summary>
    <Fi2Element("orderno", 100), _
     XmlElement("fi2activityevent_orderno", Form:=Schema.XmlSchemaForm.Unqualified, Order:=100)> Public Property OrderNo() As String
    <Fi2Element("name"), _
     XmlElement("fi2activityevent_name", Form:=Schema.XmlSchemaForm.Unqualified, Order:=110)> Public Property Name() As String
    ''' <summary>
    ''' DataType date writes only the calendar date, so any time of day in these values is dropped
    ''' when serialized.
    ''' </summary>
    <Fi2Element("startdate"), _
     XmlElement("fi2activityevent_startdate", DataType:="date", Form:=Schema.XmlSchemaForm.Unqualified, Order:=120)> Public Property StartDate() As Date?
    <Fi2Element("enddate"), _
     XmlElement("fi2activityevent_enddate", DataType:="date", Form:=Schema.XmlSchemaForm.Unqualified, Order:=130)> Public Property EndDate() As Date?
    <Fi2Element("estcost"), _
     XmlElement("fi2activityevent_estcost", Form:=Schema.XmlSchemaForm.Unqualified, Order:=140)> _
    Public Property EstCost() As CurrencyValue
    <Fi2Element("actualcost"), _
     XmlElement("fi2activitevent_actualcost", Form:=Schema.XmlSchemaForm.Unqualified, Order:=150)> _
    Public Property ActualCost() As CurrencyValue

    <Fi2Element("actstartdate"), _
     XmlElement("fi2activityevent_actstartdate", DataType:="date", Form:=Schema.XmlSchemaForm.Unqualified, Order:=160)> Public Property ActStartDate() As Date?
    <Fi2Element("actenddate"), _
     XmlElement("fi2activityevent_actenddate", DataType:="date", Form:=Schema.XmlSchemaForm.Unqualified, Order:=170)> Public Property ActEndDate() As Date?
    <Fi2Element("status"), _
     XmlElement("fi2activityevent_status", Form:=Schema.XmlSchemaForm.Unqualified, Order:=180)> Public Property Status() As Value


End Class


Public Class ActivityEventCollection
    Inherits Fi2ObjectCollection(Of ActivityEvent)

End Class
