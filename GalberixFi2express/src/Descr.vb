''' <summary>
''' A descr element with only the members it inherits.
''' </summary>
<Fi2Serializable("descr")> _
Public Class Descr
    Inherits DescribedStandardBase
End Class

Public Class DescrCollection
    Inherits Fi2ObjectCollection(Of Descr)
End Class
