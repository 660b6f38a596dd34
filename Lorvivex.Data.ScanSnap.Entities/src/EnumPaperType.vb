''' <summary>
''' Two paper types valued 0 and 1, where Office shares FlatDocument's value 0.
''' </summary>
Public Enum EnumPaperType
 FlatDocument
 DoublePageSpread_BookMagazine
 Office = FlatDocument
End Enum
