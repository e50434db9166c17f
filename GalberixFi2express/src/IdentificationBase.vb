' Holds an identifier string together with optional usage, owner and origin strings, for
' subclasses such as Id and SysId. The id is marked as the element's text through Fi2Text and
' XmlText, while the other three carry Fi2Attribute names, so they map to attributes of that same
' element.
Imports System.Xml.Serialization

Public Class IdentificationBase
    Inherits ObjectBase
    Implements System.ICloneable

    Private usageField As String
    Private ownerField As String
    Private originField As String
    Private valueField As String

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The single-argument form leaves usage, owner and origin as Nothing.
    ''' </summary>
    Public Sub New(ByVal id As String)
        Me.New(id, Nothing, Nothing, Nothing)
    End Sub

    Public Sub New(ByVal id As String, ByVal usage As String, ByVal owner As String, ByVal origin As String)
        MyBase.New()
        Me.usageField = usage
        Me.ownerField = owner
        Me.originField = origin
        Me.valueField = id
    End Sub

    Private Function GetFi2Name() As String
        ' For an Id instance this gives "fi2_id", and for a SysId "fi2_sysid".
        Return "fi2_" & Me.GetType.Name.ToLower
    End Function

    <Fi2Attribute("usage")> _
    Public Property Usage() As String
        Get
            Return Me.usageField
        End Get
        Set(ByVal value As String)
            Me.usageField = value
        End Set
    End Property


    <Fi2Attribute("owner")> _
    Public Property Owner() As String
        Get
            Return Me.ownerField
        End Get
        Set(ByVal value As String)
            Me.ownerField = value
        End Set
    End Property

    <Fi2Attribute("origin")> _
    Public Property Origin() As String
        Get
            Return Me.originField
        End Get
        Set(ByVal value As String)
            Me.originField = value
        End Set
    End Property


    <Fi2Text(), XmlText()> _
    Public Property Id() As String
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As String)
            Me.valueField = value
        End Set
    End Property

    ''' <summary>
    ''' A shallow copy is enough here since every field is an immutable String.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

End Class
