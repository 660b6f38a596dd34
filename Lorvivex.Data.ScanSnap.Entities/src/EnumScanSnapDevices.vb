''' <summary>
''' Device choices are numbered 0 to 9, with Auto first at 0 and IX1500 last at 9.
''' </summary>
Public Enum EnumScanSnapDevices
 Auto
 IX500
 IX100
 S1500
 S1100
 S1100i
 SV600
 S300
 Other
 IX1500
End Enum
