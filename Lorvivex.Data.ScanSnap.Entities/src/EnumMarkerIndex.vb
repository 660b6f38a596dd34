''' <summary>
''' Three marker settings: Disable is 0, Enable1 is 1 and Enable2 is 2.
''' </summary>
Public Enum EnumMarkerIndex
 Disable
 Enable1
 Enable2
End Enum
