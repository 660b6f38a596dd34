''' <summary>
''' Paper sizes are numbered 0 to 13, with AutomaticDetection at 0 and SV600_17x11 at 13.
''' </summary>
Public Enum EnumPaperSize
 AutomaticDetection = 0
 A4
 A5
 A6
 B5
 B6
 PostCard
 BussinessCard
 Letter
 Legal
 SV600_AutomaticDetection
 SV600_A3l
 SV600_B4l
 SV600_17x11
End Enum
