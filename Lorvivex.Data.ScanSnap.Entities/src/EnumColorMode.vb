''' <summary>
''' Color modes are numbered 1 to 5, and EnhanceColor reuses Color's value 2.
''' </summary>
Public Enum EnumColorMode
 AutoDetection = 1
 Color
 BlackWhite
 ColorHighCompression
 Gray
 EnhanceColor = Color
End Enum
