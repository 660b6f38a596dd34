Namespace Configuracion


    ''' <summary>
    ''' Interfaz que contiene todas las operaciones que se pueden realizar con las propiedades de configuracion.
    ''' </summary>
    <Runtime.InteropServices.Guid("63523F13-A2CB-45D2-BFBE-1F67C95C2D6C")> _
    Public Interface IConfiguracionCOM

#Region " Propiedades de configuración generales"

        ''' <summary>
        ''' Ruta del archivo de configuración 
        ''' </summary>
        Property PathDelFicheroDeConfiguracion() As String

        ''' <summary>
        ''' Una vez cambiadas las propiedades de configuración, esta acción permite guardar los cambios en disco.
        ''' </summary>
        Sub GuardarCambiosDeConfiguracion()

#End Region  ' propiedades de configuración generales

#Region " Rutas de archivos y carpetas "

        ''' <summary>
        ''' Ruta del fichero que contiene el diccionario de Apellidos
        ''' </summary>
        ''' <returns>String</returns>
        Function RutaDelDiccionarioDeApellidos() As String

        ''' <summary>
        ''' Ruta del fichero que contiene el diccionario de provincias
        ''' </summary>
        ''' <returns>String</returns>
        Function RutaDelDiccionarioDeProvincias() As String

        ''' <summary>
        ''' Ruta del fichero que contiene el diccionario de Capitales (Madrid, Paris, Buenos aires...)
        ''' No confundir con las capitales de provincia (Ciudad Real) 
        ''' Véase RutaDelDiccionarioDeCapitalesProvincias()
        ''' </summary>
        ''' <returns>String</returns>
        Function RutaDelDiccionarioDeCapitales() As String

        ''' <summary>
        ''' Ruta del fichero que contiene el diccionario de las capitales de provincias Españolas (Ciudad Real, Soria...)
        ''' No confundir con las capitales (Madrid, Paris, Buenos Aires...)
        ''' Véase RutaDelDiccionarioDeCapitales().
        ''' </summary>
        ''' <returns>String</returns>
        Function RutaDelDiccionarioDeCapitalesProvincias() As String

        ''' <summary>
        ''' Ruta del fichero que contiene el diccionario de nombres propios
        ''' </summary>
        ''' <returns>String</returns>
        Function RutaDelDiccionarioDeNombresPropios() As String


        ''' <summary>
        ''' Ruta del fichero que contiene el diccionario de localidades
        ''' </summary>
        ''' <returns>String</returns>
        Function RutaDelDiccionarioDeLocalidades() As String

        ''' <summary>
        ''' Ruta del fichero que contiene el diccionario de nacionalidades
        ''' </summary>
        ''' <returns>String</returns>
        Function RutaDelDiccionarioDeNacionalidades() As String

        ''' <summary>
        ''' Ruta del fichero que contiene el diccionario de Paises
        ''' Este diccionario no contiene los textos de los paises pero los trigramas para poder insertar un punto en las comparaciones fuzzy.
        ''' Para obtener los textos con los nombre de los países hay que utilizar RutaDelDiccionarioDePaisesInformacion.
        ''' </summary>
        ''' <returns>String</returns>
        Function RutaDelDiccionarioDePaises() As String

        ''' <summary>
        ''' Ruta del fichero con toda la información de los países
        ''' </summary>
        ''' <returns>String</returns>
        Function RutaDelDiccionarioDePaisesInformacion() As String

        ''' <summary>
        ''' Ruta del fichero que contiene el diccionario de Trigramas (los fuzzy)
        ''' </summary>
        ''' <returns>String</returns>
        Function RutaDelDiccionarioDeTrigramas() As String

        ''' <summary>
        ''' Ruta del fichero que contiene el diccionario de grandes ciudades de provincia
        ''' </summary>
        ''' <returns>String</returns>
        Function RutaDelDiccionarioDeGrandesCiudades() As String

        ''' <summary>
        ''' Ruta del fichero que contiene el diccionario de vías
        ''' </summary>
        ''' <returns>String</returns>
        Function RutaDelDiccionarioDeVias() As String

        ''' <summary>
        ''' Ruta de la carpeta temporal
        ''' </summary>
        ''' <returns>String</returns>
        Function RutaCarpetaTemporal() As String


        ''' <summary>
        ''' Retorna el archivo de espera a imagen de reverso con el Escaner Cama Plana Manual
        ''' </summary>
        Function RutaArchivoEsperaReversoEscanerCamaPlanaManual() As String
        ''' <summary>
        ''' Pairs with RutaArchivoEsperaReversoEscanerCamaPlanaManual above. The interface carries a
        ''' fixed COM Guid, so COM clients bind to members by position. Inserting, removing or
        ''' reordering members breaks clients built against this layout unless the Guid changes too.
        ''' </summary>
        Sub SetRutaArchivoEsperaReversoEscanerCamaPlanaManual(ByVal Ruta As String)

#End Region  ' Rutas de archivos y carpetas 

#Region "Configuración del escáner"

        ''' <summary>
        ''' The scanner name is read and written as a plain String. The interface defines no list of
        ''' valid names and no behaviour for an empty one.
        ''' </summary>
        Function GetEscanerNombre() As String
        ''' <summary>
        ''' Going by the summary of GuardarCambiosDeConfiguracion, this and the other setters change
        ''' the configuration in memory only. The change reaches disk when that method is called.
        ''' </summary>
        Sub SetEscanerNombre(Nombre As String)

#End Region

#Region " configuracion del OCR"

        ''' <summary>
        ''' The lamp setting is an Integer with no range declared here. Which values are accepted is
        ''' left to the implementation.
        ''' </summary>
        Function GetEscanerLampara() As Integer
        Sub SetEscanerLampara(ByVal IntValor As Integer)
        ''' <summary>
        ''' The language can only be changed through these two methods, one per language. There is
        ''' no setter that takes an arbitrary value.
        ''' </summary>
        Sub SetLocalizacionEnIngles()
        Sub SetLocalizacionEnCastellano()
        ''' <summary>
        ''' Returns the current language as a String. Callers comparing it must match the exact text
        ''' the implementation stores for each of the two setters.
        ''' </summary>
        Function GetLocalizacion() As String

#End Region ' configuracion del OCR

#Region " Configuracion de la ventana de espera a la imagen del reverso del DNI con escaner manual"

        ''' <summary>
        ''' Message text for the window that waits for the back side of the document on a manual
        ''' flatbed scanner. The button text and image path below configure the same window, each as
        ''' a Get/Set pair of Strings.
        ''' </summary>
        Function GetTextoMensajeFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual() As String
        Sub SetTextoMensajeFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual(mensaje As String)

        Function GetTextoBotonFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual() As String
        Sub SetTextoBotonFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual(texto As String)

        ''' <summary>
        ''' A file path, like RutaArchivoEsperaReversoEscanerCamaPlanaManual. The interface does not
        ''' require the file to exist when the path is set.
        ''' </summary>
        Function GetRutaImagenFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual() As String
        Sub SetRutaImagenFormularioConImagenEsperaReversoEscanerOrigenCamaPlanaManual(ruta As String)

