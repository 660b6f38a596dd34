''' <summary>
''' Character sizes, in pixels, of a CMC-7 line scanned at 300 dpi (a character is about 32
''' pixels wide and 32 to 34 high), and the positions of the special symbols in the line of a
''' Spanish cheque (see LecturaCMC7).
''' </summary>
Friend Module InfoCaracter
    ''' <summary>
    ''' Also where the width search starts: it must fall on the last stroke of a character.
    ''' </summary>
    Friend Const MinAnchoCaracter As Integer = 30
    Friend Const MaxAnchoCaracter As Integer = 36
    Friend Const MinAltoCaracter As Integer = 26
    Friend Const MaxAltoCaracter As Integer = 40
    ''' <summary>
    ''' Height of a digit; the special symbols are shorter.
    ''' </summary>
    Friend Const StdAltoCaracter As Integer = 33
    ''' <summary>
    ''' Number of characters in the line of a Spanish cheque, the most the delimiter returns.
    ''' </summary>
    Friend Const NumeroCaracteres As Integer = 35
    ''' <summary>
    ''' Zero-based positions of the special symbols in the line.
    ''' </summary>
    Friend ReadOnly PosicionesEspeciales As New List(Of Integer) From {0, 13, 14, 34}
End Module
