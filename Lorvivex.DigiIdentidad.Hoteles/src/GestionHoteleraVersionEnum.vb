''' <summary>
''' Members are numbered from zero in declaration order, so V1 is 0 and V2 is 1.
''' </summary>
Public Enum GestionHoteleraVersionEnum
    V1
    V2
    ''' <summary>
    ''' The other spellings the main program uses: each has the value of the version it names, and
    ''' the configuration file keeps writing V1 or V2.
    ''' </summary>
    Version1 = V1
    Version2 = V2
    VERSION_1 = V1
    VERSION_2 = V2
End Enum
