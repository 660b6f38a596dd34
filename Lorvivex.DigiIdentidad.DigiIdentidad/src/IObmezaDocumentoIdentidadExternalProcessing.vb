Imports Lorvivex.DigiIdentidad.Core

''' <summary>
''' Saves an accepted document: the default processor, the EscanIdentidad one, or a class named in
''' the configuration and loaded by ObmezaDocumentoIdentidadExternalProcessingFactory. Returns False
''' with the reason in strMensajeError.
''' </summary>
Public Interface IObmezaDocumentoIdentidadExternalProcessing
    Function GuardarDocumento(currentDoc As ntnDocumentoIdentidad, ByRef strMensajeError As String) As Boolean
End Interface
