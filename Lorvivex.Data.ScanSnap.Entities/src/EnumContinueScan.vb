''' <summary>
''' Switch in which Off equals Disable (0) and On equals Enable (1).
''' </summary>
Public Enum EnumContinueScan
 Disable
 Enable
 Off = Disable
 [On] = Enable
End Enum
