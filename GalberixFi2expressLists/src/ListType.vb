''' <summary>
''' Selects which configured folder List.Load reads a list from.
''' </summary>
Public Enum ListType
    Classlist
    Valuelist
End Enum
