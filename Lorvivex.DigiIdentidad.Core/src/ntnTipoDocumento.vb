' Classifies a whole read document, where ntnTipoCarasDocumento classifies one face, and is the
' type of IntnDocumentoIdentidad.TipoDeDocumento; each member carries a DescriptionAttribute for
' display. Values -1 to 21 are the primary types, followed by alias names that reuse them and by
' further types from 22 to 64. Since many names share one value, ToString on a value may print any
' of them, while every alias repeats the Description of the type it names.
Imports System.ComponentModel
Imports Lorvivex.Services.ScanSnap.Interfaces

<System.Runtime.InteropServices.Guid("8C364631-9D45-443A-84C1-AAEFF3EABD1F")>
Public Enum ntnTipoDocumento

    ''' <summary>
    ''' Desconocido is -1 while DNI is 0, so a variable of this type that is never assigned reads as
    ''' DNI; Nada, NoEspecificado and DesconocidoPorEvaluar are further names for -1.
    ''' </summary>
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
    ''' The four barcode types are consecutive, 12 to 15, so value &gt;= CodigoBarras1D AndAlso
    ''' value &lt;= CodigoBarrasQR matches exactly those four and nothing else.
    ''' </summary>
    <Description("Código Barras 1D")> CodigoBarras1D = 12
    <Description("Código Barras DataMatrix")> CodigoBarrasDataMatrix = 13
    <Description("Código Barras PDF417")> CodigoBarrasPDF417 = 14
    <Description("Código Barras QR")> CodigoBarrasQR = 15

    <Description("Acuse de Recibo")> AcuseRecibo = 16
    <Description("eDNI 3.0")> eDNI30 = 17

    <Description("P. Conducir Extranjero")> PermisoConducirExtranjero = 18
    <Description("eDNI 4.0")> eDNI40 = 19
    <Description("eP. Residencia")> ePermisoResidencia = 20
    <Description("NIE Verde CRCUE")> NIEVerde = 21

    ''' <summary>
    ''' Other names that the engine and the programs over it (main program, hotels, repository) use
    ''' for the types above: each has the value of the type it names.
    ''' </summary>
    <Description("Acuse de Recibo")> AcuseDeRecibo = AcuseRecibo
    ''' <summary>
    ''' AcuseRecibo (16) has three names: AcuseRecibo, AcuseDeRecibo and this one.
    ''' </summary>
    <Description("Acuse de Recibo")> LECTURA_ZONA_ACUSE_RECIBO = AcuseRecibo
    <Description("DNI")> DocumentoNacionalIdentidad = DNI
    <Description("eDNI")> DNI_Electónico = eDNI
    <Description("eDNI")> DNI_Electrónico = eDNI
    <Description("Pasaporte")> PasaporteEspañol = Pasaporte
    <Description("P. Residencia")> PermisodeResidencia = PermisoResidencia
    ''' <summary>
    ''' Enum.Parse of any alias, e.g. "TarjetaResidencia", gives 4 like PermisoResidencia, but
    ''' ToString on 4 may print any of its six names, so compare values, not the text ToString
    ''' returns.
    ''' </summary>
    <Description("P. Residencia")> TarjetaResidencia = PermisoResidencia
    <Description("P. Residencia")> Residencia = PermisoResidencia
    <Description("P. Residencia")> Residence_Permit = PermisoResidencia
    <Description("P. Residencia")> Card_Residence = PermisoResidencia
    ''' <summary>
    ''' PermisoResidenciaEspaña is 20, ePermisoResidencia, not 4, PermisoResidencia.
    ''' </summary>
    <Description("eP. Residencia")> PermisoResidenciaEspaña = ePermisoResidencia
    <Description("NIE")> NIFExtranjero = NIE
    <Description("P. Conducir")> PermisoConducción_Español = PermisoConducir
    <Description("No Admitido")> NoAdmitido = NoEsDocumentodeIdentidad
    <Description("Desconocido")> Nada = Desconocido
    <Description("Desconocido")> NoEspecificado = Desconocido
    <Description("Desconocido")> DesconocidoPorEvaluar = Desconocido
    <Description("Documento Identidad")> Identity = DocumentoIdentidad
    ''' <summary>
    ''' The barcode names: the programs test ranges from the first barcode type (CodigoBarras1D) to
    ''' the last (CodigoBarrasQR), so the names that close such a range stand on the last one.
    ''' </summary>
    <Description("Código Barras 1D")> CodigoBarras = CodigoBarras1D
    <Description("Código Barras 1D")> CodigoDeBarras1D = CodigoBarras1D
    <Description("Código Barras 1D")> Codigo_barras = CodigoBarras1D
    <Description("Código Barras 1D")> Codigobarras1D_Programa = CodigoBarras1D
    ''' <summary>
    ''' C5_3 is 12 and C5_6 below is 15, the two ends of the barcode range.
    ''' </summary>
    <Description("Código Barras 1D")> C5_3 = CodigoBarras1D
    <Description("Código Barras DataMatrix")> CodigoDataMatrix = CodigoBarrasDataMatrix
    <Description("Código Barras DataMatrix")> Codigo_DataMatrix = CodigoBarrasDataMatrix
    <Description("Código Barras PDF417")> CodigoPDF417 = CodigoBarrasPDF417
    <Description("Código Barras QR")> CodigoQR = CodigoBarrasQR
    <Description("Código Barras QR")> Codigo_BIDI = CodigoBarrasQR
    ''' <summary>
    ''' Because Codigo_BIDI, Codigobarras_Generico, TipoCodigoBarrasDesconocido and C5_6 all equal
    ''' CodigoBarrasQR (15), a stored 15 cannot tell a QR code apart from a generic or unknown
    ''' barcode.
    ''' </summary>
    <Description("Código Barras QR")> Codigobarras_Generico = CodigoBarrasQR
    <Description("Código Barras QR")> TipoCodigoBarrasDesconocido = CodigoBarrasQR
    <Description("Código Barras QR")> C5_6 = CodigoBarrasQR

    ''' <summary>
    ''' Types that those programs name and that the engine does not read itself.
    ''' </summary>
    <Description("Otros")> Otros = 22
    <Description("NIF")> NIF = 23
    <Description("NIE NT")> NIE_NT = 24
    <Description("DNI Español")> DNI_ESPANYOL = 25
    ''' <summary>
    ''' DNIOrientativo is another name for DNI (0), and no member holds 26, so a loop from Otros
    ''' (22) to objeto (64) meets one value that ToString prints as "26" and that Enum.IsDefined
    ''' rejects.
    ''' </summary>
    <Description("DNI")> DNIOrientativo = DNI
    <Description("Lectura DNI Electrónico")> LECTURA_DNI_ELECTRONICO = 27
    <Description("Pasaporte Internacional")> InternationalPassport = 28
    <Description("Pasaporte Europeo")> PasaporteEuropeo = 29
    <Description("Pasaporte Especial")> PasaporteEspecial = 30
    <Description("Pasaporte Especial Diplomático")> PasaporteEspecialDiplomatico = 31
    <Description("Pasaporte Especial Oficial")> PasaporteEspecialOficial = 32
    <Description("Pasaporte No Conforme")> PasaporteNoConforme = 33
    <Description("Pasaporte Conductor")> PasspedConductor = 34
    <Description("P. Conducir UE")> PermisoConducirEU = 35
    <Description("Autorización Residencia")> AutorizacionResidencia = 36
    <Description("Autorización Residencia No Comunitario")> AutorizacionResidenciaNoComunitario = 37
    <Description("Citizen Card")> CitizenCard = 38
    <Description("Carta Portugal")> CartaPortugal = 39
    <Description("DNI Argentino")> ArgentinianDNI = 40
    <Description("Cédula Identidad")> CedulaIdentidad = 41
    <Description("Cédula Identidad Especial")> CedulaIdentidadEspecial = 42
    <Description("Cédula Extranjero")> CedulaExtranjero = 43
    <Description("Documento Internacional")> DocumentoInternacional = 44
    <Description("Identificación Especial")> IDENTIFICACION_ESPECIAL = 45
    <Description("Idem")> Idem = 46
    <Description("Libro de Familia")> LibroFamilia = 47
    <Description("Seguro de Salud")> Seguro_Salud = 48
    <Description("Documentación Pensiones Alimenticias")> DocumentacionPensionesAlimenticias = 49
    <Description("Notas Marginales")> notas_marginales = 50
    <Description("Código Aztec")> Codigo_Aztec = 51
    <Description("Dirección Categoría Aspirante")> DireccionCategoriaAspirante = 52
    <Description("Provincia Código Provincia")> ProvinciaCodigoProvincia = 53
    <Description("Provincia Nombre")> ProvinciaNombre = 54
    <Description("Datos Reconocido Cargo")> datosReconocidoCargo = 55
    <Description("Datos Reconocido Nombre Organismo")> datosReconocidoNombreOrganismo = 56
    <Description("Fecha Caducidad Datos Reconocido Tiene Foto")> FechaCad_DatosReconocidoTieneFoto = 57
    <Description("Nulo")> Nulo = 58
    <Description("SS")> SS = 59
    <Description("Resguardo")> Resguardo = 60
    <Description("Descripción")> Descripcion = 61
    <Description("NTR")> ntr = 62
    <Description("CIF")> cif = 63
    <Description("Objeto")> objeto = 64


End Enum
