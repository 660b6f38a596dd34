Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Text
Imports System.IO
Imports System.Drawing
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports GdPicture9
Imports Lorvivex.ImageUtilities.Interfaces
Imports System.Linq.Expressions
Imports Lorvivex.DigiIdentidad.OMR.Acuses
Imports Lorvivex.DigiIdentidad.Core.Utilidades
Imports Lorvivex.CMC7Reader.Interfaces
Imports Lorvivex.BarcodeReader.Interfaces

''' <summary>
''' Gestiona la estructura del Documento de Identidad, OCR, y OCRB que nos deja EngineOcr
''' </summary>
<System.Runtime.InteropServices.Guid("755663DA-D59B-448D-8258-2128DFFCE729"),
Serializable()>
Public Class ntnDocumentoIdentidad
    Implements INotifyPropertyChanged
    Implements ICloneable
    Implements IntnDocumentoIdentidad
    ''' <summary>
    ''' Evento cambio de propiedad. Se utiliza para el false binding con la colección del DIDManager
    ''' A su vez, los controles del grid con reconocimiento de cambios bien configurados, también pueden usar false binding
    ''' para reflejar las actualizaciones de manera automática. La implementación del interface INotifyPropertyChanged y 
    ''' el patrón con RaiseEvent PropertyChanged es imprescindible
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
#Region "Propiedades"

    ''' <summary>
    ''' Resultados del reconocimiento de codigos de barras.
    ''' Si no es un documento, es la lista de codigos de barras encontrados solamente, si es un documento, es el que termina en .codigobarras
    ''' </summary>
    <ComVisible(False)>
    <System.Xml.Serialization.XmlIgnore()>
    Public Property ResultadoCodigoBarras As List(Of Lorvivex.BarcodeReader.Interfaces.IBarcodeResponse) Implements IntnDocumentoIdentidad.ResultadoCodigoBarras
    ''' <summary>
    ''' Resultados del reconocimiento de codigos de barras exportados a un array de tipo interface y no objetos internos .net
    ''' Si no es un documento, es la lista de codigos de barras encontrados solamente, si es un documento, es el que termina en .codigobarras
    ''' </summary>
    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    <System.Xml.Serialization.XmlIgnore()>
    Public Property ResultadoCodigoBarrasCOM As Lorvivex.BarcodeReader.Interfaces.IBarcodeResponse() Implements IntnDocumentoIdentidad.ResultadoCodigoBarrasCOM
        Get
            If (Not IsNothing(ResultadoCodigoBarras)) Then
                Return ResultadoCodigoBarras.ToArray
            End If
            Return Nothing
        End Get
        Set(value As Lorvivex.BarcodeReader.Interfaces.IBarcodeResponse())
            If IsNothing(value) Then
                ResultadoCodigoBarras = Nothing
                Exit Property
            End If

            ResultadoCodigoBarras = New List(Of Lorvivex.BarcodeReader.Interfaces.IBarcodeResponse)

            For Each itm As Lorvivex.BarcodeReader.Interfaces.IBarcodeResponse In value
                ResultadoCodigoBarras.Add(itm)
            Next

        End Set
    End Property
    ''' <summary>
    ''' Resultado del reconocimiento deL <see cref="comp.Seleccion.Cpt.SeleccionarCarArch"/>
    ''' </summary>    
    Public Property ResultadoAcuseRecibo() As AcuseRecibo Implements IntnDocumentoIdentidad.ResultadoAcuseRecibo
        Get
            Return _ResultadoAcuseRecibo
        End Get
        Set(value As AcuseRecibo)
            _ResultadoAcuseRecibo = value
            NotifyPropertyChanged(Function() ResultadoAcuseRecibo)
        End Set
    End Property
    Private _ResultadoAcuseRecibo As AcuseRecibo

    ''' <summary>
    ''' Resultado del reconocimiento deL <see cref="comp.Seleccion.Cpt.SeleccionarCarArch"/>
    ''' </summary>    
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property ResultadoCheque() As ICMC7Read Implements IntnDocumentoIdentidad.ResultadoCheque
        Get
            Return _ResultadoCheque
        End Get
        Set(value As ICMC7Read)
            _ResultadoCheque = value
            NotifyPropertyChanged(Function() ResultadoCheque)
        End Set
    End Property
    ''' <summary>
    ''' The cheque result is kept in a private auto-property rather than a field. The public
    ''' property is the one that raises PropertyChanged.
    ''' </summary>
    Private Property _ResultadoCheque As ICMC7Read

    ''' <summary>
    ''' Número de Orden relativo dentro de un proceso
    ''' </summary>
    Public Property NumOrden() As Integer Implements IntnDocumentoIdentidad.NumOrden
        Get
            Return _numOrden
        End Get
        Set(value As Integer)
            _numOrden = value
            NotifyPropertyChanged(Function() NumOrden)
        End Set
    End Property
    Private _numOrden As Integer


    ''' <summary>
    ''' Tipo de documento, [TIPODOC] en el paquete
    ''' </summary>
    Public Property TipoDeDocumento() As obmezaTipoDocumento Implements IntnDocumentoIdentidad.TipoDeDocumento
        Get
            Return _tipoDeDocumento
        End Get
        Set(value As obmezaTipoDocumento)
            _tipoDeDocumento = value
            NotifyPropertyChanged(Function() TipoDeDocumento)
        End Set
    End Property
    Private _tipoDeDocumento As obmezaTipoDocumento

    ''' <summary>
    ''' Tipo de cara, [CARACS] en el paquete
    ''' </summary>
    Public Property TipoDeDocumentoAnverso() As obmezaTipoCarasDocumento Implements IntnDocumentoIdentidad.TipoDeDocumentoAnverso
        Get
            Return _tipoDeDocumentoAnverso
        End Get
        Set(value As obmezaTipoCarasDocumento)
            _tipoDeDocumentoAnverso = value
            NotifyPropertyChanged(Function() TipoDeDocumentoAnverso)
        End Set
    End Property
    Private _tipoDeDocumentoAnverso As obmezaTipoCarasDocumento

    ''' <summary>
    ''' Tipo de cara, [CARACS] en el paquete
    ''' </summary>
    Public Property TipoDeDocumentoReverso() As obmezaTipoCarasDocumento Implements IntnDocumentoIdentidad.TipoDeDocumentoReverso
        Get
            Return _tipoDeDocumentoReverso
        End Get
        Set(value As obmezaTipoCarasDocumento)
            _tipoDeDocumentoReverso = value
            NotifyPropertyChanged(Function() TipoDeDocumentoReverso)
        End Set
    End Property
    Private _tipoDeDocumentoReverso As obmezaTipoCarasDocumento


    Public Property CarasAlternadas() As Boolean Implements IntnDocumentoIdentidad.CarasAlternadas
        Get
            Return _carasAlternadas
        End Get
        Set(value As Boolean)
            _carasAlternadas = value
            NotifyPropertyChanged(Function() CarasAlternadas)

        End Set
    End Property
    ''' <summary>
    ''' Faces are not swapped by default. The value is only stored and notified here, and it is left
    ''' out of DatosDefinitivosIguales.
    ''' </summary>
    Private _carasAlternadas As Boolean = False


    Public Property RotacionCaraA() As Integer Implements IntnDocumentoIdentidad.RotacionCaraA
        Get
            Return _rotacionCaraA
        End Get
        Set(value As Integer)
            _rotacionCaraA = value
            NotifyPropertyChanged(Function() RotacionCaraA)
        End Set
    End Property
    ''' <summary>
    ''' Stored as given, with no range check.
    ''' </summary>
    Private _rotacionCaraA As Integer = 0

    Public Property RotacionCaraB() As Integer Implements IntnDocumentoIdentidad.RotacionCaraB
        Get
            Return _rotacionCaraB
        End Get
        Set(value As Integer)
            _rotacionCaraB = value
            NotifyPropertyChanged(Function() RotacionCaraB)
        End Set
    End Property
    Private _rotacionCaraB As Integer = 0

    ''' <summary>
    ''' Ruta de la imagen correspondiente al Anverso del documento de identidad 
    ''' </summary>    
    Public Property RutaImagenAnverso() As String Implements IntnDocumentoIdentidad.RutaImagenAnverso
        Get
            Return _rutaImagenAnverso
        End Get
        Set(value As String)
            _rutaImagenAnverso = value
            NotifyPropertyChanged(Function() RutaImagenAnverso)

        End Set
    End Property
    Private _rutaImagenAnverso As String
    ''' <summary>
    ''' Ruta de la imagen correspondiente al Reverso del documento de identidad 
    ''' </summary>
    Public Property RutaImagenReverso() As String Implements IntnDocumentoIdentidad.RutaImagenReverso
        Get
            Return _rutaImagenReverso
        End Get
        Set(value As String)
            _rutaImagenReverso = value
            NotifyPropertyChanged(Function() RutaImagenReverso)

        End Set
    End Property
    Private _rutaImagenReverso As String
    ''' <summary>
    ''' Ruta de la imagen correspondiente a la Foto facial incluida en el documento de identidad
    ''' </summary>
    Public Property RutaImagenFoto() As String Implements IntnDocumentoIdentidad.RutaImagenFoto
        Get
            Return _rutaImagenFoto
        End Get
        Set(value As String)
            _rutaImagenFoto = value
            NotifyPropertyChanged(Function() RutaImagenFoto)

        End Set
    End Property
    Private _rutaImagenFoto As String

    ''' <summary>
    ''' Ruta de la imagen correspondiente a la Firma manuscrita incluida en el documento de identidad
    ''' </summary>
    Public Property RutaImagenFirma() As String Implements IntnDocumentoIdentidad.RutaImagenFirma
        Get
            Return _rutaImagenFirma
        End Get
        Set(value As String)
            _rutaImagenFirma = value
            NotifyPropertyChanged(Function() RutaImagenFirma)

        End Set
    End Property
    Private _rutaImagenFirma As String

    ''' <summary>
    ''' Número de Documento de Identidad
    ''' </summary>
    Public Property NumeroDocumento() As String Implements IntnDocumentoIdentidad.NumeroDocumento
        Get
            Return _numeroDocumento
        End Get
        Set(value As String)
            _numeroDocumento = value
            NotifyPropertyChanged(Function() NumeroDocumento)

        End Set
    End Property
    Private _numeroDocumento As String
    ''' <summary>
    ''' Nivel de confianza global del reconocimiento del número de documento
    ''' </summary>
    Public Property NumeroDocumentoConfianza() As Integer Implements IntnDocumentoIdentidad.NumeroDocumentoConfianza
        Get
            Return _numeroDocumentoConfianza
        End Get
        Set(value As Integer)
            _numeroDocumentoConfianza = value
            NotifyPropertyChanged(Function() NumeroDocumentoConfianza)
        End Set
    End Property
    Private _numeroDocumentoConfianza As Integer
    Friend Property NumerDocumentoCaraA() As String
        Get
            Return _numerDocumentoCaraA
        End Get
        Set(value As String)
            _numerDocumentoCaraA = value
            NotifyPropertyChanged(Function() NumerDocumentoCaraA)

        End Set
    End Property
    Private _numerDocumentoCaraA As String


    ''' <summary>
    ''' Nombre del Documentante leído de forma legible (inentificado en las pruebas como Camel Case)
    ''' </summary>
    Public Property NombrePropio() As String Implements IntnDocumentoIdentidad.NombrePropio
        Get
            Return _nombrePropio
        End Get
        Set(value As String)
            _nombrePropio = value
            NotifyPropertyChanged(Function() NombrePropio)

        End Set
    End Property
    Private _nombrePropio As String
    ''' <summary>
    ''' Nivel de confianza global del reconocimiento del nombre propio
    ''' </summary>
    Public Property NombrePropioConfianza() As Integer Implements IntnDocumentoIdentidad.NombrePropioConfianza
        Get
            Return _nombrePropioConfianza
        End Get
        Set(value As Integer)
            _nombrePropioConfianza = value
            NotifyPropertyChanged(Function() NombrePropioConfianza)

        End Set
    End Property
    Private _nombrePropioConfianza As Integer = 0
    ''' <summary>
    ''' Primer apellido leído de forma legible(inentificado en las pruebas como Camel Case)
    ''' </summary>
    Public Property NombreApellidoPrimero() As String Implements IntnDocumentoIdentidad.NombreApellidoPrimero
        Get
            Return _nombreApellidoPrimero
        End Get
        Set(value As String)
            _nombreApellidoPrimero = value
            NotifyPropertyChanged(Function() NombreApellidoPrimero)

        End Set
    End Property
    Private _nombreApellidoPrimero As String
    ''' <summary>
    ''' Nivel de confianza global del reconocimiento del primer apellido
    ''' </summary>
    Public Property NombreApellidoPrimeroConfianza() As Integer Implements IntnDocumentoIdentidad.NombreApellidoPrimeroConfianza
        Get
            Return _nombreApellidoPrimeroConfianza
        End Get
        Set(value As Integer)
            _nombreApellidoPrimeroConfianza = value
            NotifyPropertyChanged(Function() NombreApellidoPrimeroConfianza)

        End Set
    End Property
    Private _nombreApellidoPrimeroConfianza As Integer = 0
    ''' <summary>
    ''' Segundo apellido leído de forma legible(inentificado en las pruebas como Camel Case)
    ''' </summary>
    Public Property NombreApellidoSegundo() As String Implements IntnDocumentoIdentidad.NombreApellidoSegundo
        Get
            Return _nombreApellidoSegundo
        End Get
        Set(value As String)
            _nombreApellidoSegundo = value
            NotifyPropertyChanged(Function() NombreApellidoSegundo)

        End Set
    End Property
    Private _nombreApellidoSegundo As String
    ''' <summary>
    ''' Nivel de confianza global del reconocimiento del segundo apellido
    ''' </summary>
    Public Property NombreApellidoSegundoConfianza() As Integer Implements IntnDocumentoIdentidad.NombreApellidoSegundoConfianza
        Get
            Return _nombreApellidoSegundoConfianza
        End Get
        Set(value As Integer)
            _nombreApellidoSegundoConfianza = value
            NotifyPropertyChanged(Function() NombreApellidoSegundoConfianza)

        End Set
    End Property

    Private _nombreApellidoSegundoConfianza As Integer = 0

    ''' <summary>
    ''' Ultimo recurso para el primer apellido en documentos ilegibles
    ''' </summary>
    Public Property NombreApellidoPrimeroBis() As String Implements IntnDocumentoIdentidad.NombreApellidoPrimeroBis
        Get
            Return _NombreApellidoPrimeroBis
        End Get
        Set(value As String)
            _NombreApellidoPrimeroBis = value
            NotifyPropertyChanged(Function() NombreApellidoPrimeroBis)

        End Set
    End Property
    Private _NombreApellidoPrimeroBis As String
    ''' <summary>
    ''' Ultimo recurso para el segundo apellido en documentos ilegibles
    ''' </summary>
    Public Property NombreApellidoSegundoBis() As String Implements IntnDocumentoIdentidad.NombreApellidoSegundoBis
        Get
            Return _NombreApellidoSegundoBis
        End Get
        Set(value As String)
            _NombreApellidoSegundoBis = value
            NotifyPropertyChanged(Function() NombreApellidoSegundoBis)

        End Set
    End Property
    Private _NombreApellidoSegundoBis As String
    ''' <summary>
    ''' Ultimo recurso para el Nombre propio en documentos ilegibles, No implementado a fecha de 06/02/2014
    ''' </summary>
    Public Property NombrePropioBis() As String Implements IntnDocumentoIdentidad.NombrePropioBis
        Get
            Return _nombrePropioBis
        End Get
        Set(value As String)
            _nombrePropioBis = value
            NotifyPropertyChanged(Function() NombrePropioBis)

        End Set
    End Property
    Private _nombrePropioBis As String
    ''' <summary>
    ''' Fecha en que se expide el documento de identidad
    ''' </summary>
    Public Property FechaExpedicion() As String Implements IntnDocumentoIdentidad.FechaExpedicion
        Get
            Return _fechaExpedicion
        End Get
        Set(value As String)
            _fechaExpedicion = value
            NotifyPropertyChanged(Function() FechaExpedicion)

        End Set
    End Property
    Private _fechaExpedicion As String
    ''' <summary>
    ''' Nivel de confianza global del reconocimiento de la fecha de expedicion
    ''' </summary>
    Public Property FechaExpedicionConfianza() As Integer Implements IntnDocumentoIdentidad.FechaExpedicionConfianza
        Get
            Return _fechaExpedicionConfianza
        End Get
        Set(value As Integer)
            _fechaExpedicionConfianza = value
            NotifyPropertyChanged(Function() FechaExpedicionConfianza)

        End Set
    End Property
    Private _fechaExpedicionConfianza As Integer = 0
    ''' <summary>
    ''' Fecha de caducidad del documento de identidad
    ''' </summary>
    Public Property FechaCaducidad() As String Implements IntnDocumentoIdentidad.FechaCaducidad
        Get
            Return _fechaCaducidad
        End Get
        Set(value As String)
            _fechaCaducidad = value
            NotifyPropertyChanged(Function() FechaCaducidad)

        End Set
    End Property
    Private _fechaCaducidad As String
    ''' <summary>
    ''' Nivel de confianza global del reconocimiento de la fecha de caducidad
    ''' </summary>
    Public Property FechaCaducidadConfianza() As Integer Implements IntnDocumentoIdentidad.FechaCaducidadConfianza
        Get
            Return _fechaCaducidadConfianza
        End Get
        Set(value As Integer)
            _fechaCaducidadConfianza = value
            NotifyPropertyChanged(Function() FechaCaducidadConfianza)

        End Set
    End Property
    Private _fechaCaducidadConfianza As Integer
    ''' <summary>
    ''' Código de País obtenido del JSON
    ''' </summary>
    Public Property CodigoPais() As String Implements IntnDocumentoIdentidad.CodigoPais
        Get
            Return _codigoPais
        End Get
        Set(value As String)
            _codigoPais = value
            NotifyPropertyChanged(Function() CodigoPais)

        End Set
    End Property
    Private _codigoPais As String
    ''' <summary>
    ''' Nivel de confianza global del reconocimiento del pais
    ''' </summary>
    Public Property CodigoPaisConfianza() As Integer Implements IntnDocumentoIdentidad.CodigoPaisConfianza
        Get
            Return _codigoPaisConfianza
        End Get
        Set(value As Integer)
            _codigoPaisConfianza = value
            NotifyPropertyChanged(Function() CodigoPaisConfianza)
        End Set
    End Property
    Private _codigoPaisConfianza As Integer
    ''' <summary>
    ''' Variable para la capa de presentación gobal por pantalla PAIS:ESPAÑA, definida como Nacion para diferenciarla
    ''' de un país de nacimiento en la cara A que no consta si es español o no
    ''' </summary>
    Public Property Nacion() As String Implements IntnDocumentoIdentidad.Nacion
        Get
            Return _nacion
        End Get
        Set(value As String)
            _nacion = value
            NotifyPropertyChanged(Function() Nacion)

        End Set
    End Property
    Private _nacion As String
    Friend Property CodigoPaisCaraA() As String
        Get
            Return _codigoPaisCaraA
        End Get
        Set(value As String)
            _codigoPaisCaraA = value
            NotifyPropertyChanged(Function() CodigoPaisCaraA)

        End Set
    End Property
    Private _codigoPaisCaraA As String
    ''' <summary>
    ''' Lugar de nacimiento del titular
    ''' </summary>
    Public Property LugarNacimiento() As String Implements IntnDocumentoIdentidad.LugarNacimiento
        Get
            Return _lugarNacimiento
        End Get
        Set(value As String)
            _lugarNacimiento = value
            NotifyPropertyChanged(Function() LugarNacimiento)

        End Set
    End Property
    Private _lugarNacimiento As String
    ''' <summary>
    ''' Nivel de confianza global del reconocimiento del lugar de nacimiento
    ''' </summary>
    Public Property LugarNacimientoConfianza() As Integer Implements IntnDocumentoIdentidad.LugarNacimientoConfianza
        Get
            Return _lugarNacimientoConfianza
        End Get
        Set(value As Integer)
            _lugarNacimientoConfianza = value
            NotifyPropertyChanged(Function() LugarNacimientoConfianza)

        End Set
    End Property
    Private _lugarNacimientoConfianza As Integer = 0
    ''' <summary>
    ''' Provincia/País de Nacimiento del titular
    ''' </summary>
    Public Property ProvinciaNacimiento() As String Implements IntnDocumentoIdentidad.ProvinciaNacimiento
        Get
            Return _provinciaNacimiento
        End Get
        Set(value As String)
            _provinciaNacimiento = value
            NotifyPropertyChanged(Function() ProvinciaNacimiento)

        End Set
    End Property
    Private _provinciaNacimiento As String
    ''' <summary>
    ''' Nivel de confianza global del reconocimiento de la provincia/pais de nacimiento
    ''' </summary>
    Public Property ProvinciaNacimientoConfianza() As Integer Implements IntnDocumentoIdentidad.ProvinciaNacimientoConfianza
        Get
            Return _provinciaNacimientoConfianza
        End Get
        Set(value As Integer)
            _provinciaNacimientoConfianza = value
            NotifyPropertyChanged(Function() ProvinciaNacimientoConfianza)

        End Set
    End Property
    Private _provinciaNacimientoConfianza As Integer = 0
    ''' <summary>
    ''' Fecha de Nacimiento del titular 
    ''' </summary>
    Public Property FechaNacimiento() As String Implements IntnDocumentoIdentidad.FechaNacimiento
        Get
            Return _fechaNacimiento
        End Get
        Set(value As String)
            _fechaNacimiento = value
            NotifyPropertyChanged(Function() FechaNacimiento)

        End Set
    End Property
    Private _fechaNacimiento As String
    ''' <summary>
    ''' Nivel de confianza global del reconocimiento de la fecha de Nacimiento
    ''' </summary>
    Public Property FechaNacimientoConfianza() As Integer Implements IntnDocumentoIdentidad.FechaNacimientoConfianza
        Get
            Return _fechaNacimientoConfianza
        End Get
        Set(value As Integer)
            _fechaNacimientoConfianza = value
            NotifyPropertyChanged(Function() FechaNacimientoConfianza)

        End Set
    End Property
    Private _fechaNacimientoConfianza As Integer = 0
    Public Property FechaNacimientoCaraA() As String Implements IntnDocumentoIdentidad.FechaNacimientoCaraA
        Get
            Return _fechaNacimientoCaraA
        End Get
        Set(value As String)
            _fechaNacimientoCaraA = value
            NotifyPropertyChanged(Function() FechaNacimientoCaraA)

        End Set
    End Property
    Private _fechaNacimientoCaraA As String
    ''' <summary>
    ''' Nombre de los Padres de Nacimiento del titular
    ''' </summary>
    Public Property NombrePadres() As String Implements IntnDocumentoIdentidad.NombrePadres
        Get
            Return _nombrePadres
        End Get
        Set(value As String)
            _nombrePadres = value
            NotifyPropertyChanged(Function() NombrePadres)

        End Set
    End Property
    Private _nombrePadres As String
    ''' <summary>
    ''' Nivel de confianza global del reconocimiento de los nombres de los padres
    ''' </summary>
    Public Property NombrePadresConfianza() As Integer Implements IntnDocumentoIdentidad.NombrePadresConfianza
        Get
            Return _nombrePadresConfianza
        End Get
        Set(value As Integer)
            _nombrePadresConfianza = value
            NotifyPropertyChanged(Function() NombrePadresConfianza)

        End Set
    End Property
    Private _nombrePadresConfianza As Integer = 0
    ''' <summary>
    ''' Sexo del titular
    ''' </summary>
    Public Property Sexo() As obmezaSexo Implements IntnDocumentoIdentidad.Sexo
        Get
            Return _sexo
        End Get
        Set(value As obmezaSexo)
            _sexo = value
            NotifyPropertyChanged(Function() Sexo)

        End Set
    End Property
    Private _sexo As obmezaSexo
    ''' <summary>
    ''' Nivel de confianza global del reconocimiento del sexo
    ''' </summary>
    Public Property SexoConfianza() As Integer Implements IntnDocumentoIdentidad.SexoConfianza
        Get
            Return _sexoConfianza
        End Get
        Set(value As Integer)
            _sexoConfianza = value
            NotifyPropertyChanged(Function() SexoConfianza)

        End Set
    End Property
    Private _sexoConfianza As Integer = 0
    Friend Property SexoCaraB() As String
        Get
            Return _sexoCaraB
        End Get
        Set(value As String)
            _sexoCaraB = value
            NotifyPropertyChanged(Function() SexoCaraB)

        End Set
    End Property
    Private _sexoCaraB As String
    ''' <summary>
    ''' Domicilio del titular
    ''' </summary>
    Public Property Domicilio() As String Implements IntnDocumentoIdentidad.Domicilio
        Get
            Return _domicilio
        End Get
        Set(value As String)
            _domicilio = value
            NotifyPropertyChanged(Function() Domicilio)

        End Set
    End Property
    Private _domicilio As String
    ''' <summary>
    ''' Nivel de confianza global del reconocimiento del domicilio
    ''' </summary>
    Public Property DomicilioConfianza() As Integer Implements IntnDocumentoIdentidad.DomicilioConfianza
        Get
            Return _domicilioConfianza
        End Get
        Set(value As Integer)
            _domicilioConfianza = value
            NotifyPropertyChanged(Function() DomicilioConfianza)
        End Set
    End Property
    Private _domicilioConfianza As Integer
    ''' <summary>
    ''' Localidad del titular
    ''' </summary>
    Public Property Localidad() As String Implements IntnDocumentoIdentidad.Localidad
        Get
            Return _localidad
        End Get
        Set(value As String)
            _localidad = value
            NotifyPropertyChanged(Function() Localidad)

        End Set
    End Property
    Private _localidad As String
    ''' <summary>
    ''' Nivel de confianza global del reconocimiento de la localidad
    ''' </summary>
    Public Property LocalidadConfianza() As Integer Implements IntnDocumentoIdentidad.LocalidadConfianza
        Get
            Return _localidadConfianza
        End Get
        Set(value As Integer)
            _localidadConfianza = value
            NotifyPropertyChanged(Function() LocalidadConfianza)

        End Set
    End Property
    Private _localidadConfianza As Integer = 0
    ''' <summary>
    ''' Provincia o Estado del domicilio del titular
    ''' </summary>
    Public Property Provincia() As String Implements IntnDocumentoIdentidad.Provincia
        Get
            Return _provincia
        End Get
        Set(value As String)
            _provincia = value
            NotifyPropertyChanged(Function() Provincia)

        End Set
    End Property
    Private _provincia As String
    ''' <summary>
    ''' Nivel de confianza global del reconocimiento de la Provincia/Estado
    ''' </summary>
    Public Property ProvinciaConfianza() As Integer Implements IntnDocumentoIdentidad.ProvinciaConfianza
        Get
            Return _provinciaConfianza
        End Get
        Set(value As Integer)
            _provinciaConfianza = value
            NotifyPropertyChanged(Function() ProvinciaConfianza)

        End Set
    End Property
    Private _provinciaConfianza As Integer
