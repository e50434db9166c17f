' Describes an activity as a named record whose requirement values are written as repeated
' fi2activity_req elements. A typed collection holds several activities.
Imports System.Xml.Serialization
Imports Schema = System.Xml.Schema
<Serializable(), Fi2Serializable("activity"), System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.1432"), System.ComponentModel.DesignerCategory("code"), DebuggerStepThrough()>
Public Class Activity
    Inherits NamedStandardBase
    <XmlElement("fi2activity_req", Form:=Schema.XmlSchemaForm.Unqualified, Order:=100), Fi2Collection("", "req", 100)>
    Public Property Req() As ValueCollection
End Class
Public Class ActivityCollection
    Inherits Fi2ObjectCollection(Of Activity)


End Class
