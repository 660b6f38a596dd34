''' <summary>
''' Brightness steps run from -5 to 5, and Auto shares Standard's value 0.
''' </summary>
Public Enum EnumBWBrightness
 Pale5 = -5
 Pale4 = -4
 Pale3 = -3
 Pale2 = -2
 pale1 = -1
 Standard = 0
 deep1 = 1
 deep2 = 2
 deep3 = 3
 deep4 = 4
 deep5 = 5
 Auto = Standard
End Enum
