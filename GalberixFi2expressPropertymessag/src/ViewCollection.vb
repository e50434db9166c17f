' Creates views by number and adds them: 0 gives a flat view, -1 a custom view, and other numbers
' look up a type by name.
Imports System.Xml.Serialization
Imports System.Xml.Schema

Public Class ViewCollection
    Inherits System.Collections.ObjectModel.Collection(Of View)

#Region "Methods"

    Public Overloads Function Add(ByVal number As SByte) As View
        Dim newView As View
        If number = 0 Then
            newView = New PropertyViewFlat
        ElseIf number = -1 Then
            ' custom property view located in this namespace
            newView = New PropertyViewCustom
        Else
            ' ToString("000") pads the number, so 12 gives propertyview012. Without an assembly
            ' name, GetType searches this assembly and mscorlib, ignores case and throws when
            ' nothing matches.
            Dim name As String = "galberix.fi2express.propertymessage.propertyview" & number.ToString("000")
            Dim viewType = Type.GetType(name, True, True)
            newView = CType(viewType.Assembly.CreateInstance(viewType.FullName), View)
        End If

        Add(newView)
        Return newView
    End Function


    Public Overloads Function Add() As View
        Return Add(-1)
    End Function

#End Region

End Class
