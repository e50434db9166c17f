''' <summary>
''' A class code with an optional scheme: fi2class_code and fi2class_scheme.
''' </summary>
<Fi2Serializable("class")> _
Public Class [Class]
    Inherits ObjectBase

    Public Sub New()
    End Sub

    ''' <summary>
    ''' A Scheme is created only when schemeId or schemeName is given.
    ''' </summary>
    Public Sub New(ByVal code As String, ByVal schemeId As String, ByVal schemeName As String)
        Me.Code = code
        If schemeId IsNot Nothing OrElse schemeName IsNot Nothing Then Me.Scheme = New Scheme(schemeId, schemeName)
    End Sub

    <Fi2Element("code")> _
    Public Property Code As String

    <Fi2Element("scheme")> _
    Public Property Scheme As Scheme
End Class

Public Class ClassCollection
    Inherits Fi2ObjectCollection(Of [Class])

    ''' <summary>
    ''' A given scheme takes the place of the one built from schemeId and schemeName.
    ''' </summary>
    Public Overloads Function Add(ByVal code As String, ByVal schemeId As String, ByVal schemeName As String, ByVal scheme As Scheme) As [Class]
        Dim item As New [Class](code, schemeId, schemeName)
        If scheme IsNot Nothing Then item.Scheme = scheme
        MyBase.Add(item)
        Return item
    End Function
End Class
