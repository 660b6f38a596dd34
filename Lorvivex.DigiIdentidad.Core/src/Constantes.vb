''' <summary>
''' Confidence values (0 to 100) that the decision steps give a field; each is the number its name says.
''' </summary>
Public Module Constantes

    Public Const cnstConfianza100 As Integer = 100
    Public Const cnstConfianza97 As Integer = 97
    Public Const cnstConfianza75 As Integer = 75
    Public Const cnstConfianza50 As Integer = 50
    Public Const cnstConfianza45 As Integer = 45
    Public Const cnstConfianza25 As Integer = 25
    Public Const cnstConfianza22 As Integer = 22

End Module
