' Declares a business idea as a named, described record with no extra fields, together with a
' typed collection of ideas.
Imports System.Xml.Serialization
<Serializable(), System.ComponentModel.DesignerCategory("code"), System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.1432"), Fi2Serializable("businessidea")>
Public Class BusinessIdea
    Inherits NamedAndDescribedStandardBase

End Class
Public Class BusinessIdeaCollection
    Inherits Fi2ObjectCollection(Of BusinessIdea)
End Class
