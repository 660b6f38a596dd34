''' <summary>
''' Result codes where RC_OK shares Correcto's value, so the two compare equal and can be used
''' interchangeably.
''' </summary>
Public Enum EResultadoActualizador
    Correcto
    General
    RC_CANCEL
    RC_NOT_DS_ACT
    RC_NOT_CAMBIO_PERIODO_ESPERA
    RC_NOT_PERMISO_LICENCIA
    RC_CADUCADO
    RC_OK = Correcto
End Enum
