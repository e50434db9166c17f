Imports System.Xml.Serialization

''' <summary>
''' Carries both XmlSerializer and Fi2 attributes, so either mapping writes the URL as element text
''' and the type as the linktype attribute.
''' </summary>
Public Class LinkTypeString
    Inherits ObjectBase

    Private mValue As String
    Private mLinkType As String

#Region "Properties"

    ''' <summary>
    ''' Länkens URL
    ''' </summary>
    <XmlText> _
    <Fi2Text()> _
    Public Property Value() As String
        Get
            Return mValue
        End Get
        Set(ByVal value As String)
            mValue = value
        End Set
    End Property

    ''' <summary>
    ''' Används för att ange om olika typer av länkar.
    ''' </summary>
    <XmlAttribute("linktype")> _
    <Fi2Attribute("linktype")> _
    Public Property LinkType() As String
        Get
            Return mLinkType
        End Get
        Set(ByVal value As String)
            mLinkType = value
        End Set
    End Property

#End Region

End Class
