''' <summary>
''' Five detection choices numbered 0 to 4, with Auto first at 0.
''' </summary>
Public Enum EnumDocTypeDetection
 Auto
 Documents
 BussinesCards
 Receipts
 Photos
End Enum
