''' <summary>
''' Two-state switch valued 0 and 1, where On shares Enable's value 1.
''' </summary>
Public Enum EnumMultiCrop
 Disable
 Enable
 [On] = Enable
End Enum
