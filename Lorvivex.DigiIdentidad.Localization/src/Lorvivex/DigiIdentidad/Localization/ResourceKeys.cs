/*
 * Supplies the lookup keys for UI text: every read-only static property here returns a string
 * literal that is exactly its own name. Callers read a property instead of typing the literal, so
 * the compiler checks the identifier, and a misspelled key fails to build rather than silently
 * passing an unchecked string along. The class holds no fields and no state, needs no setup, and
 * imposes no call order; a getter can be read at any time, as often as needed. Adding a key means
 * adding one more property whose literal matches its name; no other member depends on it or has to
 * change.
 */
namespace Lorvivex.DigiIdentidad.Localization
{
    /// <summary>
    /// Class that contain the key values for resource strings. 
    /// Use this class to access the UI Message strings in C#.
	/// Use ResourceKeys in Xaml code.
    /// </summary>
    public static partial class ResourceKeys
    {
        /// <summary>
        /// The keys are getters rather than const fields, so the text is read at run time from this
        /// assembly. Editing a literal here changes what every caller receives without rebuilding
        /// those callers, whereas a const value would be copied into each caller's compiled code.
        /// The trade-off is that these keys cannot be used where C# demands a compile-time
        /// constant, such as attribute arguments, default parameter values or switch case labels.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_AddCodeBarEnumerable_CodigoDataMatrix
        {
            // Example:
            // ResourceKeys.UsrCtrlDocIdentidadVerticalCodeBehind_AddCodeBarEnumerable_CodigoDataMatrix
            // yields the text
            // UsrCtrlDocIdentidadVerticalCodeBehind_AddCodeBarEnumerable_CodigoDataMatrix,
            // character for character. The literal is the value callers receive; the property name
            // is only what the compiler checks. Renaming one without the other separates them
            // silently, and nothing here detects the mismatch.
            get { return "UsrCtrlDocIdentidadVerticalCodeBehind_AddCodeBarEnumerable_CodigoDataMatrix"; }
        }
        /// <summary>
        /// Most names are built from underscore-separated parts: main_RibbonButtonSalir_Click_Label
        /// splits into main, RibbonButtonSalir, Click and Label. Nothing in this class splits or
        /// parses those parts. The full string is returned unchanged, so two keys that share a
        /// prefix are still two unrelated values.
        /// </summary>
        public static string main_RibbonButtonSalir_Click_Label
        {
            // Because the getter returns a string literal, the C# runtime interns it, and every
            // read of this property gives the same string instance. No new string is allocated per
            // call, and reading the key inside a loop or an event handler costs only the property
            // call.
            get { return "main_RibbonButtonSalir_Click_Label"; }
        }
        public static string ntnOpcionesFormatoSalida_TextBlockSiSe_Text
        {
            get { return "ntnOpcionesFormatoSalida_TextBlockSiSe_Text"; }
        }
        /// <summary>
        /// This key and ntnOpcionesDigitalizacion_ComboOrigenPapel_CamaPlanaManual further down
        /// differ only in their last part, and CamaPlana is a leading substring of CamaPlanaManual.
        /// A prefix or StartsWith test on the returned text would therefore match both. Only a
        /// comparison of the whole string tells them apart.
        /// </summary>
        public static string ntnOpcionesDigitalizacion_ComboOrigenPapel_CamaPlana
        {
            get { return "ntnOpcionesDigitalizacion_ComboOrigenPapel_CamaPlana"; }
        }
        public static string ntnCtrlDocIdentidadVertical_lbLugarNacimiento_ToolTip
        {
            get { return "ntnCtrlDocIdentidadVertical_lbLugarNacimiento_ToolTip"; }
        }
        /// <summary>
        /// The StringFormat suffix is simply part of the key text. The getter takes no arguments
        /// and applies no formatting, so any values to be inserted must be supplied by the caller
        /// after the text has been looked up with this key.
        /// </summary>
        public static string WpfAboutBoxDigiIdentidad_Title_StringFormat
        {
            get { return "WpfAboutBoxDigiIdentidad_Title_StringFormat"; }
        }
        /// <summary>
        /// No getter depends on the current culture. main_btnSpanishLang_ToolTip returns the same
        /// key whatever culture the calling thread runs under, and so do the English and Italian
        /// button keys further down. Only the lookup performed with the key, outside this class,
        /// can produce different text.
        /// </summary>
        public static string main_btnSpanishLang_ToolTip
        {
            get { return "main_btnSpanishLang_ToolTip"; }
        }
        /// <summary>
        /// Keys containing MsgBox return identifiers only. This class shows no dialog and defines
        /// no buttons, icons or default answers, so every such choice stays with the code that uses
        /// the key.
        /// </summary>
        public static string ntnOpcionesCarpetasCodeBehind_CancelarCambiosClick_MsgBoxSeDeseaContinuar
        {
            get { return "ntnOpcionesCarpetasCodeBehind_CancelarCambiosClick_MsgBoxSeDeseaContinuar"; }
        }
        public static string MainCodeBehind_EditorDocIdentidad_Eliminar_MsgBoxEliminarDocumento
        {
            get { return "MainCodeBehind_EditorDocIdentidad_Eliminar_MsgBoxEliminarDocumento"; }
        }
        public static string VentanaOpciones_btnbarcode_Content
        {
            get { return "VentanaOpciones_btnbarcode_Content"; }
        }
        public static string ntnOpcionesVentana_TextBlockPosicionInicial_Text
        {
            get { return "ntnOpcionesVentana_TextBlockPosicionInicial_Text"; }
        }
        /// <summary>
        /// Keys for status-bar text, such as this one, are ordinary strings like all the others.
        /// The class keeps no record of which key was last used or shown, so callers that update a
        /// status line must track that themselves.
        /// </summary>
        public static string MainCodeBehind_AbrirDesdeXML_TextoBarraEstadoText
        {
            get { return "MainCodeBehind_AbrirDesdeXML_TextoBarraEstadoText"; }
        }
        public static string ntnOpcionesGeneral_chkActivarDebug_Content
        {
            get { return "ntnOpcionesGeneral_chkActivarDebug_Content"; }
        }
        /// <summary>
        /// This literal has only two parts rather than the longer view_control_property form. The
        /// class enforces no naming rule beyond the literal matching the name, so short keys such
        /// as this one and OpcionesControlDuplicados below are as valid as the long ones.
        /// </summary>
        public static string OpcionesDuplicados_Renombrar
        {
            get { return "OpcionesDuplicados_Renombrar"; }
        }
        public static string ntnOpcionesDigitalizacion_RunNota_Text
        {
            get { return "ntnOpcionesDigitalizacion_RunNota_Text"; }
        }
        public static string ntnOpcionesVentana_RunPermiteIntroducir_Text
        {
            get { return "ntnOpcionesVentana_RunPermiteIntroducir_Text"; }
        }
        public static string ntnOpcionesHoteles_LabelCodigoIdentificativo_Content
        {
            get { return "ntnOpcionesHoteles_LabelCodigoIdentificativo_Content"; }
        }
        public static string ntnOpcionesColoresCodeBehind_btCargarPerfilColoresClick_MesgBoxNohaSelec
        {
            get { return "ntnOpcionesColoresCodeBehind_btCargarPerfilColoresClick_MesgBoxNohaSelec"; }
        }
        public static string ntnOpcionesColores_textBlockFrenteBarraEstado_Text
        {
            get { return "ntnOpcionesColores_textBlockFrenteBarraEstado_Text"; }
        }
        /// <summary>
        /// A property name may begin with a lowercase letter, as this one does. The returned text
        /// keeps that casing exactly: backgroundWorkerEscaner_..., not BackgroundWorkerEscaner_....
        /// A caller that compares keys must use the returned text and not a copy with altered case.
        /// </summary>
        public static string backgroundWorkerEscaner_ProgressChanged_TextoBarraEstadoTextTiempoDeEspera
        {
            get { return "backgroundWorkerEscaner_ProgressChanged_TextoBarraEstadoTextTiempoDeEspera"; }
        }
        public static string ntnOpcionesCMC7_RunLaLecturaAutomatica_Text
        {
            get { return "ntnOpcionesCMC7_RunLaLecturaAutomatica_Text"; }
        }
        public static string main_BtnRotateAnverso_Label
        {
            get { return "main_BtnRotateAnverso_Label"; }
        }
        public static string ntnOpcionesGeneral_chkValidar_ToolTip
        {
            get { return "ntnOpcionesGeneral_chkValidar_ToolTip"; }
        }
        public static string SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Paises
        {
            get { return "SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Paises"; }
        }
        /// <summary>
        /// No getter returns null or an empty string. Each literal is a non-empty copy of its
        /// property name, so callers can pass the result straight on without a null or empty check.
        /// </summary>
        public static string main_RibbonGroupArchivo_Header
        {
            get { return "main_RibbonGroupArchivo_Header"; }
        }
        public static string ntnOpcionesCarpetas_btnSelImgProc_ToolTip
        {
            get { return "ntnOpcionesCarpetas_btnSelImgProc_ToolTip"; }
        }
        public static string ntnCtrlDocIdentidadVertical_lbNacimiento_Content
        {
            get { return "ntnCtrlDocIdentidadVertical_lbNacimiento_Content"; }
        }
        public static string MainCodeBehind_AbrirDesdeXML_MsgBoxErrorAlCargar
        {
            get { return "MainCodeBehind_AbrirDesdeXML_MsgBoxErrorAlCargar"; }
        }
        public static string ntnOpcionesHoteles_LabelCodigoIdentificativo_ToolTip
        {
            get { return "ntnOpcionesHoteles_LabelCodigoIdentificativo_ToolTip"; }
        }
        public static string ntnOpcionesVentana_RunCenterOwner_Text
        {
            get { return "ntnOpcionesVentana_RunCenterOwner_Text"; }
        }
        public static string ntnOpcionesDigitalizacion_RunParaQue_Text
        {
            get { return "ntnOpcionesDigitalizacion_RunParaQue_Text"; }
        }
        public static string backgroundWorkerEscaner_RunWorkerCompleted_TextoBarraEstadoText2
        {
            // Text2 is declared before Text1. Declaration order has no effect, because each getter
            // only returns its own literal and none reads another. The numeric suffixes make these
            // separate keys, not indexes: a caller that builds "...Text" plus a number by
            // concatenation gets a string the compiler cannot check against these properties.
            get { return "backgroundWorkerEscaner_RunWorkerCompleted_TextoBarraEstadoText2"; }
        }
        public static string backgroundWorkerEscaner_RunWorkerCompleted_TextoBarraEstadoText1
        {
            get { return "backgroundWorkerEscaner_RunWorkerCompleted_TextoBarraEstadoText1"; }
        }
        public static string ntnOpcionesColores_btPanelesCancel_Content
        {
            get { return "ntnOpcionesColores_btPanelesCancel_Content"; }
        }
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_EntradaCreadaoNoActivada_MsgBoxLosDatosNo
        {
            get { return "UsrCtrlDocIdentidadVerticalCodeBehind_EntradaCreadaoNoActivada_MsgBoxLosDatosNo"; }
        }
        public static string ConfirmarAgregarDiccionarios_Aceptar_Click_tituloForm
        {
            get { return "ConfirmarAgregarDiccionarios_Aceptar_Click_tituloForm"; }
        }
        /// <summary>
        /// This Label key and main_BtnHacerOCR_ToolTipDescription further down share the same
        /// button part, yet they are independent properties. Changing one literal leaves the other
        /// untouched, and neither getter refers to the other.
        /// </summary>
        public static string main_BtnHacerOCR_Label
        {
            get { return "main_BtnHacerOCR_Label"; }
        }
        public static string ntnOpcionesDiccionarios_TextBlockMostraraUnaInterfaz_Text
        {
            get { return "ntnOpcionesDiccionarios_TextBlockMostraraUnaInterfaz_Text"; }
        }
        public static string main_RibbonButtonAnterior_Label
        {
            get { return "main_RibbonButtonAnterior_Label"; }
        }
        public static string MainCodeBehind_EditorDocIdentidad_Cancelar_MsgBoxCancelar
        {
            get { return "MainCodeBehind_EditorDocIdentidad_Cancelar_MsgBoxCancelar"; }
        }
        public static string main_TextBlockPerfilDeColores_Text
        {
            get { return "main_TextBlockPerfilDeColores_Text"; }
        }
        /// <summary>
        /// C# identifiers and string literals are case-sensitive. A second property named
        /// opcionesControlDuplicados would compile as a different key with different text, while an
        /// exact duplicate of OpcionesControlDuplicados would be rejected by the compiler because
        /// both would be members of the same class.
        /// </summary>
        public static string OpcionesControlDuplicados
        {
            get { return "OpcionesControlDuplicados"; }
        }
        public static string ModOpcionesCarpetas_RutaCarpetasImagenesSinProcesar_MsgBoxNoSeTiene
        {
            get { return "ModOpcionesCarpetas_RutaCarpetasImagenesSinProcesar_MsgBoxNoSeTiene"; }
        }
        public static string SeleccionarDiccionariosARestaurar_restaurarDiccionariosFabrica_MsgBoxLosDiccionarios
        {
            get { return "SeleccionarDiccionariosARestaurar_restaurarDiccionariosFabrica_MsgBoxLosDiccionarios"; }
        }
        public static string MainCodeBehind_EditorDocIdentidad_Descartar_MsgBoxDescartar
        {
            get { return "MainCodeBehind_EditorDocIdentidad_Descartar_MsgBoxDescartar"; }
        }
        public static string ntnOpcionesVentana_RunMinimized_Text
        {
            get { return "ntnOpcionesVentana_RunMinimized_Text"; }
        }
        public static string ntnOpcionesDigitalizacion_LabelLento_Content
        {
            get { return "ntnOpcionesDigitalizacion_LabelLento_Content"; }
        }
        /// <summary>
        /// The ToolTipDescription ending marks a different key from ToolTipTitle or ToolTip. For
        /// example, main_BtnHacerOCR_ToolTipDescription and main_BtnHacerOCR_Label are two distinct
        /// strings, and a caller needs the exact ending to get the intended entry.
        /// </summary>
        public static string main_BtnHacerOCR_ToolTipDescription
        {
            get { return "main_BtnHacerOCR_ToolTipDescription"; }
        }
        public static string ntnOpcionesDigitalizacion_ComboOrigenPapel_CamaPlanaManual
        {
            get { return "ntnOpcionesDigitalizacion_ComboOrigenPapel_CamaPlanaManual"; }
        }
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElCodigo
        {
            get { return "UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElCodigo"; }
        }
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_EntradaCreadaoNoActivada_MsgBoxFaltanDatos
        {
            get { return "UsrCtrlDocIdentidadVerticalCodeBehind_EntradaCreadaoNoActivada_MsgBoxFaltanDatos"; }
        }
        public static string ntnOpcionesHoteles_RunMosos_Text
        {
            get { return "ntnOpcionesHoteles_RunMosos_Text"; }
        }
        public static string UsrCtrlVisorDNIVertical_RecopilarInformacionImagen_resEscalaEscalaGrises
        {
            get { return "UsrCtrlVisorDNIVertical_RecopilarInformacionImagen_resEscalaEscalaGrises"; }
        }
        public static string ntnOpcionesVentana_RunNormal_Text
        {
            get { return "ntnOpcionesVentana_RunNormal_Text"; }
        }
        public static string ntnOpcionesVentana_lblConfig_Content
        {
            get { return "ntnOpcionesVentana_lblConfig_Content"; }
        }
        public static string ntnOpcionesCMC7_RunUnaCaracteristicaAvanzada_Text
        {
            get { return "ntnOpcionesCMC7_RunUnaCaracteristicaAvanzada_Text"; }
        }
        public static string ConfirmarAgregarDiccionarios_TextBlockLosTerminos_Text
        {
            get { return "ConfirmarAgregarDiccionarios_TextBlockLosTerminos_Text"; }
        }
        public static string main_RibbonGroup_HeaderProcesar
        {
            get { return "main_RibbonGroup_HeaderProcesar"; }
        }
        public static string ntnOpcionesVentana_TextBlockGuardara_Text
        {
            get { return "ntnOpcionesVentana_TextBlockGuardara_Text"; }
        }
        /// <summary>
        /// Digits inside a key, such as the 30 in eDni30, are ordinary characters of the literal.
        /// This class gives them no numeric meaning and performs no arithmetic or parsing on them;
        /// the getter returns them as text.
        /// </summary>
        public static string main_btnTipoDoc_eDni30_Label
        {
            get { return "main_btnTipoDoc_eDni30_Label"; }
        }
        /// <summary>
        /// Although the last part of the name is plural, this getter returns one string, the key
        /// itself, and not a collection or an array of strings.
        /// </summary>
        public static string ntnOpcionesDigitalizacion_OrigenJpgStrings
        {
            get { return "ntnOpcionesDigitalizacion_OrigenJpgStrings"; }
        }
        public static string ntnCtrlDocIdentidadVertical_btnApellido2_ToolTip
        {
            get { return "ntnCtrlDocIdentidadVertical_btnApellido2_ToolTip"; }
        }
        public static string ntnOpcionesVentana_TextBlockSeMostrara_Text
        {
            get { return "ntnOpcionesVentana_TextBlockSeMostrara_Text"; }
        }
        public static string ntnCtrlDocIdentidadVertical_btnNombre_ToolTip
        {
            get { return "ntnCtrlDocIdentidadVertical_btnNombre_ToolTip"; }
        }
        public static string main_TxtBuscar_ToolTip
        {
            get { return "main_TxtBuscar_ToolTip"; }
        }
        public static string main_RibbonToolTipPerfilDeColores_Title
        {
            get { return "main_RibbonToolTipPerfilDeColores_Title"; }
        }
        public static string ntnOpcionesVentanaCodeBehind_CancelarCambios_Click_MsgSeRestableceran
        {
            get { return "ntnOpcionesVentanaCodeBehind_CancelarCambios_Click_MsgSeRestableceran"; }
        }
        public static string ntnOpcionesDigitalizacion_TextBlockPermiteObtener_Text
        {
            get { return "ntnOpcionesDigitalizacion_TextBlockPermiteObtener_Text"; }
        }
        /// <summary>
        /// Error and information keys are held the same way as labels. The class makes no
        /// distinction by severity, so nothing here prevents an error key from being used where a
        /// plain label is expected.
        /// </summary>
        public static string backgroundWorkerEscaner_RunWorkerCompleted_MsgBoxError
        {
            get { return "backgroundWorkerEscaner_RunWorkerCompleted_MsgBoxError"; }
        }
        public static string MsgBoxPreguntaConCheckNoVolverAMostrar_chkNoVolverAMostrar_Content
        {
            get { return "MsgBoxPreguntaConCheckNoVolverAMostrar_chkNoVolverAMostrar_Content"; }
        }
        public static string main_RibbonApplicationMenuItemGuardarComo_Header
        {
            get { return "main_RibbonApplicationMenuItemGuardarComo_Header"; }
        }
        /// <summary>
        /// ToolTipTitle and ToolTipDescription keys come in pairs for several controls, for example
        /// main_BtnRotateAmbasCarasSplit_ToolTipTitle here and main_BtnRotateAmbasCarasSplit_Label
        /// next to it. Each member of a pair must be requested separately, because no member
        /// returns both.
        /// </summary>
        public static string main_BtnRotateAmbasCarasSplit_ToolTipTitle
        {
            get { return "main_BtnRotateAmbasCarasSplit_ToolTipTitle"; }
        }
        public static string main_TextBlockPermiteSelecionarUnAreaDeLa_Text
        {
            get { return "main_TextBlockPermiteSelecionarUnAreaDeLa_Text"; }
        }
        public static string main_cmdAlternarCaras_ToolTipDescription
        {
            get { return "main_cmdAlternarCaras_ToolTipDescription"; }
        }
        public static string main_BtnRotateAnverso_ToolTipDescription
        {
            get { return "main_BtnRotateAnverso_ToolTipDescription"; }
        }
        public static string ntnOpcionesMain_GuardarOpciones_MsgBoxNoHayNingun
        {
            get { return "ntnOpcionesMain_GuardarOpciones_MsgBoxNoHayNingun"; }
        }
        public static string InformacionImagenCargada_CopiarPath2AlPortapapeles_ToolTip
        {
            get { return "InformacionImagenCargada_CopiarPath2AlPortapapeles_ToolTip"; }
        }
        public static string PedirFecha_TextBlockIndiqueLa_Text
        {
            get { return "PedirFecha_TextBlockIndiqueLa_Text"; }
        }
        public static string SeleccionarDiccionariosARestaurar_BtnCancelar_ToolTip
        {
            get { return "SeleccionarDiccionariosARestaurar_BtnCancelar_ToolTip"; }
        }
        /// <summary>
        /// The third key in the ComboOrigenPapel group, alongside CamaPlana and CamaPlanaManual.
        /// The group is held as separate properties with no list or enumeration over it, so code
        /// that fills a list from these keys must name each one. A key added here reaches such a
        /// list only if that code is updated too.
        /// </summary>
        public static string ntnOpcionesDigitalizacion_ComboOrigenPapel_ADF
        {
            get { return "ntnOpcionesDigitalizacion_ComboOrigenPapel_ADF"; }
        }
        public static string ntnCtrlDocIdentidadVertical_lbNombrePadres_Content
        {
            get { return "ntnCtrlDocIdentidadVertical_lbNombrePadres_Content"; }
        }
        public static string ConfirmarAgregarDiccionarios_TextBlockConEstaInterfaz_Text
        {
            get { return "ConfirmarAgregarDiccionarios_TextBlockConEstaInterfaz_Text"; }
        }
        public static string ntnOpcionesDigitalizacion_CancelarCambios_Click_MsgBoxDeseaContinuar
        {
            get { return "ntnOpcionesDigitalizacion_CancelarCambios_Click_MsgBoxDeseaContinuar"; }
        }
        public static string ntnOpcionesDigitalizacion_RunUsandoEsta_Text
        {
            get { return "ntnOpcionesDigitalizacion_RunUsandoEsta_Text"; }
        }
        public static string ntnOpcionesDigitalizacion_LabelRelacion_Content
        {
            get { return "ntnOpcionesDigitalizacion_LabelRelacion_Content"; }
        }
        public static string main_btnTipoDoc_NIeAntiguo_ToolTip
        {
            get { return "main_btnTipoDoc_NIeAntiguo_ToolTip"; }
        }
        public static string ntnOpcionesDigitalizacion_RunAutomatico_Text
        {
            get { return "ntnOpcionesDigitalizacion_RunAutomatico_Text"; }
        }
        public static string MainCodeBehind_EditorDocIdentidad_Eliminar_TextoBarraEstado
        {
            get { return "MainCodeBehind_EditorDocIdentidad_Eliminar_TextoBarraEstado"; }
        }
        public static string ntnOpcionesDiccionarios_lblDescartar_Content
        {
            get { return "ntnOpcionesDiccionarios_lblDescartar_Content"; }
        }
        public static string main_btnEnglishLang_Label
        {
            get { return "main_btnEnglishLang_Label"; }
        }
        public static string ntnOpcionesDigitalizacion_TextBlockElvalorOptimo_Text
        {
            get { return "ntnOpcionesDigitalizacion_TextBlockElvalorOptimo_Text"; }
        }
        public static string ntnOpcionesColores_TextBlockAsignaEl_Text
        {
            get { return "ntnOpcionesColores_TextBlockAsignaEl_Text"; }
        }
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElNumero
        {
            get { return "UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElNumero"; }
        }
        public static string ntnOpcionesDigitalizacion_RunEnEscaneres_Text
        {
            get { return "ntnOpcionesDigitalizacion_RunEnEscaneres_Text"; }
        }
        /// <summary>
        /// Keys for the same window can be scattered through the file;
        /// VentanaOpciones_btnCerrar_Click_MsgBoxNoHay appears much further down. Member order in a
        /// class is irrelevant to lookup by name, so new keys can go anywhere in the class body.
        /// </summary>
        public static string VentanaOpciones_btnCerrar_Click_MsgBoxDeseaGuardar
        {
            get { return "VentanaOpciones_btnCerrar_Click_MsgBoxDeseaGuardar"; }
        }
        public static string ntnOpcionesColores_TextBlockFondoBarraEstado_Text
        {
            get { return "ntnOpcionesColores_TextBlockFondoBarraEstado_Text"; }
        }
        public static string UsrCtrlVisorDNIVertical_InsertarAreasAutomatico_MsgBoxErrorNoSePuede
        {
            get { return "UsrCtrlVisorDNIVertical_InsertarAreasAutomatico_MsgBoxErrorNoSePuede"; }
        }
        public static string ntnOpcionesDigitalizacion_TextBlockSeOcupaDe_Text
        {
            get { return "ntnOpcionesDigitalizacion_TextBlockSeOcupaDe_Text"; }
        }
        public static string MainCodeBehind_CopiarDirectorioConfiguracionUSuario_MsgBoxDigiIdentidad
        {
            get { return "MainCodeBehind_CopiarDirectorioConfiguracionUSuario_MsgBoxDigiIdentidad"; }
        }
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElNombre
        {
            get { return "UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElNombre"; }
        }
        public static string ntnOpcionesMain_btnVentana_Content
        {
            get { return "ntnOpcionesMain_btnVentana_Content"; }
        }
        public static string backgroundWorkerEscaner_RunWorkerCompleted_MsgBoxNoSeHa
        {
            get { return "backgroundWorkerEscaner_RunWorkerCompleted_MsgBoxNoSeHa"; }
        }
        public static string main_RibbonButtonDocumentoSiguiente_TooltTipTitle
        {
            get { return "main_RibbonButtonDocumentoSiguiente_TooltTipTitle"; }
        }
        public static string main_btnItalianLang_ToolTip
        {
            get { return "main_btnItalianLang_ToolTip"; }
        }
        public static string main_RibbonAplicationArchivo_ToolTipFooterDescription
        {
            get { return "main_RibbonAplicationArchivo_ToolTipFooterDescription"; }
        }
        public static string ntnOpcionesColores_btFullAlphaPaste_Content
        {
            get { return "ntnOpcionesColores_btFullAlphaPaste_Content"; }
        }
        public static string ntnOpcionesCarpetas_TextBlockYaQueUnaVez_Text
        {
            get { return "ntnOpcionesCarpetas_TextBlockYaQueUnaVez_Text"; }
        }
        public static string ntnOpcionesColores_btFondoDocFinalCancel_Content
        {
            get { return "ntnOpcionesColores_btFondoDocFinalCancel_Content"; }
        }
        public static string ntnOpcionesVentana_TextBlockHabraQueExpulsar_Text
        {
            get { return "ntnOpcionesVentana_TextBlockHabraQueExpulsar_Text"; }
        }
        public static string main_BtnEliminarAreas_Anverso_ToolTipDescription
        {
            get { return "main_BtnEliminarAreas_Anverso_ToolTipDescription"; }
        }
        public static string main_BtnRotateAmbasCarasSplit_Label
        {
            get { return "main_BtnRotateAmbasCarasSplit_Label"; }
        }
        public static string main_RibbonButtonClickRotate270Anverso_Label
        {
            get { return "main_RibbonButtonClickRotate270Anverso_Label"; }
        }
        public static string UsrCtrlImageInfo_lblEscTitle_Content
        {
            get { return "UsrCtrlImageInfo_lblEscTitle_Content"; }
        }
        public static string main_btnCancelarProcesando_ToolTipDescription
        {
            get { return "main_btnCancelarProcesando_ToolTipDescription"; }
        }
        public static string ntnOpcionesMain_GuardarOpciones_DeseaCancelar
        {
            get { return "ntnOpcionesMain_GuardarOpciones_DeseaCancelar"; }
        }
        public static string backgroundWorkerEscanerSinProc_ProgressChanged_TextoBarraEstadoTextIniciando
        {
            get { return "backgroundWorkerEscanerSinProc_ProgressChanged_TextoBarraEstadoTextIniciando"; }
        }
        public static string ntnOpcionesHoteles_RunPuedeUsar_Text
        {
            get { return "ntnOpcionesHoteles_RunPuedeUsar_Text"; }
        }
        /// <summary>
        /// This key has a single part with no underscore. Its literal still equals its name,
        /// AvisoDudososTitulo, which is the one rule every property in the class follows.
        /// </summary>
        public static string AvisoDudososTitulo
        {
            get { return "AvisoDudososTitulo"; }
        }
        public static string ntnOpcionesAvisos_LabelMenorEdad_Content
        {
            get { return "ntnOpcionesAvisos_LabelMenorEdad_Content"; }
        }
        public static string MainCodeBehind_EditorDocIdentidad_Cancelar_MsgBoxEstaSeguro
        {
            get { return "MainCodeBehind_EditorDocIdentidad_Cancelar_MsgBoxEstaSeguro"; }
        }
        public static string ntnOpcionesFormatoSalida_LabelNivelDe_Content
        {
            get { return "ntnOpcionesFormatoSalida_LabelNivelDe_Content"; }
        }
        public static string main_btnTipoDoc_Pasaporte_Label
        {
            get { return "main_btnTipoDoc_Pasaporte_Label"; }
        }
        public static string backgroundWorkerEscanerSinProc_DoWork_MsgBoxNoEs
        {
            get { return "backgroundWorkerEscanerSinProc_DoWork_MsgBoxNoEs"; }
        }
        public static string MainCodeBehind_AbrirDocumento_Click_dlgTitle
        {
            get { return "MainCodeBehind_AbrirDocumento_Click_dlgTitle"; }
        }
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_CalcularAvisos_AddCaducado
        {
            get { return "UsrCtrlDocIdentidadVerticalCodeBehind_CalcularAvisos_AddCaducado"; }
        }
        public static string ntnOpcionesColores_TextBlockAsignaEstaZonaColor_Text
        {
            get { return "ntnOpcionesColores_TextBlockAsignaEstaZonaColor_Text"; }
        }
        public static string UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxRecorteFirma
        {
            get { return "UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxRecorteFirma"; }
        }
        public static string ntnOpcionesDigitalizacion_lblCancelarCambios_Content
        {
            get { return "ntnOpcionesDigitalizacion_lblCancelarCambios_Content"; }
        }
        public static string main_cmdAlternarCaras_ToolTipTitle
        {
            get { return "main_cmdAlternarCaras_ToolTipTitle"; }
        }
        public static string ntnCtrlDocIdentidadVertical_LabelObservaciones_ToolTip
        {
            get { return "ntnCtrlDocIdentidadVertical_LabelObservaciones_ToolTip"; }
        }
        public static string main_RibbonToggleButtonVerAnverso_ToolTipDescription
        {
            get { return "main_RibbonToggleButtonVerAnverso_ToolTipDescription"; }
        }
        public static string ConfirmarAgregarDiccionarios_Aceptar_Click_textoPregunta
        {
            get { return "ConfirmarAgregarDiccionarios_Aceptar_Click_textoPregunta"; }
        }
        public static string main_BtnCropAnverso_Label
        {
            get { return "main_BtnCropAnverso_Label"; }
        }
        public static string main_btnDigitalizarDoc_ToolTipDescription
        {
            get { return "main_btnDigitalizarDoc_ToolTipDescription"; }
        }
        public static string ntnOpcionesHoteles_lblCancelarCambios_Content
        {
            get { return "ntnOpcionesHoteles_lblCancelarCambios_Content"; }
        }
        public static string VentanaOpciones_btnCerrar_Click_MsgBoxNoHay
        {
            get { return "VentanaOpciones_btnCerrar_Click_MsgBoxNoHay"; }
        }
        public static string main_LabelCursor_Content
        {
            get { return "main_LabelCursor_Content"; }
        }
        public static string ntnOpcionesDigitalizacion_RunAlimentadorDeFolios_Text
        {
            get { return "ntnOpcionesDigitalizacion_RunAlimentadorDeFolios_Text"; }
        }
        public static string main_BtnVerFotoYFirma_ToolTipDescription
        {
            get { return "main_BtnVerFotoYFirma_ToolTipDescription"; }
        }
        public static string SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Nombres
        {
            get { return "SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Nombres"; }
        }
        public static string UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxRecorte
        {
            get { return "UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxRecorte"; }
        }
        public static string ntnOpcionesDigitalizacion_pnlRetardoEscanerCamaPlana_Content
        {
            get { return "ntnOpcionesDigitalizacion_pnlRetardoEscanerCamaPlana_Content"; }
        }
        public static string main_btnTipoDoc_NIe_Label
        {
            get { return "main_btnTipoDoc_NIe_Label"; }
        }
        public static string main_PunteroNada_ToolTipTitle
        {
            get { return "main_PunteroNada_ToolTipTitle"; }
        }
        public static string MainCodeBehind_EditorDocIdentidad_Descartar_MsgBoxDocumentoDescartado
        {
            get { return "MainCodeBehind_EditorDocIdentidad_Descartar_MsgBoxDocumentoDescartado"; }
        }
        /// <summary>
        /// Cabecera is another one-word key. Since every key is a member of this one class, its
        /// name must be unique among all the properties here whatever its length, and the compiler
        /// enforces that.
        /// </summary>
        public static string Cabecera
        {
            get { return "Cabecera"; }
        }
        public static string ntnSexoFemenino
        {
            get { return "ntnSexoFemenino"; }
        }
        public static string main_BtnObtenerTipoDOCSplit_CodBarras_Label
        {
            get { return "main_BtnObtenerTipoDOCSplit_CodBarras_Label"; }
        }
        public static string backgroundWorkerEscanerSinProc_ProgressChanged_TextoBarraEstadoTextFijando
        {
            get { return "backgroundWorkerEscanerSinProc_ProgressChanged_TextoBarraEstadoTextFijando"; }
        }
        public static string ntnOpcionesAcuseRecibo_Titulo
        {
            get { return "ntnOpcionesAcuseRecibo_Titulo"; }
        }
        public static string SaveAsCommand_guardarDocumentoComo_SaveFileDialog1Title
        {
            get { return "SaveAsCommand_guardarDocumentoComo_SaveFileDialog1Title"; }
        }
        public static string main_LabelAreaZoom_Content
        {
            get { return "main_LabelAreaZoom_Content"; }
        }
        public static string ntnOpcionesColores_TextBlockEliminaElPerfil_Text
        {
            get { return "ntnOpcionesColores_TextBlockEliminaElPerfil_Text"; }
        }
        public static string ntnOpcionesColores_btFondoDocPaste_Content
        {
            get { return "ntnOpcionesColores_btFondoDocPaste_Content"; }
        }
        public static string main_BtnRotateReverso_ToolTipDescription
        {
            get { return "main_BtnRotateReverso_ToolTipDescription"; }
        }
        public static string ntnOpcionesDigitalizacion_TextBlockSoloesNecesario_Text
        {
            get { return "ntnOpcionesDigitalizacion_TextBlockSoloesNecesario_Text"; }
        }
        public static string ntnOpcionesColores_TextBlockCancelaLaSeleccionColor_Text
        {
            get { return "ntnOpcionesColores_TextBlockCancelaLaSeleccionColor_Text"; }
        }
        public static string ntnOpcionesColoresCodeBehind_btGuardarPerfilColoresClick_MsgBoxDebeSeleccionar
        {
            get { return "ntnOpcionesColoresCodeBehind_btGuardarPerfilColoresClick_MsgBoxDebeSeleccionar"; }
        }
        public static string MainCodeBehind_EditorDocIdentidad_Aceptar_MsgBoxNoSePuede
        {
            get { return "MainCodeBehind_EditorDocIdentidad_Aceptar_MsgBoxNoSePuede"; }
        }
        public static string ntnOpcionesDiccionarios_chkConfirmarTerminos_Content
        {
            get { return "ntnOpcionesDiccionarios_chkConfirmarTerminos_Content"; }
        }
        public static string ntnOpciones_lblDescartar_Content
        {
            get { return "ntnOpciones_lblDescartar_Content"; }
        }
        public static string main_btnSpanishLang_Label
        {
            get { return "main_btnSpanishLang_Label"; }
        }
        /// <summary>
        /// The three numbered keys Text1, Text2 and Text3 are declared in order but read
        /// independently. A fourth message would need a new property here, because the class has no
        /// indexer or method that builds a key from a number.
        /// </summary>
        public static string backgroundWorkerEscanerSinProc_ProgressChanged_TextoBarraEstadoText1
        {
            get { return "backgroundWorkerEscanerSinProc_ProgressChanged_TextoBarraEstadoText1"; }
        }
        public static string backgroundWorkerEscanerSinProc_ProgressChanged_TextoBarraEstadoText2
        {
            get { return "backgroundWorkerEscanerSinProc_ProgressChanged_TextoBarraEstadoText2"; }
        }
        public static string backgroundWorkerEscanerSinProc_ProgressChanged_TextoBarraEstadoText3
        {
            get { return "backgroundWorkerEscanerSinProc_ProgressChanged_TextoBarraEstadoText3"; }
        }
        public static string main_RunTextBlockYUnaVezHecho_Text
        {
            get { return "main_RunTextBlockYUnaVezHecho_Text"; }
        }
        public static string main_RibbonToggleButtonVerAnverso_Label
        {
            get { return "main_RibbonToggleButtonVerAnverso_Label"; }
        }
        public static string ntnOpcionesDigitalizacion_TextBlockComoEjemplo_Text
        {
            get { return "ntnOpcionesDigitalizacion_TextBlockComoEjemplo_Text"; }
        }
        /// <summary>
        /// The prefix is Main_ with a capital M, while many other keys begin with main_. Since both
        /// the names and the returned strings are case-sensitive, these two families share no
        /// prefix: a case-sensitive StartsWith("main_") test would not match this key.
        /// </summary>
        public static string Main_backgroundWorker_ProgressChanged_TextoBarraEstadoTextDocumentosEstimados2
        {
            get { return "Main_backgroundWorker_ProgressChanged_TextoBarraEstadoTextDocumentosEstimados2"; }
        }
        /// <summary>
        /// DocumentosEstimados1 follows DocumentosEstimados2 in the file, but as with the other
        /// numbered keys the order carries no meaning. Each property returns only its own literal,
        /// ending in 1 here and 2 in the previous one.
        /// </summary>
        public static string Main_backgroundWorker_ProgressChanged_TextoBarraEstadoTextDocumentosEstimados1
        {
            get { return "Main_backgroundWorker_ProgressChanged_TextoBarraEstadoTextDocumentosEstimados1"; }
        }
    }
}
