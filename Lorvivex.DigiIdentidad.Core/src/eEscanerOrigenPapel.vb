Imports System.Runtime.InteropServices

''' <summary>
''' Automatico = 0 is the type's default, so a value that was never set means automatic selection.
''' The numbers are explicit and fixed by the Guid's COM contract.
''' </summary>
<System.Runtime.InteropServices.Guid("1EB1AA9D-0A6F-4A42-A596-0F0792DB38D9")>
Public Enum eEscanerOrigenPapel As Integer
    ''' <summary>
    ''' Se comprueba si en el ADF hay papel disponible, si es así se devuelve el papel del ADF, sino se Cupa, sino se testea sobre cama plana manual con llenar la segunda cara para detectar imagen A4
    ''' </summary>
    Automatico = 0
    ''' <summary>
    ''' Escanear sobre Cama plana automáticamente detectando si hay dos imágenes en ambas caras
    ''' </summary>
    CamaPlana = 1
    ''' <summary>
    ''' General: Escanear sobre cama plana y detectar si hay una hoja A4, si la hay se recorta desde el borde
    ''' </summary>
    CamaPlana_Manual = 2
    ''' <summary>
    ''' Escanear sobre Alimentador Automático de Papel a doble cara
    ''' </summary>
    ADF_DUPLEX = 3
    ''' <summary>
    ''' Escanear sobre Alimentador Automático de Papel a simple cara
    ''' </summary>
    ADF = 4
End Enum
