''' <summary>
''' FirtsPage is 0 and AllPages is 1, and both values are set explicitly.
''' </summary>
Public Enum EnumOcrPage
 FirtsPage = 0
 AllPages = 1
End Enum
