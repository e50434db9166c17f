' Declares the task Fi2 entity, a described object with an initial date and a closing date.
Imports GalberixFi2Express

<Fi2Serializable("task")> _
Partial Public Class Task
    Inherits DescribedStandardBase

    ''' <summary>
    ''' Tagged only for XmlSerializer, with DataType date, so only the calendar date is written.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2task_initialdate", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=110, DataType:="date")> _
    Public Property InitialDate() As System.Nullable(Of Date)

    <System.Xml.Serialization.XmlElementAttribute("fi2task_closingdate", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=120, DataType:="date")> _
    Public Property ClosingDate() As System.Nullable(Of Date)
End Class

Partial Public Class TaskCollection
    Inherits Fi2ObjectCollection(Of Task)

End Class
