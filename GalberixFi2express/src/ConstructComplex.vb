Imports GalberixFi2Express

''' <summary>
''' Construction Complex belonging to a building
''' </summary>
''' <remarks>
''' NOT IMPLEMENTED YET in the Fi2Express format
''' </remarks>
<System.SerializableAttribute()> _
<Fi2Serializable("constructcomplex")> _
Public Class ConstructComplex
    Inherits StandardBase

    ''' <summary>
    ''' These members have no XmlSerializer attributes, so XmlSerializer writes them under the
    ''' property names Name and Description. Only the Fi2 attributes give them the names name
    ''' and descr, with Fi2 order numbers 80 and 90.
    ''' </summary>
    Private mName As String
    Private mDescription As String

    ''' <summary>
    ''' Complex name
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Fi2Element("name", 80)> _
    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property

    ''' <summary>
    ''' Complex description
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Fi2Element("descr", 90)> _
    Public Property Description() As String
        Get
            Return mDescription
        End Get
        Set(ByVal value As String)
            mDescription = value
        End Set
    End Property

End Class

''' <summary>
''' Collection of ConstructComplex for associating with a Building.
''' </summary>
''' <remarks>NOT IMPLEMENTED YET in the Fi2Express format</remarks>
Public Class ConstructComplexCollection
    Inherits Fi2ObjectCollection(Of ConstructComplex)
   

End Class
