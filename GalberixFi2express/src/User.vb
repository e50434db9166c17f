' Declares the user Fi2 entity, which links a user record to one Partner.
Imports GalberixFi2Express
<Fi2Serializable("user")> _
 Public Class User
     Inherits StandardBase

     <Fi2Element("partner", 100)> _
     Public Property Partner() As Partner
 End Class

 Public Class UserCollection
     Inherits Fi2ObjectCollection(Of User)
 End Class
