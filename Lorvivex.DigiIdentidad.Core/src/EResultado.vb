Imports System.Runtime.InteropServices

''' <summary>
''' Result codes of the engine. 0 to 13 keep the numbers of the English facade's EnumResult, which
''' passes them straight through; a second name for the same outcome shares its value.
''' </summary>
<Guid("605AA988-4A7E-4212-9392-2859621676A3")>
Public Enum EResultado As Integer
    Correcto = 0
    Ok = Correcto
    General = 1
    RC_FAILURE = 2
    RC_NOT_DS_FJTWAIN = 3
    RC_CANCEL = 4
    ErrorImagen = 5
    ErrorRutas = 6
    ErrorProcesar = 7
    ErrorOCR = 8
    LicenseProblem = 9
    ImagenVolteada = 10
    ErrorCodigoBarras = 11
    ErrorCMC7LecturaParcial = 12
    OMR = 13
    ErrorNumero = 14
    ''' <summary>
    ''' Outcomes of a scanning run that the main program tells apart.
    ''' </summary>
    NINGUN_DOCUMENTO_SELECCIONADO = 15
    NINGUN_DOCUMENTO_LIBRE = 16
    NINGUN_DOCUMENTO_DETECTADO = 17
    NINGUN_DOCUMENTO_AUTOMATICO = 18
    CODIGO_FOTO = 19
    PROCESO_CANCELADO = 20
    CANCELADO_POR_USUARIO = 21
    TIEMPO_ESPERA_EXCEDIDO = 22
End Enum
