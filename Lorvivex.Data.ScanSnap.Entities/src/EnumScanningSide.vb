''' <summary>
''' Duplex is 0 and Simplex is 1, and every other name aliases one of these two.
''' </summary>
Public Enum EnumScanningSide
 Duplex
 Simplex
 Simple = Simplex
 OneSide = Simplex
 TwoSide = Duplex
End Enum
