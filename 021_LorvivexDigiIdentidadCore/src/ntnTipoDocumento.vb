Imports System.ComponentModel
Imports Lorvivex.Services.ScanSnap.Interfaces

''' <summary>
''' The fixed Guid gives this enum a stable COM identity. The values are explicit, and -1 marks a
''' document that was not recognised.
''' </summary>
<System.Runtime.InteropServices.Guid("8C364631-9D45-443A-84C1-AAEFF3EABD1F")>
Public Enum ntnTipoDocumento

    <Description("Desconocido")> Desconocido = -1
    <Description("DNI")> DNI = 0
    <Description("eDNI")> eDNI = 1
    <Description("DNI Antiguo")> DNIAntiguo = 2
    <Description("Pasaporte")> Pasaporte = 3
    <Description("P. Residencia")> PermisoResidencia = 4
    <Description("NIE")> NIE = 5
    <Description("NIE Antiguo")> NIEAntiguo = 6
    <Description("P. Conducir")> PermisoConducir = 7
    <Description("No Admitido")> NoEsDocumentodeIdentidad = 8
    <Description("Extranjero")> Extranjero = 9
    <Description("Documento Identidad")> DocumentoIdentidad = 10
    <Description("Cheque")> Cheque = 11
    ''' <summary>
    ''' Barcodes are split into four symbologies here, but the face enum has only CodigoBarrasA and
    ''' CodigoBarrasB.
    ''' </summary>
    <Description("Código Barras 1D")> CodigoBarras1D = 12
    <Description("Código Barras DataMatrix")> CodigoBarrasDataMatrix = 13
    <Description("Código Barras PDF417")> CodigoBarrasPDF417 = 14
    <Description("Código Barras QR")> CodigoBarrasQR = 15

    ''' <summary>
    ''' Values from 16 upwards were placed after the existing ones, so the numbers in use below them
    ''' did not move.
    ''' </summary>
    <Description("Acuse de Recibo")> AcuseRecibo = 16
    <Description("eDNI 3.0")> eDNI30 = 17

    <Description("P. Conducir Extranjero")> PermisoConducirExtranjero = 18
    <Description("eDNI 4.0")> eDNI40 = 19
    <Description("eP. Residencia")> ePermisoResidencia = 20
    <Description("NIE Verde CRCUE")> NIEVerde = 21


End Enum
