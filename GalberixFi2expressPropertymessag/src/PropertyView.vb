Imports System.Xml.Serialization
Imports System.Xml.Schema

Partial Public Class PropertyView001
    Inherits View

    ''' <summary>
    ''' The number ties the class to ViewCollection.Add, which finds Add(1) by the name
    ''' propertyview001.
    ''' </summary>
    Public Sub New()
        ' View.New(SByte) stores this value in Number. Going through the parameterless View
        ' constructor instead would leave -1, the custom-view marker.
        MyBase.New(1)
    End Sub
End Class

Partial Public Class PropertyView002
    Inherits View

    Public Sub New()
        ' This value must match the class name's digits, because ViewCollection.Add(2) pads 2 to
        ' "002" and looks for propertyview002.
        MyBase.New(2)
    End Sub
End Class

Partial Public Class PropertyView003
    Inherits View

    Public Sub New()
        ' View.WriteXml does not write Number, so after a document is read the view gets this
        ' value only from the class that was created.
        MyBase.New(3)
    End Sub
End Class

Partial Public Class PropertyView004
    Inherits View

    Public Sub New()
        MyBase.New(4)
    End Sub
End Class

Partial Public Class PropertyView005
    Inherits View

    Public Sub New()
        MyBase.New(5)
    End Sub
End Class
Partial Public Class PropertyView006
    Inherits View

    Public Sub New()
        MyBase.New(6)
    End Sub
End Class

Partial Public Class PropertyView007
    Inherits View

    Public Sub New()
        MyBase.New(7)
    End Sub
End Class

Partial Public Class PropertyView008
    Inherits View

    Public Sub New()
        MyBase.New(8)
    End Sub
End Class

Partial Public Class PropertyView009
    Inherits View

    Public Sub New()
        MyBase.New(9)
    End Sub
End Class

Partial Public Class PropertyView011
    Inherits View

    Public Sub New()
        ' ToString("000") pads to at least three digits, so Add(11) builds propertyview011.
        MyBase.New(11)
    End Sub
End Class

Partial Public Class PropertyView012
    Inherits View

    Public Sub New()
        MyBase.New(12)
    End Sub
End Class


Partial Public Class PropertyView013
    Inherits View

    Public Sub New()
        MyBase.New(13)
    End Sub
End Class
Partial Public Class PropertyView014
    Inherits View

    Public Sub New()
        MyBase.New(14)
    End Sub
End Class

Partial Public Class PropertyView015
    Inherits View

    Public Sub New()
        ' Add takes an SByte, and its largest value, 127, still fits the three-digit names.
        MyBase.New(15)
    End Sub
End Class

Partial Public Class PropertyView016
    Inherits View

    Public Sub New()
        ' Names carry three digits, so Add(16) finds this class as propertyview016.
        MyBase.New(16)
    End Sub
End Class
