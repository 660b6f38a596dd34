Namespace Interfaces
    ''' <summary>
    ''' Symbols of a CMC-7 line: the ten digits and the five special symbols. The English names
    ''' are the same values as S1, S2, S3 and S5 (S4 has no role in a cheque line, so it has no
    ''' second name). NoDetectado marks a character box that matched no pattern.
    ''' </summary>
    Public Enum EnumCMC7
        NoDetectado = -1
        Cero = 0
        Uno = 1
        Dos = 2
        Tres = 3
        Cuatro = 4
        Cinco = 5
        Seis = 6
        Siete = 7
        Ocho = 8
        Nueve = 9
        S1 = 10
        S2 = 11
        S3 = 12
        S4 = 13
        S5 = 14
        ''' <summary>S1, the internal symbol.</summary>
        SlashingSymbol = S1
        ''' <summary>S2, the amount symbol.</summary>
        DashSymbol = S2
        ''' <summary>S3, the terminator that opens and closes the first field of the line.</summary>
        LeftShevronSymbol = S3
        ''' <summary>S5, the routing (transit) symbol.</summary>
        Transit = S5
    End Enum
End Namespace
