''' <summary>
''' An amount as element text with its currency attribute.
''' </summary>
Public Class CurrencyValue
    Inherits ObjectBase

    <Fi2Attribute("currency")> _
    Public Property Currency As String

    <Fi2Text()> _
    Public Property Value As Double
End Class
