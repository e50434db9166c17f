' SysId is an IdentificationBase whose constructors pass id, usage, owner and origin through, and
' SysIdCollection adds an Add that builds a SysId from those parts, stores it and returns it.
Imports System.Collections.ObjectModel
Imports System.Xml.Serialization

<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"),  _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class SysId
    Inherits IdentificationBase 

    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' Unlike Id, this class declares no ToString override.
    ''' </summary>
    Public Sub New(id as String, ByVal Optional usage as String = Nothing, ByVal Optional owner  as String = Nothing, ByVal Optional origin  as String = Nothing)
        MyBase.New(id, usage, owner, origin)
    End Sub 
End Class

Public Class SysIdCollection
    Inherits Collection (Of SysId)

    Public Overloads Function Add( ByVal id as string, ByVal Optional usage as String = Nothing, ByVal Optional owner  as String = Nothing,  ByVal Optional origin  as String = Nothing) As SysId
        Dim objId as New SysId (id, usage, owner, origin)
        MyBase.Add (objId)
        Return objId 
    End Function 
End Class
