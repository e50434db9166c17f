Imports GalberixFi2Express

Partial Public Class InterferenceCollection
	Inherits Fi2ObjectCollection(Of Interference)
End Class
