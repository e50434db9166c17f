''' <summary>
''' Shared enums and a small link type: DocumentChoiceType and ComplexValueChoiceType name choice
''' elements, the latter steering which member ComplexValue exposes; IBLicenseApplications numbers
''' applications, and DocumentLink holds a linktype attribute plus a text value.
''' </summary>
Public Enum DocumentChoiceType
    fi2document_link
    fi2document_document

End Enum


Public Enum IBLicenseApplications
    Fi2Express = 0
    IBFi2XmlExporter = 1
    IBFi2XmlExporterModGuid = 2
    Fi2ListEditorAdmin = 3
End Enum


Public Class DocumentLink
    Inherits ObjectBase 

    Private linktypeField As String
    Private valueField As String


    <Fi2Attribute("linktype")> _
    Public Property Linktype() As String
        Get
            Return Me.linktypeField
        End Get
        Set
            Me.linktypeField = value
        End Set
    End Property

    <Fi2Text()> _
    Public Property Value() As String
        Get
            Return Me.valueField
        End Get
        Set
            Me.valueField = value
        End Set
    End Property
End Class


Public Enum ComplexValueChoiceType
fi2value_value
fi2value_fieldvalues
End Enum
