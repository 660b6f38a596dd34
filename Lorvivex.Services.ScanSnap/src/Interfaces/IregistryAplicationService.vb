Namespace Global.Lorvivex.Services.ScanSnap.Interfaces

    ''' <summary>
    ''' Registers an application and its profile ini with the scanner's manager, and removes it.
    ''' </summary>
    Public Interface IregistryAplicationService
        Sub SetAplicationData(ByVal pathToIni As String, ByVal NameAppSource As String, ByVal pathToExe As String, ByVal keyName As String)
        Sub SetAplicationData(ByVal pathToIni As String, ByVal NameAppSource As String)
        Sub SetAplicationData(ByVal pathToIni As String, ByVal NameAppSource As String, ByVal pathToExe As String)
        Sub SetAplicationData(ByVal pathToIni As String)
        Sub RegistrarAplicacionEnRegistro()
        Sub EliminarAplicacionDelRegistro()
    End Interface

End Namespace
