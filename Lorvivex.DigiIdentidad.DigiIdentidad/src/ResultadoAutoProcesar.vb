''' <summary>
''' Counters that AutoProcesador fills for one run; a dubious document also counts as moved or as
''' pending validation.
''' </summary>
Public Class ResultadoAutoProcesar

    Public Property SeAutoProceso As Boolean
    Public Property NumeroDocumentosTotales As Integer
    Public Property NumeroDocumentosAutoprocesadosConExito As Integer
    Public Property NumeroDocumentosDudosos As Integer
    Public Property NumeroDocumentosmovidosACarpetaDudosos As Integer
    Public Property NumeroDocumentosAValidarPorUsuario As Integer


End Class
