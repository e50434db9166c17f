' Value classes for fi2 data. Value pairs a code with an optional Scheme, a ValueValue that holds
' content plus unit and valuetype attributes, and measurement details. ComplexValue holds the
' same, but its payload is either one ValueValue or a ValueCollection, kept in Item and selected
' by ItemElementName. Value, ValueValue and Scheme implement Clone, so a copied Value shares no
' Scheme or ValueValue with its source, and the collection types add Add overloads that build,
' store and return a new item.
Imports System.Collections.Generic

<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 Fi2Serializable("value")> _
Public Class Value
    Inherits ObjectBase 
    Implements System.ICloneable

    Private fi2value_codeField as String
    Private fi2value_schemeField as Scheme
    ''' <summary>
    ''' It is created with the object, so ValueData is not Nothing unless a caller sets it so; Clone
    ''' depends on that.
    ''' </summary>
    Private fi2value_valueField as ValueValue = New ValueValue()
    Private fi2value_measuredbyField as String
    Private fi2value_measureddateField as  Nullable(Of DateTime) 
    Private fi2value_measuretypeField as String

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal code as String)
        ' Leaves the content and every scheme part as Nothing, so no Scheme is created.
        Me.new (code, Nothing,Nothing)
    End Sub

    Public Sub New(ByVal code as String, ByVal value as String, ByVal optional schemeId as string = nothing, ByVal optional schemeName as string = nothing, ByVal optional schemeUrl as string = nothing)
        MyBase.New()
        fi2value_codeField = code
        fi2value_valueField.Content = value
        ' A Scheme exists only when at least one of id, name or url is given; with all three
        ' Nothing, Scheme stays Nothing.
        If Not schemeId is nothing or not schemeName is nothing Or not schemeUrl is Nothing then
            Me.fi2value_schemeField = New Scheme (schemeId, schemeName, schemeUrl)
        End If
    End Sub 

    <Fi2Element("code", 100), _
     System.Xml.Serialization.XmlElementAttribute("fi2value_code", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Code() As String
        Get
            Return Me.fi2value_codeField
        End Get
        Set
            Me.fi2value_codeField = value
        End Set
    End Property


    <Fi2Element("scheme"), _
     System.Xml.Serialization.XmlElementAttribute("fi2value_scheme", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Scheme() As Scheme
        Get
            Return fi2value_schemeField
        End Get
        Set
            fi2value_schemeField = value
        End Set
    End Property

    <Fi2Element("value"), _
     System.Xml.Serialization.XmlElementAttribute("fi2value_value", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property ValueData() As ValueValue
        Get
            Return fi2value_valueField
        End Get
        Set
            fi2value_valueField = value
        End Set
    End Property

    <Fi2Element("measuredby"), _
     System.Xml.Serialization.XmlElementAttribute("fi2value_measuredby", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property MeasuredBy() As String
        Get
            Return Me.fi2value_measuredbyField
        End Get
        Set
            Me.fi2value_measuredbyField = value
        End Set
    End Property

    ''' <summary>
    ''' DataType date makes XmlSerializer write only the date part, dropping the time of day.
    ''' </summary>
    <Fi2Element("measureddate"), _
     System.Xml.Serialization.XmlElementAttribute("fi2value_measureddate", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> _
    Public Property MeasuredDate() As Nullable(Of DateTime) 
        Get
            Return Me.fi2value_measureddateField
        End Get
        Set
            Me.fi2value_measureddateField = value
        End Set
    End Property

    <Fi2Element("measuretype"), _
     System.Xml.Serialization.XmlElementAttribute("fi2value_measuretype", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property MeasureType() As String
        Get
            Return Me.fi2value_measuretypeField
        End Get
        Set
            Me.fi2value_measuretypeField = value
        End Set
    End Property

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone alone would leave the copy sharing Scheme and ValueData with this
        ' object, so both are replaced by clones below.
        Dim retval as Value = Me.MemberwiseClone
        If Me.Scheme IsNot Nothing Then
            retval.Scheme = CType (Me.scheme.Clone, Scheme)
        End If
        ' ValueData must not be Nothing here, or the call throws.
        retval.ValueData = CType (ValueData.Clone , ValueValue)
        Return retval
    End Function
End Class


Public Class ValueCollection
    Inherits Fi2ObjectCollection (of Value)

    Public Overloads Function Add(ByVal code as string, byval optional value as string = nothing, byval optional schemeId as string = nothing, byval optional schemeName as string = nothing, byval optional schemeUrl as string = nothing) as Value
        ' Returns the stored instance; Add("c", "5") gives a Value with Code "c", content "5" and
        ' no Scheme.
        Dim objValue as new Value(code, value, schemeId, schemeName, schemeUrl) 
        MyBase.add (objValue)
        return objValue 
    End Function
End Class

<Fi2Serializable("value")> _
Public Class ComplexValue
    Inherits ObjectBase 

    ''' <summary>
    ''' Holds either a ValueValue or a ValueCollection; ItemElementName says which, and the Value
    ''' and FieldValues getters read Item only through that choice.
    ''' </summary>
    Private itemField As Object
    Private itemElementNameField As ComplexValueChoiceType
    Private fi2value_codeField as String
    Private fi2value_schemeField as Scheme
    Private fi2value_valueField as ValueValue = New ValueValue()
    Private fi2value_valueCollection as ValueCollection 
    Private fi2value_measuredbyField as String
    Private fi2value_measureddateField as  Nullable(Of DateTime) 
    Private fi2value_measuretypeField as String

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal code as String)
        Me.new (code, Nothing,Nothing)
    End Sub

    Public Sub New(ByVal code as String, ByVal value as String, ByVal optional schemeId as string = nothing, ByVal optional schemeName as string = nothing, ByVal optional schemeUrl as string = nothing)
        MyBase.New()
        fi2value_codeField = code
        fi2value_valueField.Content = value
        ' ItemElementName starts at its default, fi2value_value, so Value returns this content
        ' straight after construction.
        Item = fi2value_valueField

        If Not schemeId is nothing or not schemeName is nothing Or not schemeUrl is Nothing then
            Me.fi2value_schemeField = New Scheme (schemeId, schemeName, schemeUrl)
        End If
    End Sub 

    <Fi2Element("code"), _
     System.Xml.Serialization.XmlElementAttribute("fi2value_code", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Code() As String
        Get
            Return Me.fi2value_codeField
        End Get
        Set
            Me.fi2value_codeField = value
        End Set
    End Property

    <Fi2Element("scheme"), _
     System.Xml.Serialization.XmlElementAttribute("fi2value_scheme", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Scheme() as Scheme 
        Get 
            Return Me.fi2value_schemeField 
        End Get 
        Set 
            Me.fi2value_schemeField = value 
        End Set 
    End Property 

    Public Property Item() As Object
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property

    <Fi2Element("value")> _
    Public Property Value() As ValueValue 
        Get
            ' When the choice is fieldvalues, this gives Nothing even if a ValueValue was set
            ' earlier.
            If Me.ItemElementName = ComplexValueChoiceType.fi2value_value then Return CType (Me.Item, ValueValue) else Return nothing
		End Get
        Set
            ' Setting switches the choice to a single value and replaces Item, dropping any
            ' collection it held.
            fi2value_valueField = value
            Me.Item = fi2value_valueField
            Me.ItemElementName = ComplexValueChoiceType.fi2value_value
        End Set
    End Property

    <Fi2Collection("", "fieldvalues", 100)> _
    Public Property FieldValues() As ValueCollection
        Get
            ' With the fieldvalues choice and no Item yet, as right after ChangeValueType, an
            ' empty ValueCollection is created, stored in Item and returned, so reads under this
            ' choice do not give Nothing.
            If Me.ItemElementName = ComplexValueChoiceType.fi2value_fieldvalues then
				if Me.Item IsNot Nothing Then
					Return CType(Me.Item, ValueCollection)
				Else
					Me.Item = new ValueCollection ()
					Return CType (Me.Item, ValueCollection)
				End if
            Else
                Return Nothing
            End If
        End Get
        Set
            ' Setting switches the choice to fieldvalues; setting Nothing keeps that choice but
            ' empties Item, so the next read creates a new empty collection.
            Me.fi2value_valueCollection = value
            Me.Item = fi2value_valueCollection
            Me.ItemElementName = ComplexValueChoiceType.fi2value_fieldvalues
        End Set
    End Property

    ''' <summary>
    ''' Clears Item so the old payload is not read as the new type; after
    ''' ChangeValueType(fi2value_value), Value gives Nothing until it is set.
    ''' </summary>
    Public Sub ChangeValueType(ByVal choiceType As ComplexValueChoiceType)
        Me.ItemElementName = choiceType
        Me.Item = Nothing
    End Sub


    ''' <summary>
    ''' XmlSerializer skips this; it only steers the Value and FieldValues accessors.
    ''' </summary>
    <Xml.Serialization.XmlIgnore> _
    Public Property ItemElementName() As ComplexValueChoiceType
        Get
            Return Me.itemElementNameField
        End Get
        Set
            Me.itemElementNameField = value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore> _
    Public ReadOnly Property ItemElementType() As Type
        Get
            ' Maps the current choice to the type stored in Item, and an undefined enum value
            ' gives Nothing.
            Select Case Me.ItemElementName
                Case ComplexValueChoiceType.fi2value_value
                    Return GetType (ValueValue)
                Case ComplexValueChoiceType.fi2value_fieldvalues
                    Return GetType (ValueCollection)
                Case Else
                    Return Nothing
            End Select
        End Get
    End Property


    <Fi2Element("measuredby"), _
     System.Xml.Serialization.XmlElementAttribute("fi2value_measuredby", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property MeasuredBy() As String
        Get
            Return Me.fi2value_measuredbyField
        End Get
        Set
            Me.fi2value_measuredbyField = value
        End Set
    End Property

    <Fi2Element("measureddate"), _
     System.Xml.Serialization.XmlElementAttribute("fi2value_measureddate", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> _
    Public Property MeasuredDate() As Nullable(Of DateTime)
        Get
            Return Me.fi2value_measureddateField
        End Get
        Set
            Me.fi2value_measureddateField = value
        End Set
    End Property


    <Fi2Element("measuretype"), _
     System.Xml.Serialization.XmlElementAttribute("fi2value_measuretype", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property MeasureType() As String
        Get
            Return Me.fi2value_measuretypeField
        End Get
        Set
            Me.fi2value_measuretypeField = value
        End Set
    End Property

End Class



''' <summary>
''' Inherits List, so List's own Add of a ready ComplexValue stays available beside this overload.
''' </summary>
Public Class ComplexValueCollection 
    Inherits Collections.Generic.List (of ComplexValue)

    ''' <summary>
    ''' Add a complex value to the list.
    ''' </summary>
    ''' <param name="code">The New complex value code.</param>
    ''' <param name="value">Optional: The value.</param>
    Public Overloads Function Add(ByVal code as string , byval optional value as string = nothing , byval optional schemeId as string = nothing , byval optional schemeName as string = nothing , byval optional schemeUrl as string = nothing ) as ComplexValue
        ' Item starts as the given content under the single-value choice, and a Scheme is added
        ' only if any scheme part is given.
        Dim objValue as New ComplexValue( code, value, schemeId, schemeName, schemeUrl)
        MyBase.add (objValue)
        return objValue 
    End Function

End Class




<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"),  _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class ValueValue
	Inherits ObjectBase 
	Implements system.ICloneable


	Private unitField As String
	Private valuetypeField As String

	''' <summary>
	''' Content can be of any type, and the XmlText attribute writes it as the element's text.
	''' </summary>
	Private mContent as object

	<System.Xml.Serialization.XmlAttributeAttribute("unit"), Fi2Attribute("unit")> _
	Public Property Unit() As String
		Get
			Return Me.unitField
		End Get
		Set
			Me.unitField = value
		End Set
	End Property

	<System.Xml.Serialization.XmlAttributeAttribute("valuetype"), Fi2Attribute("valuetype")> _
	Public Property Valuetype() As String
		Get
			Return Me.valuetypeField
		End Get
		Set
			Me.valuetypeField = value
		End Set
	End Property


	''' <summary>
	''' Typed Object, so Clone copies it through a late-bound Clone call where its type has one.
	''' </summary>
	<System.Xml.Serialization.xmlText, fi2text()> _
	Public Property Content() as Object
		Get
			return mContent
		End Get
		Set
			mContent = value
		End Set
	End Property

	Public Function Clone() As Object Implements System.ICloneable.Clone
		' A new instance is built rather than a MemberwiseClone, so only Unit, Valuetype and a
		' copy of Content carry over.
		Dim retval as new ValueValue

		retval.Unit = me.Unit
		retval.Valuetype = Me.Valuetype

		' Any error from the late-bound Clone is caught, and the copy takes Content itself. This
		' covers a Nothing Content and one whose type has no Clone method, such as a number or a date.
		Try 
			' For String content, Clone returns the same instance; strings cannot change, so
			' sharing it does not link the copies.
			retval.Content = Me.Content.clone
		Catch ex as Exception
			retval.Content = Me.Content
		End Try 

		Return retval
	End Function
End Class
