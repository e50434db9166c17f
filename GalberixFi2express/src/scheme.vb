''' <summary>
''' Scheme names the code list a value comes from, through id, name and url strings written as
''' fi2scheme_id, fi2scheme_name and fi2scheme_url elements; Value and ComplexValue create one when
''' any scheme part is given. SchemeCollection is a typed collection of them.
''' </summary>
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 Fi2Serializable("scheme")> _
Public Class Scheme
    Inherits ObjectBase
    Implements System.ICloneable

    Private fi2scheme_idField as String
    Private fi2scheme_nameField as String
    Private fi2scheme_urlField as String

	Public Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' Only id is required, and name and url default to Nothing.
	''' </summary>
	Public Sub New(ByVal id as String, ByVal Optional name as String = Nothing, ByVal Optional url as String = Nothing)
		MyBase.new()
        fi2scheme_idField = id
        fi2scheme_nameField = name
        fi2scheme_urlField = url
	End Sub

    <Fi2Element("id"), _
     System.Xml.Serialization.XmlElementAttribute("fi2scheme_id", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Id() As String
        Get
            Return Me.fi2scheme_idField
        End Get
        Set
            Me.fi2scheme_idField = value
        End Set
    End Property

    <Fi2Element("name"), _
     System.Xml.Serialization.XmlElementAttribute("fi2scheme_name", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    public Property Name() as String
        Get
            Return fi2scheme_nameField
        End Get
        set
            fi2scheme_nameField = value 
        End Set
    End Property

    <Fi2Element("url"), _
     System.Xml.Serialization.XmlElementAttribute("fi2scheme_url", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    public Property Url() as string 
        Get
            Return fi2scheme_urlField
        End Get
        Set
            fi2scheme_urlField = value
        End Set
    End Property

    ''' <summary>
    ''' A shallow copy is enough since all three fields are Strings, and Value.Clone uses it so
    ''' copies do not share a Scheme.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone
    End Function
End Class

Public Class SchemeCollection 
    Inherits Fi2ObjectCollection (of Scheme)

End Class
