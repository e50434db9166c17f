' Declares the strategy Fi2 entity, which has only the members of its named and described base.
Imports GalberixFi2Express

<Fi2Serializable("strategy")> _
Partial Public Class Strategy
    Inherits NamedAndDescribedStandardBase

End Class

Public Class StrategyCollection
    Inherits Fi2ObjectCollection(Of Strategy)
End Class
