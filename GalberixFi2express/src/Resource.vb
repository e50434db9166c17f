' Declares the resource Fi2 entity, which has only the members of its named base.
Imports GalberixFi2Express

<Serializable()> _
<Fi2Serializable("resource")> _
Public Class Resource
	Inherits NamedStandardBase

End Class
