#pragma warning disable 1591

namespace Lorvivex.DigiIdentidad.Localization.DigiIdentidad {
    
    
    /// <summary>
    ///   Clase de recurso fuertemente tipado, para buscar cadenas traducidas, etc.
    /// </summary>
    // StronglyTypedResourceBuilder generó automáticamente esta clase
    // a través de una herramienta como ResGen o Visual Studio.
    // Para agregar o quitar un miembro, edite el archivo .ResX y, a continuación, vuelva a ejecutar ResGen
    // con la opción /str o recompile su proyecto VS.
    public partial class LocationSet {
        
        /// <summary>
        ///   Busca una cadena traducida similar a la escala de grises (De acuerdo con la resoulción configurada).
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_RecopilarInformacionImagen_resEscalaEscalaGrises {
            // The lookup runs on every read with resourceCulture. When that is null,
            // ResourceManager uses the current UI culture, so changing the thread's UI culture
            // changes later results without rebuilding this class.
            get {
                // The key string must match the .resx entry name exactly, including case. If it
                // differs or the entry is missing for every culture in the fallback chain,
                // GetString returns null instead of throwing, and the bound control shows nothing.
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_RecopilarInformacionImagen_resEscalaEscalaGrises", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Error.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxError {
            get {
                // This returns the same text as the photo-cropping error title, but it is a
                // separate key. Each translation must set both, or the two dialogs will differ in
                // that language.
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxError", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Se ha producido un error al recortar.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxErrorAlRecortar {
            get {
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxErrorAlRecortar", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a  Para que la imagen se pueda recortar, edite la orientacion de la imagen a 0º o 90º..
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxLaImagen {
            get {
                // Both this text and the photo and image variants mention the 0º and 90º
                // orientations. If the allowed orientations change, every one of these entries
                // must be updated together.
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxLaImagen", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a No se ha seleccionado una imagen correcta.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxNoHaSeleccionado {
            get {
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxNoHaSeleccionado", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Recorte de firma.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxRecorteDeFirma {
            get {
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxRecorteDeFirma", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a No se ha seleccionado un area de recorte en la imagen.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxSinAreaSeleccionada {
            get {
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxSinAreaSeleccionada", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Error.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxCatchError {
            get {
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxCatchError", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Se ha producido un error al recortar la imagen.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxErrorAlRecortar {
            get {
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxErrorAlRecortar", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Para que la imagen se pueda recortar, edite la orientacion de la imagen a 0º o 90º..
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxLaImagen {
            get {
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxLaImagen", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Para que la imagen se pueda recortar, edite la orientacion de la imagen a 0º o 90º..
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxLaImagen1 {
            get {
                // This key differs from MsgBoxLaImagen only by its trailing 1, and the text is the
                // same. Renaming either one in the .resx breaks only the caller that uses that
                // exact name.
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxLaImagen1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Para que la imagen se pueda recortar, edite la orientacion de la imagen a 0º o 90º..
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxLaImegen {
            get {
                // The key spells "Imegen" as it stands in the .resx. Correcting the spelling here
                // alone would make GetString return null.
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxLaImegen", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a No se ha seleccionado una imagen correcta.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxNoHaSeleccionado {
            get {
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxNoHaSeleccionado", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Recorte.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxRecorte {
            get {
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxRecorte", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Recorte de firma.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxRecorteFirma {
            get {
                // This is a signature title under the photo-cropping key group. Its text is the
                // same as the RecortarFirmas title, but it is looked up independently.
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxRecorteFirma", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Recorte de la foto.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxRecorteFoto {
            get {
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxRecorteFoto", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a No se ha seleccionado un area de recorte en la imagen.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxSinArea {
            get {
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxSinArea", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Para que la imagen se pueda recortar, edite la orientacion de la imagen a 0º o 90º..
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxLaImagen {
            get {
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxLaImagen", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Para que la imagen se pueda recortar, edite la orientacion de la imagen a 0º o 90º..
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxLaImagen2 {
            get {
                // This is the second key with this text for image cropping. Translations are kept
                // per key, so a missing entry falls back to the neutral resource only for this
                // key.
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxLaImagen2", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a No se ha seleccionado una imagen correcta.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxNohaSeleccionado {
            get {
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxNohaSeleccionado", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Recorte.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxRecorte {
            get {
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxRecorte", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Recorte anverso.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxRecorteAnverso {
            get {
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxRecorteAnverso", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a No se ha seleccionado un area de recorte en la imagen.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxSinArea {
            get {
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxSinArea", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Aceptar.
        /// </summary>
        public static string VentanaAvisoLicencia_BtnAceptar_ToolTip {
            get {
                return ResourceManager.GetString("VentanaAvisoLicencia_BtnAceptar_ToolTip", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Dispone usted de :.
        /// </summary>
        public static string VentanaAvisoLicencia_LabelDiasParaQue_Content {
            get {
                return ResourceManager.GetString("VentanaAvisoLicencia_LabelDiasParaQue_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Le rogamos se ponga en contacto con el personal de ventas.
        /// </summary>
        public static string VentanaAvisoLicencia_LabelPongaseEnContacto_Content {
            get {
                return ResourceManager.GetString("VentanaAvisoLicencia_LabelPongaseEnContacto_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Puede ignorar este mensaje y seguir usando- .
        /// </summary>
        public static string VentanaAvisoLicencia_LabelPuedeIgnorar_Text {
            get {
                // The stored text ends with a hyphen and a space, so the caller is expected to
                // append further text after it. Trimming the value would join the two parts.
                return ResourceManager.GetString("VentanaAvisoLicencia_LabelPuedeIgnorar_Text", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Aviso de licencia.
        /// </summary>
        public static string VentanaAvisoLicencia_lblType_Content {
            get {
                return ResourceManager.GetString("VentanaAvisoLicencia_lblType_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a No volver a mostrar.
        /// </summary>
        public static string VentanaAvisoLicencia_NoVolverAMostrar_Content {
            get {
                return ResourceManager.GetString("VentanaAvisoLicencia_NoVolverAMostrar_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Aceptar.
        /// </summary>
        public static string VentanaLicenciaNoValida_BtnAceptar_ToolTip {
            get {
                return ResourceManager.GetString("VentanaLicenciaNoValida_BtnAceptar_ToolTip", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a DigiIdentidad.
        /// </summary>
        public static string VentanaLicenciaNoValida_LabelDigiIdentidad_Content {
            get {
                return ResourceManager.GetString("VentanaLicenciaNoValida_LabelDigiIdentidad_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a El mensaje es el siguiente:.
        /// </summary>
        public static string VentanaLicenciaNoValida_LabelElMensaje_Content {
            get {
                return ResourceManager.GetString("VentanaLicenciaNoValida_LabelElMensaje_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a En estos momentos no dispone de licencia válida, la aplicación informática-
        ///DigiIdentidad- no puede funcionar hasta que no renueve la licencia.Le rogamos se ponga en contacto con el personal de ventas.
        /// </summary>
        public static string VentanaLicenciaNoValida_LabelNoDipone_Content {
            // The value spans two lines in the .resx, and the line break is part of the returned
            // string. The label must allow wrapping or multiple lines to show it.
            get {
                return ResourceManager.GetString("VentanaLicenciaNoValida_LabelNoDipone_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Aceptar.
        /// </summary>
        public static string VentanaOpciones_BtnAceptar_ToolTip {
            get {
                return ResourceManager.GetString("VentanaOpciones_BtnAceptar_ToolTip", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a BarCode.
        /// </summary>
        public static string VentanaOpciones_btnbarcode_Content {
            get {
                return ResourceManager.GetString("VentanaOpciones_btnbarcode_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Carpetas.
        /// </summary>
        public static string VentanaOpciones_btnCarpetas_Content {
            get {
                return ResourceManager.GetString("VentanaOpciones_btnCarpetas_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Advertencia.
        /// </summary>
        public static string VentanaOpciones_btnCerrar_Click_MsgBoxAdvertencia {
            get {
                return ResourceManager.GetString("VentanaOpciones_btnCerrar_Click_MsgBoxAdvertencia", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a ¿Desea cancelar?.
        /// </summary>
        public static string VentanaOpciones_btnCerrar_Click_MsgBoxDeseaCancelar {
            get {
                return ResourceManager.GetString("VentanaOpciones_btnCerrar_Click_MsgBoxDeseaCancelar", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a ¿Desea guardar los cambios?.
        /// </summary>
        public static string VentanaOpciones_btnCerrar_Click_MsgBoxDeseaGuardar {
            get {
                return ResourceManager.GetString("VentanaOpciones_btnCerrar_Click_MsgBoxDeseaGuardar", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a No hay ningún perfil seleccionado..
        /// </summary>
        public static string VentanaOpciones_btnCerrar_Click_MsgBoxNoHay {
            get {
                return ResourceManager.GetString("VentanaOpciones_btnCerrar_Click_MsgBoxNoHay", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Para que los cambios que ha realizado tengan efecto sobre el perfil seleccionado,
        ///deberá guardar las opciones antes de seleccionar un nuevo perfil. ¿Desea guardar los cambios?.
        /// </summary>
        public static string VentanaOpciones_btnCerrar_Click_MsgBoxParaQueLa {
            get {
                // The text ends with a question, so the caller shows it in a yes/no prompt.
                // Translations must keep the question form for the buttons to make sense.
                return ResourceManager.GetString("VentanaOpciones_btnCerrar_Click_MsgBoxParaQueLa", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Perfil no guardado.
        /// </summary>
        public static string VentanaOpciones_btnCerrar_Click_MsgBoxPerfilNoGuardado {
            get {
                return ResourceManager.GetString("VentanaOpciones_btnCerrar_Click_MsgBoxPerfilNoGuardado", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Para que los cambios que ha realizado tengan efecto sobre el perfil seleccionado,
        ///deberá guardar las opciones antes de seleccionar un nuevo perfil. ¿Desea guardar los cambios?
        ///Puede guardar con otro nombre.
        ///.
        /// </summary>
        public static string VentanaOpciones_btnCerrar_Click_MsgBoxPerfilNoHaGuardado {
            get {
                // The value includes trailing line breaks before the final full stop. These show
                // up as blank space at the bottom of the message box.
                return ResourceManager.GetString("VentanaOpciones_btnCerrar_Click_MsgBoxPerfilNoHaGuardado", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a ¿Desea aplicar los cambios desde la edición del perfil actual sin guardar?. Los cambios se perderán si no se guardan..
        /// </summary>
        public static string VentanaOpciones_btnCerrar_Click_MsgBoxPerfilSiLosCambios {
            get {
                // The text warns that unsaved changes are lost. Keep that warning in every
                // translation, because the prompt depends on it.
                return ResourceManager.GetString("VentanaOpciones_btnCerrar_Click_MsgBoxPerfilSiLosCambios", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a ¿Desea guardar los cambios?.
        /// </summary>
        public static string VentanaOpciones_btnCerrar_Click_MsgBoxSiLosCambios {
            get {
                // The text is the same as MsgBoxDeseaGuardar but is a separate key. The two can
                // drift apart per language if only one of them is edited.
                return ResourceManager.GetString("VentanaOpciones_btnCerrar_Click_MsgBoxSiLosCambios", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a CMC7.
        /// </summary>
        public static string VentanaOpciones_btnCMC7_Content {
            get {
                return ResourceManager.GetString("VentanaOpciones_btnCMC7_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Diccionarios.
        /// </summary>
        public static string VentanaOpciones_btnDiccionarios_Content {
            get {
                return ResourceManager.GetString("VentanaOpciones_btnDiccionarios_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Digitalización.
        /// </summary>
        public static string VentanaOpciones_btnDigitalizacion_Content {
            get {
                return ResourceManager.GetString("VentanaOpciones_btnDigitalizacion_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Formato de salida.
        /// </summary>
        public static string VentanaOpciones_btnFormatoSalida_Content {
            get {
                return ResourceManager.GetString("VentanaOpciones_btnFormatoSalida_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a General.
        /// </summary>
        public static string VentanaOpciones_btnGeneral_Content {
            get {
                return ResourceManager.GetString("VentanaOpciones_btnGeneral_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Hoteles.
        /// </summary>
        public static string VentanaOpciones_btnHoteles_Content {
            get {
                return ResourceManager.GetString("VentanaOpciones_btnHoteles_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Ventana.
        /// </summary>
        public static string VentanaOpciones_btnVentana_Content {
            get {
                return ResourceManager.GetString("VentanaOpciones_btnVentana_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Categorías.
        /// </summary>
        public static string VentanaOpciones_LabelCategorias_Content {
            get {
                return ResourceManager.GetString("VentanaOpciones_LabelCategorias_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Aceptar.
        /// </summary>
        public static string VentanaOpciones_lblAceptar_Content {
            get {
                return ResourceManager.GetString("VentanaOpciones_lblAceptar_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a WPF Aplicación para reconocimiento de campos e imagenes de documentos de identidad.
        /// </summary>
        public static string WpfAboutBoxDigiIdentidad_Description_programDesc {
            get {
                return ResourceManager.GetString("WpfAboutBoxDigiIdentidad_Description_programDesc", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Aplicación informática realizada en WPF.
        ///DigiIdentidad se asocia con DigiAware de manera que es posible efectuar procesos de digitalización, reconocimiento
        ///y validación o procesos de verificación combinando los dos productos..
        /// </summary>
        public static string WpfAboutBoxDigiIdentidad_info_Content {
            get {
                // This is multi-line about-box content. The embedded line breaks are returned as
                // they are, so the hosting control must render them.
                return ResourceManager.GetString("WpfAboutBoxDigiIdentidad_info_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a [Más info...].
        /// </summary>
        public static string WpfAboutBoxDigiIdentidad_LinkMasInfo_Content {
            get {
                // The square brackets are part of the value, not markup. Link styling comes from
                // the control, not from this text.
                return ResourceManager.GetString("WpfAboutBoxDigiIdentidad_LinkMasInfo_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a &amp;Aceptar.
        /// </summary>
        public static string WpfAboutBoxDigiIdentidad_okButton_Content {
            // The ampersand marks the access key, and WPF uses an underscore for that instead. The
            // text shows as stored unless the caller converts it, and every translation needs the
            // same marker for the shortcut to stay consistent.
            get {
                return ResourceManager.GetString("WpfAboutBoxDigiIdentidad_okButton_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Todos los derechos reservados..
        /// </summary>
        public static string WpfAboutBoxDigiIdentidad_reserved_Content {
            get {
                // The value ends in "..", because the generator added a full stop after the stored
                // sentence. The stored text itself has a single full stop.
                return ResourceManager.GetString("WpfAboutBoxDigiIdentidad_reserved_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Acerca de {0}.
        /// </summary>
        public static string WpfAboutBoxDigiIdentidad_Title_StringFormat {
            // The returned text holds a {0} placeholder, so callers must pass it through
            // string.Format or a binding StringFormat with one argument. Passing it with no
            // argument shows the braces literally, and a placeholder index above 0 in a
            // translation throws FormatException when formatted.
            get {
                return ResourceManager.GetString("WpfAboutBoxDigiIdentidad_Title_StringFormat", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Busca una cadena traducida similar a Versión:.
        /// </summary>
        public static string WpfAboutBoxDigiIdentidad_versionLabel_Content {
            get {
                // The label ends with a colon, and the version number is placed next to it by the
                // caller. It is not inserted into this string.
                return ResourceManager.GetString("WpfAboutBoxDigiIdentidad_versionLabel_Content", resourceCulture);
            }
        }
    }
}
