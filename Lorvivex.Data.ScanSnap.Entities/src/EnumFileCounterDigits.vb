''' <summary>
''' Each digit member equals its own count from 0 to 10, and FourDigits equals 4.
''' </summary>
Public Enum EnumFileCounterDigits
 digit0 = 0
 digit1 = 1
 digit2 = 2
 digit3 = 3
 digit4 = 4
 digit5 = 5
 digit6 = 6
 digit7 = 7
 digit8 = 8
 digit9 = 9
 digit10 = 10
 FourDigits = digit4
End Enum