#Region "OCRB"
    Friend Property NumerDocumentoOCRB() As String
        Get
            Return _numerDocumentoOCRB
        End Get
        Set(value As String)
            _numerDocumentoOCRB = value
            NotifyPropertyChanged(Function() NumerDocumentoOCRB)

        End Set
    End Property
    Private _numerDocumentoOCRB As String
    Friend Property DigitoControl1NumDocOCRB() As String
        Get
            Return _digitoControl1NumDocOCRB
        End Get
        Set(value As String)
            _digitoControl1NumDocOCRB = value
            NotifyPropertyChanged(Function() DigitoControl1NumDocOCRB)

        End Set
    End Property
    Private _digitoControl1NumDocOCRB As String
    Friend Property FechaNacimientoOCRB() As String
        Get
            Return _fechaNacimientoOCRB
        End Get
        Set(value As String)
            _fechaNacimientoOCRB = value
            NotifyPropertyChanged(Function() FechaNacimientoOCRB)

        End Set
    End Property
    Private _fechaNacimientoOCRB As String
    Friend Property SexoOCRB() As String
        Get
            Return _sexoOCRB
        End Get
        Set(value As String)
            _sexoOCRB = value
            NotifyPropertyChanged(Function() SexoOCRB)

        End Set
    End Property
    Private _sexoOCRB As String
    Friend Property FechaCaducidadOCRB() As String
        Get
            Return _fechaCaducidadOCRB
        End Get
        Set(value As String)
            _fechaCaducidadOCRB = value
            NotifyPropertyChanged(Function() FechaCaducidadOCRB)

        End Set
    End Property
    Private _fechaCaducidadOCRB As String
    Friend Property digitoControl2FecNacOCRB() As String
        Get
            Return _digitoControl2FecNacOCRB
        End Get
        Set(value As String)
            _digitoControl2FecNacOCRB = value
            NotifyPropertyChanged(Function() digitoControl2FecNacOCRB)

        End Set
    End Property
    Private _digitoControl2FecNacOCRB As String
    Friend Property digitoControl3FecCadOCRB() As String
        Get
            Return _digitoControl3FecCadOCRB
        End Get
        Set(value As String)
            _digitoControl3FecCadOCRB = value
            NotifyPropertyChanged(Function() digitoControl3FecCadOCRB)

        End Set
    End Property
    Private _digitoControl3FecCadOCRB As String
    Friend Property digitoControl4DigConOCRB() As String
        Get
            Return _digitoControl4DigConOCRB
        End Get
        Set(value As String)
            _digitoControl4DigConOCRB = value
            NotifyPropertyChanged(Function() digitoControl4DigConOCRB)

        End Set
    End Property
    Private _digitoControl4DigConOCRB As String
    Friend Property CodigoPaisOCRB() As String
        Get
            Return _codigoPaisOCRB
        End Get
        Set(value As String)
            _codigoPaisOCRB = value
            NotifyPropertyChanged(Function() CodigoPaisOCRB)

        End Set
    End Property
    Private _codigoPaisOCRB As String
    Friend Property NombreApellidoPrimeroOCRB() As String
        Get
            Return _nombreApellidoPrimeroOCRB
        End Get
        Set(value As String)
            _nombreApellidoPrimeroOCRB = value
            NotifyPropertyChanged(Function() NombreApellidoPrimeroOCRB)

        End Set
    End Property
    Private _nombreApellidoPrimeroOCRB As String
    Friend Property NombreApellidoSegundoOCRB() As String
        Get
            Return _nombreApellidoSegundoOCRB
        End Get
        Set(value As String)
            _nombreApellidoSegundoOCRB = value
            NotifyPropertyChanged(Function() NombreApellidoSegundoOCRB)

        End Set
    End Property
    Private _nombreApellidoSegundoOCRB As String
    Friend Property NombrePropioCaraOCRB() As String
        Get
            Return _nombrePropioCaraOCRB
        End Get
        Set(value As String)
            _nombrePropioCaraOCRB = value
            NotifyPropertyChanged(Function() NombrePropioCaraOCRB)

        End Set
    End Property
    Private _nombrePropioCaraOCRB As String

    Public Property OcrB() As String Implements IntnDocumentoIdentidad.OcrB
        Get
            Return _ocrB
        End Get
        Set(value As String)
            _ocrB = value
            NotifyPropertyChanged(Function() OcrB)

        End Set
    End Property
    Private _ocrB As String

