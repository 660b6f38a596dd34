' Holds one instance of each command type as a public auto-property on a module, so every caller
' that reads a property gets that same object for the life of the program unless code assigns a
' new one.
Imports Lorvivex.DigiIdentidad.LOPD
Imports Lorvivex.DigiIdentidad.Repositorio

Public Module MainCommands
    ''' <summary>
    ''' The setters are public, so any code can swap in another instance, and later reads then
    ''' return the replacement.
    ''' </summary>
    Public Property OpenDocumentCommand As New OpenDocumentCommand()
    Public Property CloseDocumentCommand As New CloseDocumentCommand()
    Public Property SaveCommand As New SaveCommand()
    Public Property SaveAsCommand As New SaveAsCommand()
    Public Property PrintDocumentCommand As New PrintDocumentCommand()
    Public Property DocumentoAnteriorCommand As New DocumentoAnteriorCommand()
    Public Property DocumentoSiguienteCommand As New DocumentoSiguienteCommand()
    Public Property ProcesarCarpetaCommand As New ProcesarCarpetaCommand()
    Public Property ProcesarEscanerCommand As New ProcesarEscanerCommand()
    Public Property ProcesarArchivoCommand As New ProcesarArchivoCommand()
    Public Property DigitalizarSinProcesarCommand As New DigitalizarSinProcesarCommand()
    Public Property OCRCommand As New OCRCommand()
    Public Property OMRCommand As New OMRCommand()
    Public Property AlternarCarasCommand As New AlternarCarasCommand()
    Public Property ShowImageInfoCommand As New ShowImageInfoCommand()
    Public Property ProcesarDudososCommand As New ProcesarDudososCommand()
    ''' <summary>
    ''' Unlike the others, this property's name has no Command suffix, so references must use
    ''' DarAltaManual exactly.
    ''' </summary>
    Public Property DarAltaManual As New DarAltaManualCommand()
End Module
