''' <summary>
''' Members are numbered from zero in declaration order, so V1 is 0 and V2 is 1.
''' </summary>
Public Enum GestionHoteleraVersionEnum
    V1
    V2
End Enum
