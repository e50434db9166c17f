''' <summary>
''' Numeric value with an optional unit, mapped to element text and a unit attribute. The
''' constructor widens its Decimal argument to the stored Double, which holds about 15 to 17
''' significant digits.
''' </summary>
Public Class UnitValue
    Inherits ObjectBase

    Private mValue As Double
    Private mUnit As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal value As Decimal, Optional ByVal unit As String = Nothing)
        mValue = value
        mUnit = unit
    End Sub

    <Fi2Attribute("unit")> _
    Public Property Unit() As String
        Get
            Return mUnit
        End Get
        Set(ByVal value As String)
            mUnit = value
        End Set
    End Property

    <Fi2Text()> _
    Public Property Value() As Double
        Get
            Return mValue
        End Get
        Set(ByVal value As Double)
            mValue = value
        End Set
    End Property

End Class