#End Region
    ''' <summary>
    ''' Observaciones en la lectura del documento o generales para los exportadanes de texto
    ''' </summary>
    Public Property Observaciones As String Implements IntnDocumentoIdentidad.Observaciones
        Get
            Return _Observaciones
        End Get
        Set(value As String)
            _Observaciones = value
            NotifyPropertyChanged(Function() Observaciones)

        End Set
    End Property
    Private _Observaciones As String

    Public Property ProvinciaNacimientoEsUnPais As Boolean Implements IntnDocumentoIdentidad.ProvinciaNacimientoEsUnPais
        Get
            Return _ProvinciaNacimientoEsUnPais
        End Get
        Set(value As Boolean)
            _ProvinciaNacimientoEsUnPais = value
            NotifyPropertyChanged(Function() ProvinciaNacimientoEsUnPais)

        End Set
    End Property
    Private _ProvinciaNacimientoEsUnPais As Boolean

    Public Property LetrasTipoDocumentoMRZ As String Implements IntnDocumentoIdentidad.LetrasTipoDocumentoMRZ
        Get
            Return _LetrasTipoDocumentoMRZ
        End Get
        Set(value As String)
            _LetrasTipoDocumentoMRZ = value
            NotifyPropertyChanged(Function() LetrasTipoDocumentoMRZ)
        End Set
    End Property
    Private _LetrasTipoDocumentoMRZ As String
    ''' <summary>
    ''' Variable necesario para que el objeto de datos en un retorno de llamada indique que el nombre lleva datos no segmentados, existe, pero debido a que la maxima capacidad de la mrz es de 30 caracteres,
    ''' Se puede suponser que en el caso de ser un TD3 (por nuestra lógica de lectura), que estemos ante un nombre completo y no segmentado
    ''' </summary>
    Public Property EstaNombreCompletoMRZ As Boolean Implements IntnDocumentoIdentidad.EstaNombreCompletoMRZ
        Get
            Return _EstaNombreCompletoMRZ
        End Get
        Set(value As Boolean)
            _EstaNombreCompletoMRZ = value
            NotifyPropertyChanged(Function() EstaNombreCompletoMRZ)
        End Set
    End Property
    Private _EstaNombreCompletoMRZ As Boolean = False
    'Nuevos campos pasport
    Public Property NumeroSoporte As String Implements IntnDocumentoIdentidad.NumeroSoporte
        Get
            Return _NumeroSoporte
        End Get
        Set(value As String)
            _NumeroSoporte = value
            NotifyPropertyChanged(Function() NumeroSoporte)

        End Set
    End Property
    Private _NumeroSoporte As String
    ''' <summary>
    ''' Nivel de confianza global del reconocimiento del Número de Soporte
    ''' </summary>
    Public Property NumeroSoporteConfianza() As Integer Implements IntnDocumentoIdentidad.NumeroSoporteConfianza
        Get
            Return _NumeroSoporteConfianza
        End Get
        Set(value As Integer)
            _NumeroSoporteConfianza = value
            NotifyPropertyChanged(Function() NumeroSoporteConfianza)
        End Set
    End Property
    Private _NumeroSoporteConfianza As Integer
    Friend Property NumeroSoporteCaraA As String
        Get
            Return _NumeroSoporteCaraA
        End Get
        Set(value As String)
            _NumeroSoporteCaraA = value
            NotifyPropertyChanged(Function() NumeroSoporteCaraA)
        End Set
    End Property
    Private _NumeroSoporteCaraA As String
    Friend Property NumeroSoporteCaraAConfianza As Integer
        Get
            Return _NumeroSoporteCaraAConfianza
        End Get
        Set(value As Integer)
            _NumeroSoporteCaraAConfianza = value
            NotifyPropertyChanged(Function() NumeroSoporteCaraAConfianza)
        End Set
    End Property
    Private _NumeroSoporteCaraAConfianza As Integer
    Public Property CodigoPaisEmisor As String Implements IntnDocumentoIdentidad.CodigoPaisEmisor
        Get
            Return _CodigoPaisEmisor
        End Get
        Set(value As String)
            _CodigoPaisEmisor = value
            NotifyPropertyChanged(Function() CodigoPaisEmisor)
        End Set
    End Property
    Private _CodigoPaisEmisor As String
    ''' <summary>
    ''' Nivel de confianza global del reconocimiento del pais emisor
    ''' </summary>
    Public Property CodigoPaisEmisorConfianza() As Integer Implements IntnDocumentoIdentidad.CodigoPaisEmisorConfianza
        Get
            Return _CodigoPaisEmisorConfianza
        End Get
        Set(value As Integer)
            _CodigoPaisEmisorConfianza = value
            NotifyPropertyChanged(Function() CodigoPaisEmisorConfianza)
        End Set
    End Property
    Private _CodigoPaisEmisorConfianza As Integer
    Public Property NacionEmisora As String Implements IntnDocumentoIdentidad.NacionEmisora
        Get
            Return _NacionEmisora
        End Get
        Set(value As String)
            _NacionEmisora = value
            NotifyPropertyChanged(Function() NacionEmisora)
        End Set
    End Property
    Private _NacionEmisora As String
    Public Property ProvinciaEsUnPais As Boolean Implements IntnDocumentoIdentidad.ProvinciaEsUnPais
        Get
            Return _ProvinciaEsUnPais
        End Get
        Set(value As Boolean)
            _ProvinciaEsUnPais = value
            NotifyPropertyChanged(Function() ProvinciaEsUnPais)
        End Set
    End Property
    Private _ProvinciaEsUnPais As Boolean
    ''' <summary>
    ''' Variable para la nacionalidad del documento, esto suele ser exclusivo de pasaportes, que se puede utilizar 
    ''' por ejemplo en cartas de visado, según FA-Nacionalidad en el MRZ, no suele aparecer en otros documentos
    ''' </summary>
    Public Property Nacionalidad As String Implements IntnDocumentoIdentidad.Nacionalidad
        Get
            Return _Nacionalidad
        End Get
        Set(value As String)
            _Nacionalidad = value
            NotifyPropertyChanged(Function() Nacionalidad)
        End Set
    End Property
    Private _Nacionalidad As String
    Public Property MRZLeidoOCR As String Implements IntnDocumentoIdentidad.MRZLeidoOCR
        Get
            Return _MRZLeidoOCR
        End Get
        Set(value As String)
            _MRZLeidoOCR = value
            NotifyPropertyChanged(Function() MRZLeidoOCR)
        End Set
    End Property
    Private _MRZLeidoOCR As String
    Public Property MRZ As String Implements IntnDocumentoIdentidad.MRZ
        Get
            Return _MRZ
        End Get
        Set(value As String)
            _MRZ = value
            NotifyPropertyChanged(Function() MRZ)
        End Set
    End Property
    Private _MRZ As String
#End Region
    ''' <summary>
    ''' Constructor
    ''' </summary>    
    Public Sub New()
    End Sub
    ''' <summary>
    ''' The property name is taken from the lambda's member, so renaming a property keeps the event
    ''' name in step. The lambda must be a plain property access such as Function() NumOrden;
    ''' anything else fails the cast to MemberExpression.
    ''' </summary>
    Private Sub NotifyPropertyChanged(Of T)(ByVal _property As Expression(Of Func(Of T)))
        Dim _body As MemberExpression = CType(_property.Body, MemberExpression)
        ' Raising the event with no subscribers does nothing, so setters can call this freely.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(_body.Member.Name))
    End Sub

    ''' <summary>
    ''' Convierte el resultado en código html, la pagina se retorna vacia pero debe contener la estructura básica para
    ''' que tenga significado, necesitamos, html, head, title y body.
    ''' </summary>
    ''' <returns>Documento html en formato string</returns>
    ''' <remarks>Se ha que modificar para añadir expresiones regulares con los siguientes tags. Url, atributos de un tag </remarks>
    Public Function ToHTML(ByVal PathAnverso As String, ByVal PathReverso As String, Optional ByVal OnlyImages As Boolean = False) As Object Implements IntnDocumentoIdentidad.ToHTML
        ' These temp names are fixed, so every call writes to the same two files in the temp
        ' folder.
        Dim tempImageA As String = Path.GetTempPath & "1.jpg"
        Dim tempImageB As String = Path.GetTempPath & "2.jpg"
        If IsNothing(Me) Then
            Throw New NullReferenceException("El es nulo")
        End If
        Dim strb As New StringBuilder
        ' The page keeps the html, title and body structure in every mode. The title is the
        ' document number, which may be empty.
        strb.Append(ModHTML.TAG(ModHTML.TAGS.HTML, ModHTML.TagState.Open))
        strb.Append(ModHTML.Enclose(ModHTML.TAGS.TITLE, Me.NumeroDocumento))
        strb.Append(ModHTML.TAG(ModHTML.TAGS.BODY, ModHTML.TagState.Open))
        ' OnlyImages leaves out the data block; the images are added in both modes and always come
        ' after the data.
        If OnlyImages Then
            HTMLExtractImages(PathAnverso, PathReverso, tempImageA, tempImageB, strb)
        Else
            HTMLExtractData(strb)
            HTMLExtractImages(PathAnverso, PathReverso, tempImageA, tempImageB, strb)
        End If
        strb.Append(ModHTML.TAG(ModHTML.TAGS.BODY, ModHTML.TagState.Closed))
        strb.Append(ModHTML.TAG(ModHTML.TAGS.HTML, ModHTML.TagState.Closed))
        Return strb.ToString
    End Function

    Private Sub HTMLExtractData(strb As StringBuilder)
        Dim hastable As PropertyInfo() = Me.GetType().GetProperties
        ' Any value other than Masculino is shown as FEMENINO.
        Dim strsex As String = IIf(Me.Sexo = obmezaSexo.Masculino, "MASCULINO", "FEMENINO")
        strb.Append("<hr/>")
        If Me.TipoDeDocumento = obmezaTipoDocumento.Cheque Then
            Try
                strb.Append(ModHTML.Enclose(ModHTML.TAGS.STRONG, "Número de Cheque:") & Me.NumeroDocumento)
                ' The cheque text in Observaciones is split at the labels "Numero", "Entidad",
                ' "Oficina", "Cuenta:" and "Dígitos de", in that order. Each piece starts one
                ' character before its label. Example: with "Numero" at 10 and "Entidad" at 20,
                ' the second piece is Substring(9, 9). A missing or out-of-order label, or
                ' "Numero" at position 0, gives a negative length or index and falls into the
                ' catch.
                strb.Append(ModHTML.Enclose(ModHTML.TAGS.DIV, Me.Observaciones.Substring(0, Observaciones.IndexOf("Numero") - 1)))
                strb.Append(ModHTML.Enclose(ModHTML.TAGS.DIV, Me.Observaciones.Substring(Observaciones.IndexOf("Numero") - 1, Observaciones.IndexOf("Entidad") - Observaciones.IndexOf("Numero") - 1)))
                strb.Append(ModHTML.Enclose(ModHTML.TAGS.DIV, Me.Observaciones.Substring(Observaciones.IndexOf("Entidad") - 1, Observaciones.IndexOf("Oficina") - Observaciones.IndexOf("Entidad") - 1)))
                strb.Append(ModHTML.Enclose(ModHTML.TAGS.DIV, Me.Observaciones.Substring(Observaciones.IndexOf("Oficina") - 1, Observaciones.IndexOf("Cuenta:") - Observaciones.IndexOf("Oficina") - 1)))
                strb.Append(ModHTML.Enclose(ModHTML.TAGS.DIV, Me.Observaciones.Substring(Observaciones.IndexOf("Cuenta:") - 1, Observaciones.IndexOf("Dígitos de") - Observaciones.IndexOf("Cuenta:") - 1)))
                strb.Append(ModHTML.Enclose(ModHTML.TAGS.DIV, Me.Observaciones.Substring(Observaciones.IndexOf("Dígitos de") - 1)))
            Catch ex As Exception
                ' If the labels cannot be found, the whole Observaciones text is shown under
                ' "Lectura Incompleta" instead of the split form.
                strb.Append(ModHTML.Enclose(ModHTML.TAGS.STRONG, "Lectura Incompleta:") & Observaciones)
            End Try
        ElseIf Me.TipoDeDocumento >= obmezaTipoDocumento.CodigoBarras1D AndAlso Me.TipoDeDocumento <= obmezaTipoDocumento.CodigoBarrasQR Then
            ' Barcode types are the values CodigoBarras1D to CodigoBarrasQR (the enum also gives
            ' them other names, so its name text is not used). Line breaks in Observaciones become
            ' <br/>.
            strb.Append(ModHTML.Enclose(ModHTML.TAGS.STRONG, "Código de Barras") & "<br />")
            strb.Append(ModHTML.Enclose(ModHTML.TAGS.STRONG, "Valor:") & Me.NumeroDocumento & "<br/>")
            strb.Append(ModHTML.Enclose(ModHTML.TAGS.STRONG, ModHTML.Enclose(ModHTML.TAGS.DIV, "Datos extendidos:")) & If(Me.Observaciones, String.Empty).Replace(Environment.NewLine, "<br/>") & "<br/>" & Environment.NewLine)
        Else
            ' For identity documents the two surnames are joined with a single space, so a missing
            ' second surname leaves a trailing space.
            strb.Append(ModHTML.Enclose(ModHTML.TAGS.STRONG, "Número de Documento") & ": " & Me.NumeroDocumento & "<br/>" & Environment.NewLine)
            strb.Append(ModHTML.Enclose(ModHTML.TAGS.STRONG, "Nombre") & ": " & Me.NombrePropio & "<br/>" & Environment.NewLine)
            strb.Append(ModHTML.Enclose(ModHTML.TAGS.STRONG, "Apellidos") & ": " & Me.NombreApellidoPrimero & " " & Me.NombreApellidoSegundo & "<br/>" & Environment.NewLine)
            strb.Append(ModHTML.Enclose(ModHTML.TAGS.STRONG, "Sexo") & ": " & strsex & "<br/>" & Environment.NewLine)
            strb.Append(ModHTML.Enclose(ModHTML.TAGS.STRONG, "Código de País") & ": " & Me.CodigoPais & "<br/>" & Environment.NewLine)
            strb.Append(ModHTML.Enclose(ModHTML.TAGS.STRONG, "Nación") & ": " & Me.Nacion & "<br/>" & Environment.NewLine)
            strb.Append(ModHTML.Enclose(ModHTML.TAGS.STRONG, "Lugar de Nacimiento") & ": " & Me.LugarNacimiento & "<br/>" & Environment.NewLine)
            strb.Append(ModHTML.Enclose(ModHTML.TAGS.STRONG, "Provincia/País de Nacimiento") & ": " & Me.ProvinciaNacimiento & "<br/>" & Environment.NewLine)
            strb.Append(ModHTML.Enclose(ModHTML.TAGS.STRONG, "Padres") & ": " & Me.NombrePadres & "<br/>" & Environment.NewLine)
            strb.Append(ModHTML.Enclose(ModHTML.TAGS.STRONG, "Fecha de Nacimiento") & ": " & Me.FechaNacimiento & "<br/>" & Environment.NewLine)
            strb.Append(ModHTML.Enclose(ModHTML.TAGS.STRONG, "Fecha de Expedición") & ": " & Me.FechaExpedicion & "<br/>" & Environment.NewLine)
            strb.Append(ModHTML.Enclose(ModHTML.TAGS.STRONG, "Fecha de Caducidad") & ": " & Me.FechaCaducidad & "<br/>" & Environment.NewLine)
            strb.Append(ModHTML.Enclose(ModHTML.TAGS.STRONG, "Domicilio") & ": " & Me.Domicilio & "<br/>" & Environment.NewLine)
            strb.Append(ModHTML.Enclose(ModHTML.TAGS.STRONG, "Localidad") & ": " & Me.Localidad & "<br/>" & Environment.NewLine)
        End If
        strb.Append("<br />")
    End Sub

    Private Sub HTMLExtractImages(ByVal PathAnverso As String, ByVal PathReverso As String, tempImageA As String, tempImageB As String, strb As StringBuilder)
        Dim hasImageA As Boolean
        Dim hasImageB As Boolean
        ' An image tag is written only for a non-empty path. The source is first re-encoded as
        ' JPEG in the temp folder, so the HTML refers to the temp copy and not to the original.
        If Not String.IsNullOrEmpty(PathAnverso) Then
            hasImageA = True
            CreateTempJpg(PathAnverso, tempImageA)
        End If
        If Not String.IsNullOrEmpty(PathReverso) Then
            hasImageB = True
            CreateTempJpg(PathReverso, tempImageB)
        End If

        ' Identity documents show both faces at width 300 inside one block, side by side. Cheques
        ' and the four barcode types show each image at width 600 in its own block.
        If Me.TipoDeDocumento <> obmezaTipoDocumento.Cheque And _
            Me.TipoDeDocumento <> obmezaTipoDocumento.CodigoBarras1D And _
            Me.TipoDeDocumento <> obmezaTipoDocumento.CodigoBarrasDataMatrix And _
            Me.TipoDeDocumento <> obmezaTipoDocumento.CodigoBarrasPDF417 And _
            Me.TipoDeDocumento <> obmezaTipoDocumento.CodigoBarrasQR Then
            Dim extra As String = "Width=300 Margin=5 style=""margin: 5px;"""
            strb.Append(ModHTML.TAG(ModHTML.TAGS.DIV, ModHTML.TagState.Open))
            If hasImageA Then
                strb.Append(ModHTML.ImageTAG(tempImageA, extra))

            End If
            If hasImageB Then
                strb.Append(ModHTML.ImageTAG(tempImageB, extra))
            End If
            strb.Append("<br />")
            strb.Append(ModHTML.TAG(ModHTML.TAGS.DIV, ModHTML.TagState.Closed))
        Else
            Dim extra As String = "Width=600 Margin=5 style=""margin: 5px;"""
            strb.Append(ModHTML.TAG(ModHTML.TAGS.DIV, ModHTML.TagState.Open))
            If hasImageA Then
                strb.Append(ModHTML.ImageTAG(tempImageA, extra))
            End If
            strb.Append(ModHTML.TAG(ModHTML.TAGS.DIV, ModHTML.TagState.Closed))
            strb.Append(ModHTML.TAG(ModHTML.TAGS.DIV, ModHTML.TagState.Open))
            If hasImageB Then
                strb.Append(ModHTML.ImageTAG(tempImageB, extra))
            End If
            strb.Append(ModHTML.TAG(ModHTML.TAGS.DIV, ModHTML.TagState.Closed))
            strb.Append("<br />")
        End If


    End Sub
    Public Function ToHTML() As String Implements IntnDocumentoIdentidad.ToHTML
        ' Uses the stored front and reverse paths and includes the data block.
        Return CStr(ToHTML(Me.RutaImagenAnverso, Me.RutaImagenReverso))
    End Function
    Private Sub CreateTempJpg(ByVal Path As String, ByVal TempPath As String)
        Using img As Bitmap = CType(Bitmap.FromFile(Path), Bitmap)
            img.Save(TempPath, System.Drawing.Imaging.ImageFormat.Jpeg)
        End Using
    End Sub
    ''' <summary>
    ''' Exportar a CSV
    ''' </summary>
    Public Sub ExportaraCSV(ByVal Path As String) Implements IntnDocumentoIdentidad.ExportaraCSV
        Dim Extractor As List(Of obmezaDocumentoIdentidad) = New List(Of obmezaDocumentoIdentidad)
        Extractor.Add(Me)
        ' The exporter takes a collection, so this document is wrapped in a one-item list and
        ' produces a single row.
        Dim Expo As New CSVExporter(Of obmezaDocumentoIdentidad)(Extractor)
        Expo.ExportToFile(Path)
    End Sub
    ''' <summary>
    ''' Clona el documento de identidad, devuelve un objeto de tipo Object que hay que castear o convertir a la clase obmezaDocumentoIdentidad
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        ' This is a shallow copy. The barcode list, the AcuseRecibo and the cheque result are
        ' shared with the original. The PropertyChanged subscribers are shared as well, so changes
        ' to the clone notify the same handlers.
        Return Me.MemberwiseClone()
    End Function

    ''' <summary>
    ''' Serializa la misma clase en formato XML, puede ser de gran utilidad en determinados casos e Interoperar entre servicios
    ''' </summary>
    Public Sub SerializaraXML(ByVal Path As String) Implements IntnDocumentoIdentidad.SerializaraXML
        Dim serialize As ISerializer = New Serializer
        ' Properties marked XmlIgnore, which are the barcode results and the cheque result, are
        ' not written. The AcuseRecibo result is written.
        serialize.XMLSerialize(Of obmezaDocumentoIdentidad)(Path, Me)
    End Sub
    ''' <summary>
    ''' Deserializar desde un XML a esta misma clase, por ejemplo desde un Suma.obmeza
    ''' </summary>
    Public Sub DeserializarDesdeXML(ByVal Path As String) Implements IntnDocumentoIdentidad.DeserializarDesdeXML
        Dim serialize As ISerializer = New Serializer
        ' The file is read into a new object and handed with this instance to
        ' Mapping.GenericMapping. This instance is not replaced, so references held by callers and
        ' bound views stay on it.
        Mapping.GenericMapping(serialize.XMLDeSerialize(Of obmezaDocumentoIdentidad)(Path), Me)
    End Sub
    ''' <param name="sNuevaRutaArchivo">Ruta completa en la que se desea guardar la imagen </param>
    ''' <param name="eFormatoArchivo">Formato de archivo. Actualmente solo se soporta el formato TIFF</param>
    ''' <param name="eCompresion">Valor que indica el tratamiento del documento a TIF. Actualmente no se implementa, la imagen es traspasada a TIF sin más </param>                
    Public Overloads Function GuardarImagenesComo(ByVal sNuevaRutaArchivo As String, _
                                                  ByVal eFormatoArchivo As EnumFormatosImagen, _
                                                  Optional ByVal eCompresion As EnumCompresion = EnumCompresion.Ninguna) As Resultado Implements IntnDocumentoIdentidad.GuardarImagenesComo
        ' Passing an empty alias makes the extension come from the format.
        Return GuardarImagenesComo(sNuevaRutaArchivo, eFormatoArchivo, eCompresion, String.Empty)
    End Function
    ''' <summary>
    ''' Sobrecarga del método GuardarImagenesComo con un parámetro adicional para definir un texto adicional que se añade como extensión al nombre del archivo
    ''' en este caso esta extensión del archivo realmente se usaba como metadato en el resto de componentes en el ImageBinding. Es una información que viene en 
    ''' el propio iMagnum pero realmente no tiene ninguna utilidad real, esta variable se utilizaba en el imageBinding para desdoblamiento. No hay que confundir con .anv, .rev que forman parte del nombre del archivo
    ''' </summary>
    Public Overloads Function GuardarImagenesComo(ByVal sNuevaRutaArchivo As String, _
                                ByVal eFormatoArchivo As EnumFormatosImagen, _
                                ByVal eCompresion As EnumCompresion, ByVal aliasExtension As String) As Resultado
        Dim retorno As New Resultado
        retorno.Codigo = EResultado.Correcto
        Try
            ' Face 1 gets no ".anv" suffix when the document is an AcuseRecibo, so a delivery
            ' receipt is saved under the bare base name plus extension.
            retorno = ExportarImagenSeparada(1, sNuevaRutaArchivo, eFormatoArchivo, eCompresion, Me.TipoDeDocumento <> obmezaTipoDocumento.AcuseRecibo, aliasExtension)
            ' Any code above Correcto counts as a failure. The reverse, photo and signature are
            ' not touched once the front has failed.
            If retorno.Codigo > EResultado.Correcto Then
                Return retorno
            End If
            'Si no es un PDF
            If (eFormatoArchivo <> EnumFormatosImagen.PDFUnico AndAlso eFormatoArchivo <> EnumFormatosImagen.PDFPaginaUnica) Then
                ' For PDFUnico and PDFPaginaUnica the front export already produces the whole
                ' document, so the reverse is not exported again. The reverse always gets its
                ' ".rev" suffix.
                retorno = ExportarImagenSeparada(2, sNuevaRutaArchivo, eFormatoArchivo, eCompresion, True, aliasExtension)
            End If
            ' The photo and signature are not re-encoded. They are copied as they are to the base
            ' path plus ".Foto.jpg" or ".Firma.jpg", whatever the chosen format. Example:
            ' "C:\o\doc" gives "C:\o\doc.Foto.jpg". The source is then deleted and the property
            ' updated.
            If Not String.IsNullOrEmpty(RutaImagenFoto) Then
                ' The copy overwrites without the shell's dialogs (Mono's runtime fails the dialog
                ' form of CopyFile for files). With OnlyErrorDialogs and DoNothing the delete shows
                ' no dialog on success. Errors fall into the catch below and are logged.
                My.Computer.FileSystem.CopyFile(RutaImagenFoto, sNuevaRutaArchivo & ".Foto.jpg", True)
                My.Computer.FileSystem.DeleteFile(RutaImagenFoto, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
                RutaImagenFoto = sNuevaRutaArchivo & ".Foto.jpg"

            End If
            If Not String.IsNullOrEmpty(RutaImagenFirma) Then
                My.Computer.FileSystem.CopyFile(RutaImagenFirma, sNuevaRutaArchivo & ".Firma.jpg", True)
                My.Computer.FileSystem.DeleteFile(RutaImagenFirma, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
                RutaImagenFirma = sNuevaRutaArchivo & ".Firma.jpg"

            End If
        Catch ex As Exception
            retorno.Codigo = EResultado.General
            retorno.Texto = ex.Message
            SimpleLog.Log(ex.Message, False)
            SimpleLog.Log(ex.ToString, False)
        End Try
        ' The result returned is that of the last face export. It is replaced by a general error
        ' only when the photo or signature move throws.
        Return retorno
    End Function

    Public Function GuardarImagenesComoSeparadas(ByVal eFormatoArchivo As EnumFormatosImagen, _
                                     Optional ByVal eCompresion As EnumCompresion = EnumCompresion.Ninguna, _
                                     Optional ByVal sNuevaRutaAnverso As String = "", _
                                     Optional ByVal sNuevaRutaReverso As String = "", _
                                     Optional ByVal sNuevaRutaFoto As String = "", _
                                     Optional ByVal sNuevaRutaFirma As String = "") As Resultado Implements IntnDocumentoIdentidad.GuardarImagenesComoSeparadas

        Dim retorno As New Resultado
        retorno.Codigo = EResultado.Correcto

        Try

            ' Each image is exported only when both its current path and its target path are
            ' non-empty. Omitted targets are skipped without error. No ".anv"/".rev" suffix is
            ' added here, so the target paths are used as given plus the format extension.
            ' Example: "C:\o\foto" with JPEG gives "C:\o\foto.JPEG".
            If Not String.IsNullOrEmpty(RutaImagenAnverso) AndAlso Not String.IsNullOrEmpty(sNuevaRutaAnverso) Then
                retorno = ExportarImagenSeparada(1, sNuevaRutaAnverso, eFormatoArchivo, eCompresion, False)
            End If
            ' The first failing image stops the sequence. Images already exported keep their new
            ' paths and their originals are already deleted.
            If retorno.Codigo > EResultado.Correcto Then
                Return retorno
            End If
            If Not String.IsNullOrEmpty(RutaImagenReverso) AndAlso Not String.IsNullOrEmpty(sNuevaRutaReverso) Then
                retorno = ExportarImagenSeparada(2, sNuevaRutaReverso, eFormatoArchivo, eCompresion, False)
            End If
            If retorno.Codigo > EResultado.Correcto Then
                Return retorno
            End If
            If Not String.IsNullOrEmpty(RutaImagenFoto) AndAlso Not String.IsNullOrEmpty(sNuevaRutaFoto) Then
                retorno = ExportarImagenSeparada(3, sNuevaRutaFoto, eFormatoArchivo, eCompresion, False)
            End If
            If retorno.Codigo > EResultado.Correcto Then
                Return retorno
            End If
            If Not String.IsNullOrEmpty(RutaImagenFirma) AndAlso Not String.IsNullOrEmpty(sNuevaRutaFirma) Then
                retorno = ExportarImagenSeparada(4, sNuevaRutaFirma, eFormatoArchivo, eCompresion, False)
            End If
            If retorno.Codigo > EResultado.Correcto Then
                Return retorno
            End If

        Catch ex As Exception
            ' Paths are left as they are, so faces that saved before the exception still point at
            ' their new files.
            retorno.Codigo = EResultado.General
            retorno.Texto = ex.Message

            'No limpiar las rutas de imagenes, para seguir almacenando las imagenes de las caras que se guardaron OK
        End Try
        Return retorno

    End Function

    ''' <param name="sNuevaRutaArchivo">Ruta completa en la que se desea guardar la imagen </param>
    ''' <param name="eFormatoArchivo">Formato de archivo. Actualmente solo se soporta el formato TIFF</param>
    ''' <param name="pCompresion">Valor que nidica el tratamiento del documento a TIF. Actualmente no se implementa, la imagen es traspasada a TIF sin más </param>                
    Private Function ExportarImagenSeparada(ICara As Integer, _
                ByVal sNuevaRutaArchivo As String, _
                ByVal eFormatoArchivo As EnumFormatosImagen, _
                Optional ByVal pCompresion As EnumCompresion = EnumCompresion.Ninguna, _
                Optional ByVal BAnndadirTipoCara As Boolean = True, Optional ByVal aliasExtension As String = "") As Resultado

        Dim retorno As New Resultado
        Dim Id As Integer
        Dim NuevaRutaArchivo As String
        Dim sRutaOri As String = ""
        Dim sNuevaExtension As String
        NuevaRutaArchivo = sNuevaRutaArchivo
        retorno.Codigo = EResultado.Correcto
        Try

            sNuevaExtension = ""
            'Comprobar la Extension
            If Not String.IsNullOrEmpty(aliasExtension) Then
                sNuevaExtension = aliasExtension
            Else
                If eFormatoArchivo = EnumFormatosImagen.TIFF Then
                    sNuevaExtension = "TIF"
                    'Si es un PDF 
                ElseIf (eFormatoArchivo = EnumFormatosImagen.PDFUnico OrElse eFormatoArchivo = EnumFormatosImagen.PDFPaginaUnica) Then
                    sNuevaExtension = "PDF"
                Else
                    sNuevaExtension = eFormatoArchivo.ToString.Trim
                End If
            End If

            ' The face suffix goes between the base path and the extension, and only when asked
            ' for and the format is not one of the single-document PDFs. Face 1 gets ".anv"; every
            ' other face gets ".rev". Example: "C:\o\doc", TIFF, face 2, suffix on gives
            ' "C:\o\doc.rev.TIF".
            If BAnndadirTipoCara AndAlso (eFormatoArchivo <> EnumFormatosImagen.PDFUnico AndAlso eFormatoArchivo <> EnumFormatosImagen.PDFPaginaUnica) Then
                Dim sCara As String = String.Empty
                If ICara = 1 Then
                    sCara = ".anv"
                Else
                    sCara = ".rev"
                End If
                NuevaRutaArchivo &= sCara
            End If
            NuevaRutaArchivo &= "." & sNuevaExtension

            ' ICara selects the source: 1 is the front, 2 the reverse, 3 the photo and 4 the
            ' signature. Any other value leaves the source empty and ends in the early return
            ' below.
            If ICara = 1 Then
                sRutaOri = Me.RutaImagenAnverso
            ElseIf ICara = 2 Then
                sRutaOri = Me.RutaImagenReverso
            ElseIf ICara = 3 Then
                sRutaOri = Me.RutaImagenFoto
            ElseIf ICara = 4 Then
                sRutaOri = Me.RutaImagenFirma
            End If
            If Not String.IsNullOrEmpty(sRutaOri) Then
                Id = ModComponenteGdPicture.oGdPictureImaging.CreateGdPictureImageFromFile(sRutaOri)
                ' If the source cannot be loaded, the handle is released and the GdPicture status
                ' text is returned. This happens before any file is written or deleted.
                If Not (ModComponenteGdPicture.oGdPictureImaging.GetStat = GdPictureStatus.OK) Then
                    retorno.Codigo = EResultado.ErrorImagen
                    retorno.Texto = ModComponenteGdPicture.oGdPictureImaging.GetStat.ToString
                    ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(Id)
                    Return retorno
                End If
            Else
                ' An empty source path returns Correcto without writing anything. No GdPicture
                ' image is created and no original is deleted, so callers can pass faces that do
                ' not exist.
                Return retorno
            End If
            Select Case eFormatoArchivo
                Case EnumFormatosImagen.JPEG
                    ' JPEG quality by compression level: Ninguna uses the library default, Baja
                    ' 80, Media 50, Alta 30. A lower number gives a smaller file.
                    Select Case pCompresion
                        Case EnumCompresion.Ninguna
                            ModComponenteGdPicture.oGdPictureImaging.SaveAsJPEG(Id, NuevaRutaArchivo)
                        Case EnumCompresion.Baja
                            ModComponenteGdPicture.oGdPictureImaging.SaveAsJPEG(Id, NuevaRutaArchivo, 80)
                        Case EnumCompresion.Media
                            ModComponenteGdPicture.oGdPictureImaging.SaveAsJPEG(Id, NuevaRutaArchivo, 50)
                        Case EnumCompresion.Alta
                            ModComponenteGdPicture.oGdPictureImaging.SaveAsJPEG(Id, NuevaRutaArchivo, 30)
                    End Select
                Case EnumFormatosImagen.BMP
                    ModComponenteGdPicture.oGdPictureImaging.SaveAsBMP(Id, NuevaRutaArchivo)
                Case EnumFormatosImagen.GIF
                    ModComponenteGdPicture.oGdPictureImaging.SaveAsGIF(Id, NuevaRutaArchivo)
                Case EnumFormatosImagen.J2K
                    ModComponenteGdPicture.oGdPictureImaging.SaveAsJ2K(Id, NuevaRutaArchivo)
                Case EnumFormatosImagen.JBIG2
                    ModComponenteGdPicture.oGdPictureImaging.SaveAsJBIG2(Id, NuevaRutaArchivo)
                Case EnumFormatosImagen.JP2
                    ModComponenteGdPicture.oGdPictureImaging.SaveAsJP2(Id, NuevaRutaArchivo)
                Case EnumFormatosImagen.PDF
                    If Me.TipoDeDocumento = obmezaTipoDocumento.CodigoBarras1D Then
                        ' Existe codigo de barras solo en reverso en los PDF //CON un anverso en blanco
                        If Not ICara = 1 Then
                            ' For a 1D barcode document saved as plain PDF, the reverse is merged
                            ' into the front PDF written just before. With base path "C:\o\doc",
                            ' the front "C:\o\doc.anv.PDF" gets a second page of the same size
                            ' holding this image. It is saved as "C:\o\doc.PDF", the separate face
                            ' files are deleted, and both face paths then point at the merged PDF.
                            ' This depends on face 1 having been saved earlier with its ".anv"
                            ' suffix; if that file is not found, the reverse is saved as a PDF of
                            ' its own.
                            Dim RutaCaraA As String = NuevaRutaArchivo.Replace(".rev.", ".anv.")
                            ' Leer el documento, añadir pagina vacia y añadir codigo de barras en reverso 
                            If System.IO.File.Exists(RutaCaraA) Then
                                Dim oGdPicturePDF As New GdPicturePDF
                                oGdPicturePDF.LoadFromFile(RutaCaraA, True)
                                ' The new page takes the size of the page currently selected in
                                ' the loaded front PDF, so both pages have the same dimensions; it
                                ' is inserted at position 2, right after the front.
                                oGdPicturePDF.InsertPage(oGdPicturePDF.GetPageWidth, oGdPicturePDF.GetPageHeight, 2)
                                oGdPicturePDF.SelectPage(2)
                                oGdPicturePDF.AddImageFromGdPictureImage(Id, False, True)
                                Dim RutaUnida As String = NuevaRutaArchivo.Replace(".rev.", ".")
                                oGdPicturePDF.SaveToFile(RutaUnida)
                                oGdPicturePDF.CloseDocument()
                                oGdPicturePDF.Dispose()
                                System.IO.File.Delete(RutaCaraA)
                                System.IO.File.Delete(NuevaRutaArchivo)
                                NuevaRutaArchivo = RutaUnida
                                Me.RutaImagenAnverso = RutaUnida

                            Else
                                'Grabar el Anverso del Documento, que es la unica cara que hay, ya que es un PDF de un solo ficheo Codigo de Barra
                                ModComponenteGdPicture.oGdPictureImaging.SaveAsPDF(Id, NuevaRutaArchivo, False, "Código de barras", "", "", Me.TipoDeDocumento.ToString, "Lorvivex.DigiIdentidad")
                            End If
                        Else
                            'Grabar el Anverso del Documento, que es la unica cara que hay, ya que es un PDF de un solo ficheo Codigo de Barra
                            ModComponenteGdPicture.oGdPictureImaging.SaveAsPDF(Id, NuevaRutaArchivo, False, "Código de barras", "", "", Me.TipoDeDocumento.ToString, "Lorvivex.DigiIdentidad")
                        End If

                    Else
                        ModComponenteGdPicture.oGdPictureImaging.SaveAsPDF(Id, NuevaRutaArchivo, False, "Documento Identidad", "", "", Me.TipoDeDocumento.ToString, "Lorvivex.DigiIdentidad")
                    End If

                ' The third argument set to True asks GdPicture for a PDF/A file instead of a
                ' plain PDF.
                Case EnumFormatosImagen.PDFA
                    ' Indicar si es PDF/A
                    ModComponenteGdPicture.oGdPictureImaging.SaveAsPDF(Id, NuevaRutaArchivo, True, "Documento Identidad", "", "", Me.TipoDeDocumento.ToString, "Lorvivex.DigiIdentidad")
                Case EnumFormatosImagen.PNG
                    ModComponenteGdPicture.oGdPictureImaging.SaveAsPNG(Id, NuevaRutaArchivo)
                Case EnumFormatosImagen.TIFF
                    ' TIFF with Ninguna is stored uncompressed. The other levels use JPEG
                    ' compression inside the TIFF at quality 70, 50 and 30.
                    Select Case pCompresion
                        Case EnumCompresion.Ninguna
                            ModComponenteGdPicture.oGdPictureImaging.SaveAsTIFF(Id, NuevaRutaArchivo, TiffCompression.TiffCompressionNONE)
                        Case EnumCompresion.Baja
                            ModComponenteGdPicture.oGdPictureImaging.SaveAsTIFF(Id, NuevaRutaArchivo, TiffCompression.TiffCompressionJPEG, 70)
                        Case EnumCompresion.Media
                            ModComponenteGdPicture.oGdPictureImaging.SaveAsTIFF(Id, NuevaRutaArchivo, TiffCompression.TiffCompressionJPEG, 50)
                        Case EnumCompresion.Alta
                            ModComponenteGdPicture.oGdPictureImaging.SaveAsTIFF(Id, NuevaRutaArchivo, TiffCompression.TiffCompressionJPEG, 30)
                    End Select
                Case EnumFormatosImagen.PDFUnico
                    ' Lanza al Exportar el Documento Actual, siempre que sea la cara A
                    If ICara <> 1 Then
                        ModComponenteGdPicture.oGdPictureImaging.SaveAsPDF(Id, NuevaRutaArchivo, True, "Documento Identidad", "", "", Me.TipoDeDocumento.ToString, "Lorvivex.DigiIdentidad")
                    Else
                        Dim oExp As New DocumentoIdentidadPDFHelper
                        oExp.ExportarPDFActualDocument(Me, NuevaRutaArchivo, Id)
                    End If
                Case EnumFormatosImagen.PDFPaginaUnica
                    ' PDFPaginaUnica follows the same split as PDFUnico: face 1 goes through the
                    ' helper and other faces become a standalone PDF/A.
                    If ICara <> 1 Then
                        ModComponenteGdPicture.oGdPictureImaging.SaveAsPDF(Id, NuevaRutaArchivo, True, "Documento Identidad", "", "", Me.TipoDeDocumento.ToString, "Lorvivex.DigiIdentidad")
                    Else
                        Dim oExp As New DocumentoIdentidadPDFHelper
                        oExp.ExportarPDFUnaPagina(Me, NuevaRutaArchivo, Id)
                    End If
                ' Formats without their own case are saved as TIFF with automatic compression,
                ' while the extension still comes from the enum name.
                Case Else
                    ' Por defecto TIFF 
                    ModComponenteGdPicture.oGdPictureImaging.SaveAsTIFF(Id, NuevaRutaArchivo, TiffCompression.TiffCompressionAUTO)
            End Select
            ' GetStat reports the last operation of the shared imaging object. For a failed save,
            ' the message includes the target path and that status.
            If Not (ModComponenteGdPicture.oGdPictureImaging.GetStat() = GdPictureStatus.OK) Then
                retorno.Codigo = EResultado.ErrorImagen
                retorno.Texto = "Error guardando la imagen " & NuevaRutaArchivo & ": " & ModComponenteGdPicture.oGdPictureImaging.GetStat.ToString
                ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(Id)
                Return retorno
            Else
                SimpleLog.Log(String.Format("Imagen guardada como {0}", NuevaRutaArchivo), False)
            End If
        Catch ex As Exception
            retorno.Codigo = EResultado.General
            retorno.Texto = ex.Message
            SimpleLog.Log(ex.Message, False)
            SimpleLog.Log(ex.ToString, False)
        End Try

        ' Early returns above release the image themselves; this release covers the save path and
        ' the exception path. After an exception the error is returned and the original is kept.
        ModComponenteGdPicture.oGdPictureImaging.ReleaseGdPictureImage(Id)
        If retorno.Codigo > EResultado.Correcto Then
            Return retorno
        End If
        Try
            ' The source is deleted only after the save step, and the face's path property then
            ' points at the new file. Setting it raises PropertyChanged, so bound views show the
            ' saved file.
            If ICara = 1 Then
                ' Habría que borrar la original
                SimpleLog.Log(String.Format("Borrando archivo original {0}", Me.RutaImagenAnverso), False)
                Kill(Me.RutaImagenAnverso)
                SimpleLog.Log(String.Format("Archivo borrado {0}", Me.RutaImagenAnverso), False)
                Me.RutaImagenAnverso = NuevaRutaArchivo

                ' In the single-document PDF formats the front export also covers the reverse, so
                ' the reverse source is deleted here. PDFPaginaUnica clears the reverse path;
                ' PDFUnico points it at the same PDF as the front.
                If (eFormatoArchivo = EnumFormatosImagen.PDFUnico OrElse eFormatoArchivo = EnumFormatosImagen.PDFPaginaUnica) AndAlso Not String.IsNullOrEmpty(Me.RutaImagenReverso) Then
                    Kill(Me.RutaImagenReverso)

                    If eFormatoArchivo = EnumFormatosImagen.PDFPaginaUnica Then
                        Me.RutaImagenReverso = String.Empty
                    Else
                        Me.RutaImagenReverso = NuevaRutaArchivo
                    End If
                End If


            ElseIf ICara = 2 Then
                Kill(Me.RutaImagenReverso)
                Me.RutaImagenReverso = NuevaRutaArchivo
            ElseIf ICara = 3 Then
                Kill(Me.RutaImagenFoto)
                Me.RutaImagenFoto = NuevaRutaArchivo
            ElseIf ICara = 4 Then
                Kill(Me.RutaImagenFirma)
                Me.RutaImagenFirma = NuevaRutaArchivo
            End If

        Catch ex As Exception
            ' If a delete fails, the error is returned and that face's path keeps its old value,
            ' because the assignment comes after Kill.
            retorno.Codigo = EResultado.General
            retorno.Texto = ex.Message
            SimpleLog.Log(ex.Message, False)
            SimpleLog.Log(ex.ToString, False)
            'En caso de corrupción, no borra y devuelve error
            Return retorno

        End Try
        Return retorno

    End Function
    ''' <summary>
    ''' Compara los datos definitivos de 2 documentos de identidad, es muy util cuando se decide que 3 objetos de datos rescatados de 
    ''' la base de datos son verdaderamente iguales, sin necesidad de acudir al OCR otra vez. Consulta el html en la implementación interna con vbDiff 
    ''' para buscar las diferencias
    ''' </summary>
    ''' <param name="other">Documento de identidad contra el que la instacia actual debe compararse</param>
    ''' <returns>Verdadero si los datos son iguales, falso si hay diferencias</returns>
    Public Function DatosDefinitivosIguales(ByVal other As obmezaDocumentoIdentidad) As Boolean
        Dim FromDoc As obmezaDocumentoIdentidad = Me
        Dim ToDoc As obmezaDocumentoIdentidad = other
        Dim FromFields As PropertyInfo() = FromDoc.GetType().GetProperties
        Dim ToFields As PropertyInfo() = ToDoc.GetType().GetProperties

        If FromFields Is Nothing Then Throw New Exception("Generic Mapping: FromFields is null")
        If ToFields Is Nothing Then Throw New Exception("Generic Mapping: toFields is null")
        Dim Pfrom, Pto As PropertyInfo


        Dim Ifrom, Ito As String
        Ifrom = ""
        Dim AreEqual As Boolean = True
        'Ahí va todo el obmezaDocumento
        For Each Pfrom In FromFields
            ' Excluded names are skipped on both sides before matching, so only compared fields
            ' can make the result false.
            If PropiedadExcluidaComparacionDatos(Pfrom.Name.ToUpperInvariant) Then Continue For
            'El destino
            For Each Pto In ToFields
                If PropiedadExcluidaComparacionDatos(Pto.Name.ToUpperInvariant) Then Continue For
                ' Both objects are of this class, so every property finds its match by name,
                ' compared case-insensitively. The loop does not stop at the first difference.
                If Pfrom.Name.ToUpperInvariant = Pto.Name.ToUpperInvariant Then
                    'Ahí va el campo de destino
                    Ito = CStr(Pto.GetValue(ToDoc, Nothing))
                    Ifrom = CStr(Pfrom.GetValue(FromDoc, Nothing))
                    ' Values are compared as strings after CStr. In Visual Basic a string
                    ' comparison treats Nothing and "" as equal, so an unread field matches an
                    ' empty one.
                    If Ito <> Ifrom Then
                        AreEqual = False
                    End If

                End If
            Next
        Next
        ' True means every compared field matched. One differing field is enough to return False.
        Return AreEqual

    End Function

    Private Function PropiedadExcluidaComparacionDatos(nombrepropiedad As String) As Boolean
        Dim excluir As Boolean = False

        ' Names are matched in upper case. Besides the exact names, any property whose name
        ' contains BIS, CONFIANZA, OCR, CARAA or RUTA is excluded. This covers the *Bis fallbacks,
        ' every confidence value, OcrB and MRZLeidoOCR, FechaNacimientoCaraA and RotacionCaraA,
        ' and the four image paths. A new property whose name holds one of these fragments is left
        ' out of the comparison without further notice.
        If nombrepropiedad = "OBSERVACIONES" _
            OrElse nombrepropiedad = "RESULTADOCODIGOBARRAS" _
            OrElse nombrepropiedad = "RESULTADOCODIGOBARRASCOM" _
            OrElse nombrepropiedad = "RESULTADOCHEQUE" _
            OrElse nombrepropiedad = "RESULTADOACUSERECIBO" _
            OrElse nombrepropiedad = "CARASALTERNADAS" _
            OrElse nombrepropiedad = "ROTACIONCARAB" _
            OrElse nombrepropiedad = "NUMORDEN" _
            OrElse nombrepropiedad.Contains("BIS") _
            OrElse nombrepropiedad.Contains("CONFIANZA") _
            OrElse nombrepropiedad.Contains("OCR") _
            OrElse nombrepropiedad.Contains("CARAA") _
            OrElse nombrepropiedad.Contains("RUTA") Then
            excluir = True
        End If


        Return excluir
    End Function
    ''' <summary>
    ''' Obtiene el texto Base64 de la cara A de la entidad lorvivex DocumentoIdentidad actual
    ''' </summary>
    ''' <returns>texto Base64 que representa la cara A del documento</returns>

    Public Function GetCaraAbase64Image() As String Implements IntnDocumentoIdentidad.GetCaraAbase64Image
        ' The stored front path is passed as it is; after a save this is the new file written by
        ' the image export.
        Return ImageToBase64.ConvertImage(Me.RutaImagenAnverso)
    End Function
    ''' <summary>
    ''' Obtiene el texto Base64 de la cara B de la entidad lorvivex DocumentoIdentidad actual
    ''' </summary>
    ''' <returns>texto Base64 que representa la cara B del documento</returns>

    Public Function GetCaraBbase64Image() As String Implements IntnDocumentoIdentidad.GetCaraBbase64Image
        Return ImageToBase64.ConvertImage(Me.RutaImagenReverso)
    End Function

    Public Function GetDocumentInfoInDictionaryObject() As System.Collections.Generic.Dictionary(Of String, String) Implements IntnDocumentoIdentidad.GetDocumentInfoInDictionaryObject
        ' The keys are fixed names that callers look up. Values are passed unchanged, including
        ' Nothing for fields that were not read.
        Return New Dictionary(Of String, String) From
                        {
                        {"NumeroDoc", Me.NumeroDocumento},
                        {"Nombre", Me.NombrePropio},
                        {"Apellido1", Me.NombreApellidoPrimero},
                        {"Apellido2", Me.NombreApellidoSegundo},
                        {"FechaNac", Me.FechaNacimiento},
                        {"FechaExp", Me.FechaExpedicion},
                        {"FechaCad", Me.FechaCaducidad}
                }

    End Function

End Class
