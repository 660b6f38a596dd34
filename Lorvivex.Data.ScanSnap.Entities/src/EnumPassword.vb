''' <summary>
''' Password switch in which Disable is 0 and Enable is 1.
''' </summary>
Public Enum EnumPassword
 Disable
 Enable
End Enum
