' Id is an IdentificationBase whose ToString gives the identifier text, and IdCollection adds a
' one-call Add that builds an Id from its parts, stores it and returns it.
Imports System.Collections.ObjectModel
Imports System.Xml.Serialization

<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"),  _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class Id
    Inherits IdentificationBase

    Public Sub New()
		MyBase.New()
    End Sub

    Public Sub New( ByVal id as String, ByVal Optional usage as String = Nothing, ByVal Optional owner as String = Nothing, ByVal Optional origin as String = Nothing)
        MyBase.New(id, usage, owner, origin)
    End Sub

    Public Overrides Function ToString() As String
        Return MyBase.Id
    End Function


End Class

Public Class IdCollection
    Inherits Collection (Of Id)

    ''' <summary>
    ''' Returns the instance that was stored, so callers can set further properties on the item
    ''' already in the collection.
    ''' </summary>
    Public Overloads Function Add( ByVal id as String, ByVal Optional usage as String = Nothing, ByVal Optional owner as String = Nothing, ByVal Optional origin as String = Nothing) As Id
        Dim objId as new Id (id, usage, owner, origin)
        MyBase.Add (objId)
        Return objId
    End Function

End Class
