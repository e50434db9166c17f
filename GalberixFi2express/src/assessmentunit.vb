' Adds a period string to the standard record base for assessment units, and defines a typed
' collection of them.
Imports System.Xml.Serialization
<Serializable(), Fi2Serializable("assessmentunit")>
Public Class AssessmentUnit
    Inherits StandardBase
    <XmlElement("fi2assessmentunit_period", Order:=100), Fi2Element("period", 100)> Public Property Period() As String

End Class
Public Class AssessmentUnitCollection
    Inherits Fi2ObjectCollection(Of AssessmentUnit)
End Class