#End Region ' Configuracion de la ventana de espera a la imagen del reverso del DNI con escaner manual


#Region " propiedades de la configuracion contenidas en el XML"

        ''' <summary>
        ''' Retorna el valor de la clave solicitada.
        ''' </summary>
        ''' <param name="seccion">Nombre de la sección</param>
        ''' <param name="clave">Nombre de la clave</param>
        ''' <returns>El valor de la clave</returns>
        Function LeerClavePersonalizada(seccion As String, clave As String) As String

        ''' <summary>
        ''' Cambia el valor de una clave de la configuracion personalizada por el valor pasado como parámetro 
        ''' </summary>
        ''' <param name="seccion">Nombre de la sección</param>
        ''' <param name="clave">Nombre de la clave</param>
        ''' <param name="NuevoValor">Nuevo valor de la clave</param>
        Sub CambiarClavePersonalizada(seccion As String, clave As String, NuevoValor As String)

        ''' <summary>
        ''' Retorna true si existe la sección pasada como parámetro.
        ''' </summary>
        ''' <returns>True si existe la seccion, false en cualquier otro caso.</returns>
        Function ExisteSeccionPersonalizada(seccion As String) As Boolean

        ''' <summary>
        ''' Retorna true si existe la clave pasada como parámetro dentro de la sección.
        ''' </summary>
        ''' <param name="seccion">Nombre de la sección</param>
        ''' <param name="clave">Nombre de la clave</param>
        ''' <returns>True: si existe la clave dentro de la sección.
        ''' False en cualquier otro caso.
        ''' </returns>
        Function ExisteClavePersonalizada(seccion As String, clave As String) As Boolean

#End Region ' propiedades de la configuracion contenidas en el XML

    End Interface

End Namespace
