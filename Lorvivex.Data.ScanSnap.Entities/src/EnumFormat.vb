''' <summary>
''' Two output formats starting at 1: Pdf is 1 and Jpeg is 2.
''' </summary>
Public Enum EnumFormat
 Pdf = 1
 Jpeg
End Enum
