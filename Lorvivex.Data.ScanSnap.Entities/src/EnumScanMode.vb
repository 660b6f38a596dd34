''' <summary>
''' Scan modes run from 1 to 4 plus Auto at 99, and TextPhoto shares Best's value 3.
''' </summary>
Public Enum EnumScanMode
 Normal = 1
 Better
 Best
 Excellent
 Auto = 99
 TextPhoto = Best
End Enum
