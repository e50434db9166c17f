''' <summary>
''' Language-tagged text for the message model, with the text mapped to element content and the
''' language code to the lang attribute through the Fi2 attributes. The collection builds each item
''' and appends it in one call.
''' </summary>
Public Class LangString
    Inherits ObjectBase

    Private mValue As String
    Private mLang As String

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Chains to the two-argument constructor with a Nothing language, so no lang value is set.
    ''' </summary>
    Public Sub New(ByVal name As String)
        Me.New(name, Nothing)
    End Sub

    Public Sub New(ByVal name As String, ByVal lang As String)
        mValue = name
        mLang = lang
    End Sub

    <Fi2Attribute("lang")> _
    Public Property Lang() As String
        Get
            Return mLang
        End Get
        Set(ByVal value As String)
            mLang = value
        End Set
    End Property

    <Fi2Text()> _
    Public Property Text() As String
        Get
            Return mValue
        End Get
        Set(ByVal value As String)
            mValue = value
        End Set
    End Property

End Class

Public Class LangStringCollection
    Inherits Fi2ObjectCollection(Of LangString)

    ''' <summary>
    ''' Returns the appended item so the caller can keep setting its properties.
    ''' </summary>
    Public Overloads Function Add(ByVal name As String) As LangString
        Dim item As LangString
        item = New LangString(name)
        MyBase.Add(item)
        Return item
    End Function

    Public Overloads Function Add(ByVal name As String, ByVal lang As String) As LangString
        Dim item As LangString
        item = New LangString(name, lang)
        MyBase.Add(item)
        Return item
    End Function

End Class
