''' <summary>
''' Formats are numbered 0 to 4, and Normal, Compact and ProfileNameDate alias 0, 1 and 2.
''' </summary>
Public Enum EnumFileNameFormat
 Format0
 Format1
 Format2
 Format3
 DigiGenFormat
 Normal = Format0
 Compact = Format1
 ProfileNameDate = Format2
End Enum
