''' <summary>
''' Three application choices, numbered 0, 1 and 2 by declaration order.
''' </summary>
Public Enum EnumApplicationName

 DigiIdentidad

 DigiGen

 DigiFactIn
End Enum
