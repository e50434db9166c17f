' Exception type with the three standard constructors, each passing its message and inner
' exception straight to the base Exception.
Namespace Exceptions

#Region "HeaderException"

Public Class HeaderException
    Inherits Exception

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

End Class

#End Region

End Namespace
