' A view whose ViewItems collection creates untyped items, which pass that setting on to their
' children.
Partial Public Class PropertyViewCustom
    Inherits View

    Public Sub New()

        ViewItems.IsUntyped = True
    End Sub

End Class
