' Describes an activity space as a named record with an optional utilization degree and repeated
' requirement values, plus a typed collection of such spaces.
Imports System.Xml.Serialization
Imports Schema = System.Xml.Schema
<Serializable(), Fi2Serializable("actsp"), System.ComponentModel.DesignerCategory("code"), System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.1432"), DebuggerStepThrough()>
Public Class ActivitySpace
    Inherits NamedStandardBase

    ''' <summary>
    ''' Nullable, so a space can leave the degree unset instead of reporting zero.
    ''' </summary>
    <XmlElement("fi2actsp_utalizdegree", Form:=Schema.XmlSchemaForm.Unqualified, Order:=110), Fi2Element("utalizdegree", 100)> Public Property UtilizedDegree() As Double?
    <XmlElement("fi2actsp_req", Form:=Schema.XmlSchemaForm.Unqualified, Order:=120), Fi2Collection("", "req")> Public Property Reqs() As ValueCollection
End Class
Public Class ActivitySpaceCollection
    Inherits Fi2ObjectCollection(Of ActivitySpace)
End Class
