' Declares the resuserate Fi2 entity, a named and described object that carries a list of resource
' usages.
Imports GalberixFi2Express

<Serializable()> _
<Fi2Serializable("resuserate")> _
Partial Public Class ResUseRate
    Inherits NamedAndDescribedStandardBase

    ''' <summary>
    ''' Starts as an empty collection, so it is not Nothing after construction.
    ''' </summary>
    <Fi2Collection("", "usage", 100)> _
    <System.Xml.Serialization.XmlElementAttribute("fi2resuserate_usage", Order:=100)> _
    Public Property Usages() As New ResourceUsageCollection

End Class
Public Class ResUseRateCollection
    Inherits Fi2ObjectCollection(Of ResUseRate)
End Class
