''' <summary>
''' The value no is 0 and yes is 1, and Off is another name for 0.
''' </summary>
Public Enum EnumLinearScan
 no
 yes
 Off = no
End Enum
