''' <summary>
''' Two-state switch valued 0 and 1, where Off shares Disable's value 0.
''' </summary>
Public Enum EnumHighCompression
 Disable
 Enable
 Off = Disable
End Enum
