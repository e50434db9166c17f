Partial Public Class ViewItemCollection
    Inherits System.Collections.ObjectModel.Collection(Of ViewItem)

#Region "Fields"

    ''' <summary>
    ''' Set by PropertyViewCustom and copied down by Add(Type), so nested collections of a
    ''' custom view also create untyped items.
    ''' </summary>
    Friend IsUntyped As Boolean = False

#End Region

#Region "Methods"

    ''' <summary>
    ''' Creates the item as Add(Type) does, so untyped when IsUntyped is set. A Nothing or
    ''' empty id leaves ItemId unset.
    ''' </summary>
    Public Overloads Function Add(ByVal item As StandardBase) As ViewItem
        Dim itemType As Type = item.GetType
        Dim itemViewItem As ViewItem = Add(itemType)
        Dim id = item.IdAttribute
        If id IsNot Nothing AndAlso id.Length > 0 Then
            itemViewItem.Identification.ItemId = id
        End If

        Return itemViewItem
    End Function

    Public Overloads Function Add(ByVal type As Type) As ViewItem

        Dim itemViewItem As ViewItem
        If IsUntyped = True Then
            itemViewItem = New UntypedViewItem(type)
            itemViewItem.ViewItems.IsUntyped = True
        Else
            itemViewItem = New ViewItem(type)
        End If

        MyBase.Add(itemViewItem)
        Return itemViewItem
    End Function

    Public Overloads Function Add(ByVal typeName As String) As ViewItem

        ' Example: "Building" gives Galberix.Fi2express.Building,GalberixFi2ExpressBase. The
        ' lookup ignores case and throws when no such type exists.
        Dim fullName = "Galberix.Fi2express." & typeName & ",GalberixFi2ExpressBase"
        Dim itemType = Type.GetType(fullName, True, True)
        Return Add(itemType)
    End Function

#End Region

End Class
