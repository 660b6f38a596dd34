''' <summary>
''' DoNotOutputAnExternalFile is 0 and OutputToAnExternalFile is 1, by declaration order.
''' </summary>
Public Enum EnumMarkerIndexResult
 DoNotOutputAnExternalFile
 OutputToAnExternalFile
End Enum
