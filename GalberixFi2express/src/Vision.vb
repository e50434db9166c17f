Imports GalberixFi2Express

<Fi2Serializable("vision")> _
 Partial Public Class Vision
     Inherits NamedAndDescribedStandardBase

 End Class

 Partial Public Class VisionCollection
     Inherits Fi2ObjectCollection(Of Vision)

 End Class
