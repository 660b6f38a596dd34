''' <summary>
''' What AutoProcesador did with one document; AñadirElementoAResultado adds it to the counts of a
''' ResultadoAutoProcesar. NoSeAutoProceso is the default value, the one a failed save leaves, so
''' such a document stays for the user.
''' </summary>
Public Enum ResultadoAutoprocesarElemento
    NoSeAutoProceso = 0
    AutoprocesadoConExito
    AValidarPorUsuario
    MovidoADudoso
End Enum
