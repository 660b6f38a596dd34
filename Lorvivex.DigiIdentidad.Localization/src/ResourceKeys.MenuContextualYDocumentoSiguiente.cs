/*
 * Supplies string keys as read-only static properties, each of whose getters returns a literal
 * spelled exactly like the property's own name, so callers can name a key through a member the
 * compiler checks instead of typing the text. Nothing is computed, cached or shared between
 * members: each getter is a single return of a constant, so the members can be called in any order
 * and as often as needed. The class is partial, so these members join every other declaration of
 * ResourceKeys in one type, and their names must not collide with names declared there. Warning
 * 1591, the compiler warning for public members without XML documentation, is turned off before
 * the class and turned back on after it, so these undocumented properties build without it while
 * code outside the region keeps the warning.
 */
#pragma warning disable 1591

namespace Lorvivex.DigiIdentidad.Localization
{
    /// <summary>
    ///   A strongly-typed resource finder class, e. g. for string localization.
    /// </summary>
    public static partial class ResourceKeys
    {
        /// <summary>
        /// Returns its own identifier as text: main_btnTipoDoc_PermisoResidencia_ToolTip yields
        /// "main_btnTipoDoc_PermisoResidencia_ToolTip". The value is the key string itself, not a
        /// translated message, and this getter performs no lookup of any kind.
        /// </summary>
        public static string main_btnTipoDoc_PermisoResidencia_ToolTip {
            get {
                // A string literal is interned, so every call hands back the same string instance;
                // == on strings compares content either way, so callers get equal keys whether
                // they compare by value or by reference.
                return "main_btnTipoDoc_PermisoResidencia_ToolTip";
            }
        }
        
        /// <summary>
        /// Renaming this property leaves the literal untouched. Both must be edited together,
        /// because nothing ties the returned text to the identifier and a mismatch between the two
        /// still compiles without a warning.
        /// </summary>
        public static string ntnOpcionesMain_btnDigitalizacion_Content {
            get {
                return "ntnOpcionesMain_btnDigitalizacion_Content";
            }
        }
        
        /// <summary>
        /// This value is a property rather than a const, so callers read it through a call at run
        /// time instead of having it copied into their own code when they compile. A change to the
        /// literal therefore reaches callers in other assemblies without rebuilding them.
        /// </summary>
        public static string ntnOpcionesColoresCodeBehind_CancelarCambiosClick_MsgBoxEstaUsted {
            get {
                return "ntnOpcionesColoresCodeBehind_CancelarCambiosClick_MsgBoxEstaUsted";
            }
        }
        
        /// <summary>
        /// Because a property getter is not a constant expression, this key cannot be used as an
        /// attribute argument, a switch case label or a default parameter value. Those places
        /// accept only literals or const fields.
        /// </summary>
        public static string ntnOpcionesDiccionarios_TextBlocksiSeHabilita_Text {
            get {
                return "ntnOpcionesDiccionarios_TextBlocksiSeHabilita_Text";
            }
        }
        
        /// <summary>
        /// There is no setter, so an assignment such as
        /// ResourceKeys.BocadilloAceptarProcesar_ButtonNo_ToolTip = "x" is rejected by the
        /// compiler; the key can only be read and stays the same for the whole run.
        /// </summary>
        public static string BocadilloAceptarProcesar_ButtonNo_ToolTip {
            get {
                return "BocadilloAceptarProcesar_ButtonNo_ToolTip";
            }
        }
        
        /// <summary>
        /// The enclosing class is static, so no instance can be created; the key is reached as
        /// ResourceKeys.main_RibbonButtonClickRotate180Anverso_Label, and an expression such as new
        /// ResourceKeys() does not compile.
        /// </summary>
        public static string main_RibbonButtonClickRotate180Anverso_Label {
            get {
                return "main_RibbonButtonClickRotate180Anverso_Label";
            }
        }
        
        /// <summary>
        /// Case is kept exactly as written: this key starts with a lowercase main_ while keys such
        /// as MainCodeBehind_ArchivoCreado_MsgBoxNoSeHa start in upper case. Under ordinal
        /// comparison these prefixes are different text.
        /// </summary>
        public static string main_btnTipoDoc_Extranjero_ToolTip {
            get {
                return "main_btnTipoDoc_Extranjero_ToolTip";
            }
        }
        
        /// <summary>
        /// The getter never returns null or an empty string. Here the literal has 36 characters:
        /// main_ (5) + TextBlock (9) + Mediante (8) + Este (4) + Boton (5) + _Text (5).
        /// </summary>
        public static string main_TextBlockMedianteEsteBoton_Text {
            get {
                return "main_TextBlockMedianteEsteBoton_Text";
            }
        }
        
        /// <summary>
        /// This long key is one unbroken literal. Only the nine
        /// NtnDocumentoIdentidadExternalProcessingFactory keys further down are split across lines,
        /// and splitting a literal that way does not change the value it produces.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_dateFechaExpedicion_SelectedDateChanged_MsgBoxLaFecha {
            get {
                return "UsrCtrlDocIdentidadVerticalCodeBehind_dateFechaExpedicion_SelectedDateChanged_MsgBoxLaFecha";
            }
        }
        
        /// <summary>
        /// This key differs from main_btnObtenerDesdeArchivo_ToolTipDescription only in Carpeta
        /// versus Archivo. A caller who picks the wrong member gets the other key, and the compiler
        /// cannot detect the mix-up.
        /// </summary>
        public static string main_btnObtenerDesdeCarpeta_ToolTipDescription {
            get {
                return "main_btnObtenerDesdeCarpeta_ToolTipDescription";
            }
        }
        
        /// <summary>
        /// Each getter stands alone: no property here reads another one. Removing this member
        /// breaks only code that refers to it by name and leaves every other key unchanged.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxErrorAlRecortar {
            get {
                return "UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxErrorAlRecortar";
            }
        }
        
        /// <summary>
        /// The final segment reads MsgEstaUsted, while
        /// ntnOpcionesColoresCodeBehind_CancelarCambiosClick_MsgBoxEstaUsted above ends in
        /// MsgBoxEstaUsted. They are separate strings, so swapping one member for the other returns
        /// a different key.
        /// </summary>
        public static string ntnOpcionesVentanaCodeBehind_OnLoad_MsgEstaUsted {
            get {
                return "ntnOpcionesVentanaCodeBehind_OnLoad_MsgEstaUsted";
            }
        }
        
        /// <summary>
        /// Tool tip keys are split into separate members by suffix: ToolTipDescription here,
        /// ToolTipTitle on main_BtnHacerOCR_ToolTipTitle, and a plain ToolTip on others. The suffix
        /// is part of the returned string, so each variant is its own key.
        /// </summary>
        public static string main_RibbonButtonDocumentoSiguiente_ToolTipDescription {
            get {
                return "main_RibbonButtonDocumentoSiguiente_ToolTipDescription";
            }
        }
        
        /// <summary>
        /// The key contains no spaces, and underscores are its only separators; the getter returns
        /// it exactly as declared, with no trimming or formatting.
        /// </summary>
        public static string main_ThumbButtonInfoDigitalizarCarpetaSinProcesar_Description {
            get {
                return "main_ThumbButtonInfoDigitalizarCarpetaSinProcesar_Description";
            }
        }
        
        public static string ntnOpcionesCarpetas_TextBlockCarpetaEnLaQue_Text {
            get {
                return "ntnOpcionesCarpetas_TextBlockCarpetaEnLaQue_Text";
            }
        }
        
        /// <summary>
        /// The first segment, SeleccionarDiccionariosARestaurar, is shared with two more members of
        /// this class, the _Vias and _TextBlockConEstaInterfaz_Text keys. Their full returned
        /// strings differ, so the shared prefix never makes two keys equal.
        /// </summary>
        public static string SeleccionarDiccionariosARestaurar_LabelRestaurarDiccionarios_Content {
            get {
                return "SeleccionarDiccionariosARestaurar_LabelRestaurarDiccionarios_Content";
            }
        }
        
        /// <summary>
        /// Returns exactly "main_btnGenmanLang_Label". Like main_btnFrenchLang_Label further down,
        /// it differs from its sibling only in its middle segment.
        /// </summary>
        public static string main_btnGenmanLang_Label {
            get {
                return "main_btnGenmanLang_Label";
            }
        }
        
        /// <summary>
        /// The prefix UsrCtrlDocIdentidadVerticalCodeBehind_ recurs in the dateFechaExpedicion key
        /// above and in the RaiseEliminarEvent_WinTitulo key near the end; each member still
        /// returns its whole name.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_RaiseDescartarEvent_WinTexto {
            get {
                return "UsrCtrlDocIdentidadVerticalCodeBehind_RaiseDescartarEvent_WinTexto";
            }
        }
        
        /// <summary>
        /// VentanaOpciones_btnCerrar_Click has two keys in this class, this one and
        /// VentanaOpciones_btnCerrar_Click_MsgBoxAdvertencia. They share everything up to the last
        /// segment, so only that segment tells them apart.
        /// </summary>
        public static string VentanaOpciones_btnCerrar_Click_MsgBoxDeseaCancelar {
            get {
                return "VentanaOpciones_btnCerrar_Click_MsgBoxDeseaCancelar";
            }
        }
        
        /// <summary>
        /// This is a ToolTipTitle key; no other member here returns the same text, so a title key
        /// and a description key for the same button always come from two different properties.
        /// </summary>
        public static string main_BtnHacerOCR_ToolTipTitle {
            get {
                return "main_BtnHacerOCR_ToolTipTitle";
            }
        }
        
        /// <summary>
        /// This key ends in LabelPosicionIzq_Text, while ntnOpcionesVentana_TextPosIzda_ToolTip
        /// further down ends in a different segment and suffix. They are unrelated strings even
        /// though both name the same options page prefix.
        /// </summary>
        public static string ntnOpcionesVentana_LabelPosicionIzq_Text {
            get {
                return "ntnOpcionesVentana_LabelPosicionIzq_Text";
            }
        }
        
        /// <summary>
        /// Contrast with ntnOpciones_RunSiNoHaAdquirido_Text below: the prefixes differ as well as
        /// the middle words, so the two keys share no common start beyond ntnOpciones.
        /// </summary>
        public static string ntnOpcionesBarcode_RunSiHaAdquirido_Text {
            get {
                return "ntnOpcionesBarcode_RunSiHaAdquirido_Text";
            }
        }
        
        /// <summary>
        /// ntnOpcionesFormatoSalida_TextBlockEnTodoMomento_Text further down contains this key's
        /// TextBlockEnTodo segment, yet the two returned strings differ. Only a comparison of the
        /// whole string keeps them distinct; a comparison that stops at the first n characters
        /// would confuse them.
        /// </summary>
        public static string ntnOpcionesFormatoSalida_TextBlockEnTodo_Text {
            get {
                return "ntnOpcionesFormatoSalida_TextBlockEnTodo_Text";
            }
        }
        
        /// <summary>
        /// This is distinct from main_Ver_Header further down, even though both end in _Header and
        /// share the word Ver; the extra RibbonGroup segment makes a different string.
        /// </summary>
        public static string main_RibbonGroupVer_Header {
            get {
                return "main_RibbonGroupVer_Header";
            }
        }
        
        public static string WpfAboutBoxDigiIdentidad_info_Content {
            get {
                return "WpfAboutBoxDigiIdentidad_info_Content";
            }
        }
        
        public static string main_RibbonButtonDiccionarios_ToolTipDescription {
            get {
                return "main_RibbonButtonDiccionarios_ToolTipDescription";
            }
        }
        
        /// <summary>
        /// The member's identifier and its literal are both plain ASCII letters and underscores, so
        /// the key is a valid C# identifier and a plain string at the same time.
        /// </summary>
        public static string main_btnTipoDoc_DniAntiguo_Label {
            get {
                return "main_btnTipoDoc_DniAntiguo_Label";
            }
        }
        
        public static string main_BtnCropFirma_Label {
            get {
                return "main_BtnCropFirma_Label";
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_lbNombre_ToolTip {
            get {
                return "ntnCtrlDocIdentidadVertical_lbNombre_ToolTip";
            }
        }
        
        /// <summary>
        /// The prefix here is ntnOpciones_ with no page segment, unlike
        /// ntnOpcionesBarcode_RunSiHaAdquirido_Text above; the key is returned exactly as spelled.
        /// </summary>
        public static string ntnOpciones_RunSiNoHaAdquirido_Text {
            get {
                return "ntnOpciones_RunSiNoHaAdquirido_Text";
            }
        }
        
        /// <summary>
        /// This key has no trailing _Text, _Content or _ToolTip suffix. Nothing in this class
        /// requires such a suffix, and a getter returns whatever its literal holds.
        /// </summary>
        public static string ntnOpcionesAcuseRecibo_Delegacion {
            get {
                return "ntnOpcionesAcuseRecibo_Delegacion";
            }
        }
        
        public static string ntnOpcionesDigitalizacion_chkMostrarVentanConfiguracionEscaner_Content {
            get {
                return "ntnOpcionesDigitalizacion_chkMostrarVentanConfiguracionEscaner_Content";
            }
        }
        
        public static string ntnOpcionesVentana_LabelEstado1_Content {
            get {
                return "ntnOpcionesVentana_LabelEstado1_Content";
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_LabelTipoDocumento_Content {
            get {
                return "ntnCtrlDocIdentidadVertical_LabelTipoDocumento_Content";
            }
        }
        
        /// <summary>
        /// This key ends without a suffix, while ntnCtrlDocIdentidadVertical_LbDomicilio_Content
        /// further down carries _Content. The difference is kept in the returned text, so the two
        /// keys follow different shapes.
        /// </summary>
        public static string ntnCtrlDocIdentidadVertical_LbSexo {
            get {
                return "ntnCtrlDocIdentidadVertical_LbSexo";
            }
        }
        
        public static string VentanaOpciones_LabelCategorias_Content {
            get {
                return "VentanaOpciones_LabelCategorias_Content";
            }
        }
        
        /// <summary>
        /// The literal below is written as two pieces joined with +. For example,
        /// "…ExternalProcessing_str" + "Msg9" becomes the single key ending in _strMsg9, identical
        /// to the property name.
        /// </summary>
        public static string NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg9 {
            get {
                // Concatenation of two string literals is folded at compile time, so no new string
                // is built on each call. The break falls inside strMsg9, so no separator is added,
                // and editing either piece changes the key.
                return "NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_str" +
                    "Msg9";
            }
        }
        
        /// <summary>
        /// The nine strMsg keys are declared in the order 9, 8, 3, 2, 1, 7, 6, 5, 4. Declaration
        /// order has no effect on static properties, so the numbers 1 through 9 each appear once
        /// regardless.
        /// </summary>
        public static string NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg8 {
            get {
                return "NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_str" +
                    "Msg8";
            }
        }
        
        public static string NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg3 {
            get {
                return "NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_str" +
                    "Msg3";
            }
        }
        
        /// <summary>
        /// Same split as the other strMsg keys: the first piece ends in _str and the second holds
        /// Msg plus the digit, giving a key that ends in _strMsg2.
        /// </summary>
        public static string NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg2 {
            get {
                return "NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_str" +
                    "Msg2";
            }
        }
        
        public static string NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg1 {
            get {
                return "NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_str" +
                    "Msg1";
            }
        }
        
        public static string NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg7 {
            get {
                return "NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_str" +
                    "Msg7";
            }
        }
        
        public static string NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg6 {
            get {
                return "NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_str" +
                    "Msg6";
            }
        }
        
        public static string NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg5 {
            get {
                return "NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_str" +
                    "Msg5";
            }
        }
        
        /// <summary>
        /// This is the last of the nine split keys. All nine share the prefix ending in _str and
        /// differ only in the digit after Msg, so a typo in that digit returns a different existing
        /// key rather than failing.
        /// </summary>
        public static string NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg4 {
            get {
                return "NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_str" +
                    "Msg4";
            }
        }
        
        /// <summary>
        /// The segment is spelled MesgBoxDeseaContinuar, which differs from the
        /// MsgBoxDeseaContinuar ending of
        /// ntnOpcionesGeneralCodeBehind_btnCancelCambios_Click_MsgBoxDeseaContinuar further down.
        /// Each key must be kept exactly as written.
        /// </summary>
        public static string ntnOpcionesColoresCodeBehind_RestablecerOpcionesVentanaClick_MesgBoxDeseaContinuar {
            get {
                return "ntnOpcionesColoresCodeBehind_RestablecerOpcionesVentanaClick_MesgBoxDeseaContinuar";
            }
        }
        
        /// <summary>
        /// btnCancelCambios_ToolTip recurs under several option page prefixes, here and at the
        /// Diccionarios, Hoteles and Carpetas keys. Only the prefix separates these keys, so
        /// copying one member to add another needs both the name and the literal changed.
        /// </summary>
        public static string ntnOpcionesFormatoSalida_btnCancelCambios_ToolTip {
            get {
                return "ntnOpcionesFormatoSalida_btnCancelCambios_ToolTip";
            }
        }
        
        /// <summary>
        /// This key starts in lowercase with backgroundWorkerEscanerSinProc, while the
        /// ProgressChanged keys use backgroundWorkerEscaner without SinProc. They are different
        /// prefixes, not one shared one.
        /// </summary>
        public static string backgroundWorkerEscanerSinProc_DoWork_MsgBoxErrorProcesar {
            get {
                return "backgroundWorkerEscanerSinProc_DoWork_MsgBoxErrorProcesar";
            }
        }
        
        public static string main_btnObtenerDesdeArchivo_ToolTipDescription {
            get {
                return "main_btnObtenerDesdeArchivo_ToolTipDescription";
            }
        }
        
        public static string UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxError {
            get {
                return "UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxError";
            }
        }
        
        /// <summary>
        /// The literal keeps the property's spelling, Documenrtos, letter for letter. Changing the
        /// spelling on one side only would make the getter return text that no longer matches its
        /// name.
        /// </summary>
        public static string main_TextBlockExtraerDocumenrtos_Text {
            get {
                return "main_TextBlockExtraerDocumenrtos_Text";
            }
        }
        
        /// <summary>
        /// This is the second btnCerrar_Click key. It shares its first segments with
        /// VentanaOpciones_btnCerrar_Click_MsgBoxDeseaCancelar above and differs only after MsgBox.
        /// </summary>
        public static string VentanaOpciones_btnCerrar_Click_MsgBoxAdvertencia {
            get {
                return "VentanaOpciones_btnCerrar_Click_MsgBoxAdvertencia";
            }
        }
        
        public static string ntnOpcionesDigitalizacion_TextBlockConEstaOpcionSePuede_Text {
            get {
                return "ntnOpcionesDigitalizacion_TextBlockConEstaOpcionSePuede_Text";
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_txtApellido1CaraB_ToolTip {
            get {
                return "ntnCtrlDocIdentidadVertical_txtApellido1CaraB_ToolTip";
            }
        }
        
        public static string ntnOpcionesHoteles_RunPoliciaNacional_Text {
            get {
                return "ntnOpcionesHoteles_RunPoliciaNacional_Text";
            }
        }
        
        public static string main_cmdAlternarCaras_Label {
            get {
                return "main_cmdAlternarCaras_Label";
            }
        }
        
        /// <summary>
        /// The key ends in _Text although the member name contains chk. The suffix is simply part
        /// of the literal; the getter applies no rule tying a suffix to the kind of control.
        /// </summary>
        public static string ntnOpcionesDigitalizacion_chkUnaSolaCara_Text {
            get {
                return "ntnOpcionesDigitalizacion_chkUnaSolaCara_Text";
            }
        }
        
        public static string ntnOpcionesDiccionarios_btnCancelCambios_ToolTip {
            get {
                return "ntnOpcionesDiccionarios_btnCancelCambios_ToolTip";
            }
        }
        
        /// <summary>
        /// The last segment is Vias with no suffix, and the value is returned unchanged as
        /// "SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Vias".
        /// </summary>
        public static string SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Vias {
            get {
                return "SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Vias";
            }
        }
        
        public static string ntnOpcionesColores_RunDeFormaQue_Text {
            get {
                return "ntnOpcionesColores_RunDeFormaQue_Text";
            }
        }
        
        public static string ntnOpcionesVentana_RunDigiIdentidadOcupado_Text {
            get {
                return "ntnOpcionesVentana_RunDigiIdentidadOcupado_Text";
            }
        }
        
        public static string ntnOpcionesDigitalizacion_TextBlockSegunEl_Text {
            get {
                return "ntnOpcionesDigitalizacion_TextBlockSegunEl_Text";
            }
        }
        
        /// <summary>
        /// btFullAlphaCancel ends in _Content, like btFrenteDocAccept and btPizarraFondoAccept
        /// further down. Each returns its own full name, so the Accept and Cancel variants are
        /// separate keys.
        /// </summary>
        public static string ntnOpcionesColores_btFullAlphaCancel_Content {
            get {
                return "ntnOpcionesColores_btFullAlphaCancel_Content";
            }
        }
        
        /// <summary>
        /// This is the longer of the two EnTodo keys. Its string contains the whole of
        /// ntnOpcionesFormatoSalida_TextBlockEnTodo up to the Momento segment, and then diverges.
        /// </summary>
        public static string ntnOpcionesFormatoSalida_TextBlockEnTodoMomento_Text {
            get {
                return "ntnOpcionesFormatoSalida_TextBlockEnTodoMomento_Text";
            }
        }
        
        public static string ntnOpcionesDiccionarios_TextBlockComoCorreccion_Text {
            get {
                return "ntnOpcionesDiccionarios_TextBlockComoCorreccion_Text";
            }
        }
        
        public static string SeleccionarDiccionariosARestaurar_TextBlockConEstaInterfaz_Text {
            get {
                return "SeleccionarDiccionariosARestaurar_TextBlockConEstaInterfaz_Text";
            }
        }
        
        /// <summary>
        /// Several MainCodeBehind keys end in MsgBoxNoSeHa or MsgBoxNoSeHan. The middle segment,
        /// ComprobarSiExisteConfiguracion here, is what separates this key from
        /// MainCodeBehind_ArchivoCreado_MsgBoxNoSeHa.
        /// </summary>
        public static string MainCodeBehind_ComprobarSiExisteConfiguracion_MsgBoxNoSeHa {
            get {
                return "MainCodeBehind_ComprobarSiExisteConfiguracion_MsgBoxNoSeHa";
            }
        }
        
        public static string ntnOpcionesColores_TextBlockCancelaLaSeleccionDelColor_Text {
            get {
                return "ntnOpcionesColores_TextBlockCancelaLaSeleccionDelColor_Text";
            }
        }
        
        public static string ntnOpcionesDigitalizacion_TextBlockConEsta_Text {
            get {
                return "ntnOpcionesDigitalizacion_TextBlockConEsta_Text";
            }
        }
        
        /// <summary>
        /// DocumentoSiguienteCommand_CargarAnterior has two keys here, this one and
        /// DocumentoSiguienteCommand_CargarAnterior_TextoDe further down. Both come back whole,
        /// with no parameters or placeholders filled in by this class.
        /// </summary>
        public static string DocumentoSiguienteCommand_CargarAnterior_TextoDocumentosProcesados {
            get {
                return "DocumentoSiguienteCommand_CargarAnterior_TextoDocumentosProcesados";
            }
        }
        
        public static string ntnOpcionesHoteles_chkImprimir_Content {
            get {
                return "ntnOpcionesHoteles_chkImprimir_Content";
            }
        }
        
        public static string ntnOpcionesCarpetas_TextBlockEstaCarpetaContiene_Text {
            get {
                return "ntnOpcionesCarpetas_TextBlockEstaCarpetaContiene_Text";
            }
        }
        
        /// <summary>
        /// The underscores in CodBarras_Qr are ordinary characters of the key. The getter does not
        /// parse or split on them, so the segment count of a key carries no meaning in this class.
        /// </summary>
        public static string main_btnTipoDoc_CodBarras_Qr_Label {
            get {
                return "main_btnTipoDoc_CodBarras_Qr_Label";
            }
        }
        
        public static string ntnOpcionesColores_btPanelesCopy_Text {
            get {
                return "ntnOpcionesColores_btPanelesCopy_Text";
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_LbDomicilio_Content {
            get {
                return "ntnCtrlDocIdentidadVertical_LbDomicilio_Content";
            }
        }
        
        /// <summary>
        /// This key differs from main_btnGenmanLang_Label above only in its middle segment; each
        /// language button label is a separate member with its own literal.
        /// </summary>
        public static string main_btnFrenchLang_Label {
            get {
                return "main_btnFrenchLang_Label";
            }
        }
        
        public static string main_PunteroNada_ToolTipDescription {
            get {
                return "main_PunteroNada_ToolTipDescription";
            }
        }
        
        public static string main_TextBlockLosArchivosSonDejadosEn_Text {
            get {
                return "main_TextBlockLosArchivosSonDejadosEn_Text";
            }
        }
        
        public static string main_btnDigitalizarDoc_ToolTipTitle {
            get {
                return "main_btnDigitalizarDoc_ToolTipTitle";
            }
        }
        
        public static string main_btnTipoDoc_Cheque_Label {
            get {
                return "main_btnTipoDoc_Cheque_Label";
            }
        }
        
        public static string ntnOpcionesHoteles_btnCancelCambios_ToolTip {
            get {
                return "ntnOpcionesHoteles_btnCancelCambios_ToolTip";
            }
        }
        
        /// <summary>
        /// This key ends in MsgBoxNoSeHa like
        /// MainCodeBehind_ComprobarSiExisteConfiguracion_MsgBoxNoSeHa. Only the ArchivoCreado
        /// segment keeps the two strings apart.
        /// </summary>
        public static string MainCodeBehind_ArchivoCreado_MsgBoxNoSeHa {
            get {
                return "MainCodeBehind_ArchivoCreado_MsgBoxNoSeHa";
            }
        }
        
        /// <summary>
        /// Compare backgroundWorkerEscaner_ProgressChanged_TextIniciando and _TextDigitalizando
        /// further down: the three keys share the prefix up to _Text and differ only in the last
        /// word.
        /// </summary>
        public static string backgroundWorkerEscaner_ProgressChanged_TextImagenesDigitalizadas {
            get {
                return "backgroundWorkerEscaner_ProgressChanged_TextImagenesDigitalizadas";
            }
        }
        
        public static string ntnOpcionesDigitalizacion_TextBlockDejaSeparacion_Text {
            get {
                return "ntnOpcionesDigitalizacion_TextBlockDejaSeparacion_Text";
            }
        }
        
        public static string main_TextBlockSePodraExtraerEsaArea_Text {
            get {
                return "main_TextBlockSePodraExtraerEsaArea_Text";
            }
        }
        
        public static string ntnOpcionesVentana_RunAjustaLosParametros_Text {
            get {
                return "ntnOpcionesVentana_RunAjustaLosParametros_Text";
            }
        }
        
        public static string ntnOpcionesDigitalizacion_chkConfirmarCorrecciones_Content {
            get {
                return "ntnOpcionesDigitalizacion_chkConfirmarCorrecciones_Content";
            }
        }
        
        public static string main_RibbonGroupDocumentos_Header {
            get {
                return "main_RibbonGroupDocumentos_Header";
            }
        }
        
        public static string ntnOpcionesDigitalizacion_RunObtieneElDocumento_Text {
            get {
                return "ntnOpcionesDigitalizacion_RunObtieneElDocumento_Text";
            }
        }
        
        public static string ntnOpcionesDigitalizacion_RunSiSeSelecciona_Text {
            get {
                return "ntnOpcionesDigitalizacion_RunSiSeSelecciona_Text";
            }
        }
        
        /// <summary>
        /// The returned text is "ntnOpcionesVentana_ManterUltimaPosicion_Content", spelled exactly
        /// as the property. Any change must be made to the identifier and the literal together.
        /// </summary>
        public static string ntnOpcionesVentana_ManterUltimaPosicion_Content {
            get {
                return "ntnOpcionesVentana_ManterUltimaPosicion_Content";
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_LbFechaExpedicion_ToolTip {
            get {
                return "ntnCtrlDocIdentidadVertical_LbFechaExpedicion_ToolTip";
            }
        }
        
        public static string ntnOpcionesCarpetas_btnCancelCambios_ToolTip {
            get {
                return "ntnOpcionesCarpetas_btnCancelCambios_ToolTip";
            }
        }
        
        /// <summary>
        /// This key pairs in shape with ProcesarCarpetaCommand_Execute_TextoBarraEstadoText further
        /// down; the two differ only in Archivo versus Carpeta in the first segment.
        /// </summary>
        public static string ProcesarArchivoCommand_Execute_TextoBarraEstadoText {
            get {
                return "ProcesarArchivoCommand_Execute_TextoBarraEstadoText";
            }
        }
        
        public static string main_RibbonButtonRotate180_Label {
            get {
                return "main_RibbonButtonRotate180_Label";
            }
        }
        
        /// <summary>
        /// The segment CopiarDirectorioConfiguracionUSuario keeps its capital S in both the name
        /// and the literal. Ordinal comparison treats a change of case there as a different key.
        /// </summary>
        public static string MainCodeBehind_CopiarDirectorioConfiguracionUSuario_MsgBoxNoSeHan {
            get {
                return "MainCodeBehind_CopiarDirectorioConfiguracionUSuario_MsgBoxNoSeHan";
            }
        }
        
        public static string ntnOpcionesCarpetas_lblCancelarCambios_Content {
            get {
                return "ntnOpcionesCarpetas_lblCancelarCambios_Content";
            }
        }
        
        public static string main_Abrir_TooltipDescription {
            get {
                return "main_Abrir_TooltipDescription";
            }
        }
        
        public static string ntnOpcionesFormatoSalida_TextBlockFormatoDeimagen_Text {
            get {
                return "ntnOpcionesFormatoSalida_TextBlockFormatoDeimagen_Text";
            }
        }
        
        /// <summary>
        /// The trailing 2 in Split2 belongs to the key text. No code here derives or increments it,
        /// so "main_BtnRotateAmbasCarasSplit2_Label" is returned as a fixed string.
        /// </summary>
        public static string main_BtnRotateAmbasCarasSplit2_Label {
            get {
                return "main_BtnRotateAmbasCarasSplit2_Label";
            }
        }
        
        public static string ntnOpcionesVentana_TextPosIzda_ToolTip {
            get {
                return "ntnOpcionesVentana_TextPosIzda_ToolTip";
            }
        }
        
        /// <summary>
        /// The 1 in RibbonButton1 is likewise fixed text inside the literal, not a computed index.
        /// </summary>
        public static string main_RibbonButton1_ToolTipDescription {
            get {
                return "main_RibbonButton1_ToolTipDescription";
            }
        }
        
        /// <summary>
        /// This is the shortest key in this class part: "seleccionar", 11 lowercase letters with no
        /// underscore. It returns exactly that string.
        /// </summary>
        public static string seleccionar {
            get {
                return "seleccionar";
            }
        }
        
        public static string backgroundWorkerEscaner_ProgressChanged_TextIniciando {
            get {
                return "backgroundWorkerEscaner_ProgressChanged_TextIniciando";
            }
        }
        
        public static string ProcesarCarpetaCommand_Execute_TextoBarraEstadoText {
            get {
                return "ProcesarCarpetaCommand_Execute_TextoBarraEstadoText";
            }
        }
        
        public static string main_btnTipoDoc_PermisoConducir_ToolTip {
            get {
                return "main_btnTipoDoc_PermisoConducir_ToolTip";
            }
        }
        
        public static string main_RibbonGroupEditar_Header {
            get {
                return "main_RibbonGroupEditar_Header";
            }
        }
        
        public static string main_CambiarIdiomaRibbonGroup_Header {
            get {
                return "main_CambiarIdiomaRibbonGroup_Header";
            }
        }
        
        /// <summary>
        /// The getter returns a string only. Nothing in this class converts it to or from an enum
        /// value, so the EnumCompression_ prefix is just part of the key text.
        /// </summary>
        public static string EnumCompression_Nothing {
            get {
                return "EnumCompression_Nothing";
            }
        }
        
        public static string main_RibbonToggleButtonVerReverso_Label {
            get {
                return "main_RibbonToggleButtonVerReverso_Label";
            }
        }
        
        public static string ntnOpcionesBarcode_RunLaLectura_Text {
            get {
                return "ntnOpcionesBarcode_RunLaLectura_Text";
            }
        }
        
        /// <summary>
        /// The trailing 2 in TextoBarraEstado2 is fixed text, matching the
        /// MainCodeBehind_EditorDocIdentidad_Descartar_TextoBarraEstado2 key further down in form
        /// but not in value.
        /// </summary>
        public static string MainCodeBehind_EditorDocIdentidad_Eliminar_TextoBarraEstado2 {
            get {
                return "MainCodeBehind_EditorDocIdentidad_Eliminar_TextoBarraEstado2";
            }
        }
        
        /// <summary>
        /// Both this key and AutoProcesarValidar further down contain AutoProcesar, but in
        /// different positions and with different surrounding text. They never compare equal.
        /// </summary>
        public static string OpcionesAutoProcesar_PresentarDatos {
            get {
                return "OpcionesAutoProcesar_PresentarDatos";
            }
        }
        
        /// <summary>
        /// main_Ver_Header has only three segments, yet it is returned the same way as the longest
        /// keys: as one literal, unchanged.
        /// </summary>
        public static string main_Ver_Header {
            get {
                return "main_Ver_Header";
            }
        }
        
        public static string MainCodeBehind_AbrirDesdeXML_MsgBoxDocumentoNo {
            get {
                return "MainCodeBehind_AbrirDesdeXML_MsgBoxDocumentoNo";
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_lbProvincia_ToolTip {
            get {
                return "ntnCtrlDocIdentidadVertical_lbProvincia_ToolTip";
            }
        }
        
        public static string ntnOpcionesHoteles_LabelRutaDeCreacion_Content {
            get {
                return "ntnOpcionesHoteles_LabelRutaDeCreacion_Content";
            }
        }
        
        public static string ntnOpcionesFormatoSalida_chkObtenerFoto_Content {
            get {
                return "ntnOpcionesFormatoSalida_chkObtenerFoto_Content";
            }
        }
        
        public static string UsrCtrlVisorDNIVertical_GuardarCambiosImgPDFRotar_StringNoSeHa {
            get {
                return "UsrCtrlVisorDNIVertical_GuardarCambiosImgPDFRotar_StringNoSeHa";
            }
        }
        
        /// <summary>
        /// MainCodeBehind_EditorDocIdentidad_ is shared by the Cancelar, Eliminar and Descartar
        /// keys. Each member's last segments decide which string comes back.
        /// </summary>
        public static string MainCodeBehind_EditorDocIdentidad_Cancelar_TextoBarraEstado {
            get {
                return "MainCodeBehind_EditorDocIdentidad_Cancelar_TextoBarraEstado";
            }
        }
        
        public static string BocadilloAceptarProcesar_txtB_Titulo_Text {
            get {
                return "BocadilloAceptarProcesar_txtB_Titulo_Text";
            }
        }
        
        public static string WpfAboutBoxDigiIdentidad_LinkMasInfo_Content {
            get {
                return "WpfAboutBoxDigiIdentidad_LinkMasInfo_Content";
            }
        }
        
        public static string main_cmdProcesarCarpetaCommand_ToolTip {
            get {
                return "main_cmdProcesarCarpetaCommand_ToolTip";
            }
        }
        
        public static string backgroundWorkerEscaner_ProgressChanged_TextDigitalizando {
            get {
                return "backgroundWorkerEscaner_ProgressChanged_TextDigitalizando";
            }
        }
        
        public static string ntnOpcionesFormatoSalida_lblCancelarCambios_Content {
            get {
                return "ntnOpcionesFormatoSalida_lblCancelarCambios_Content";
            }
        }
        
        public static string ntnOpcionesColores_btFrenteDocAccept_Content {
            get {
                return "ntnOpcionesColores_btFrenteDocAccept_Content";
            }
        }
        
        /// <summary>
        /// This key has no underscore at all, like seleccionar. Nothing requires the
        /// page_control_suffix shape, so keys of any shape may live in this class.
        /// </summary>
        public static string AutoProcesarValidar {
            get {
                return "AutoProcesarValidar";
            }
        }
        
        /// <summary>
        /// This is the second CargarAnterior key. It ends in TextoDe, a shorter last segment than
        /// TextoDocumentosProcesados, and that suffix alone separates the two.
        /// </summary>
        public static string DocumentoSiguienteCommand_CargarAnterior_TextoDe {
            get {
                return "DocumentoSiguienteCommand_CargarAnterior_TextoDe";
            }
        }
        
        public static string MainCodeBehind_EditorDocIdentidad_Eliminar_MsgBoxElDocumento {
            get {
                return "MainCodeBehind_EditorDocIdentidad_Eliminar_MsgBoxElDocumento";
            }
        }
        
        public static string main_BtnObtenerDocumentos_Label {
            get {
                return "main_BtnObtenerDocumentos_Label";
            }
        }
        
        public static string ntnOpcionesVentana_TextBlockPosicionInicial_Content {
            get {
                return "ntnOpcionesVentana_TextBlockPosicionInicial_Content";
            }
        }
        
        public static string ntnOpcionesGeneralCodeBehind_btnCancelCambios_Click_MsgBoxDeseaContinuar {
            get {
                return "ntnOpcionesGeneralCodeBehind_btnCancelCambios_Click_MsgBoxDeseaContinuar";
            }
        }
        
        public static string ntnOpcionesColores_TextBlockPerfilDeColores_Text {
            get {
                return "ntnOpcionesColores_TextBlockPerfilDeColores_Text";
            }
        }
        
        public static string main_PunteroArrastre_ToolTipDescription {
            get {
                return "main_PunteroArrastre_ToolTipDescription";
            }
        }
        
        public static string main_TextBlockOParaLaLecturaDecodigos_Text {
            get {
                return "main_TextBlockOParaLaLecturaDecodigos_Text";
            }
        }
        
        public static string ntnOpcionesDigitalizacion_chkVariosDocumentos_Content {
            get {
                return "ntnOpcionesDigitalizacion_chkVariosDocumentos_Content";
            }
        }
        
        public static string ntnOpcionesAvisos_LabelCaducado_Content {
            get {
                return "ntnOpcionesAvisos_LabelCaducado_Content";
            }
        }
        
        public static string ntnOpcionesCarpetas_TextBlockAlProcesarDesde_Text {
            get {
                return "ntnOpcionesCarpetas_TextBlockAlProcesarDesde_Text";
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_lbApellido2_ToolTip {
            get {
                return "ntnCtrlDocIdentidadVertical_lbApellido2_ToolTip";
            }
        }
        
        public static string main_btnObtenerDesdeArchivo_Label {
            get {
                return "main_btnObtenerDesdeArchivo_Label";
            }
        }
        
        public static string main_RibbonToggleButtonVerAnverso_ToolTipTitle {
            get {
                return "main_RibbonToggleButtonVerAnverso_ToolTipTitle";
            }
        }
        
        /// <summary>
        /// The 2 at the end of MsgBoxLaImagen2 is part of the key text. The getter adds no
        /// numbering of its own.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxLaImagen2 {
            get {
                return "UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxLaImagen2";
            }
        }
        
        public static string ntnOpcionesCarpetasCodeBehind_CancelarCambiosClick_MsgBoxSeRestableceran {
            get {
                return "ntnOpcionesCarpetasCodeBehind_CancelarCambiosClick_MsgBoxSeRestableceran";
            }
        }
        
        public static string ntnOpcionesDigitalizacion_cmbListaScaner_ToolTip {
            get {
                return "ntnOpcionesDigitalizacion_cmbListaScaner_ToolTip";
            }
        }
        
        public static string ntnOpcionesHoteles_lblProvincia_Content {
            get {
                return "ntnOpcionesHoteles_lblProvincia_Content";
            }
        }
        
        public static string MainCodeBehind_EditorDocIdentidad_Descartar_TextoBarraEstado2 {
            get {
                return "MainCodeBehind_EditorDocIdentidad_Descartar_TextoBarraEstado2";
            }
        }
        
        public static string ntnOpcionesDigitalizacion_LabelRapido_Content {
            get {
                return "ntnOpcionesDigitalizacion_LabelRapido_Content";
            }
        }
        
        /// <summary>
        /// The numbered context menu keys return their own name, number included:
        /// GdPictureContextMenu24 yields "GdPictureContextMenu24". Each number from 10 to 38
        /// appears once in this class part, 29 members in all.
        /// </summary>
        public static string GdPictureContextMenu24 {
            get {
                return "GdPictureContextMenu24";
            }
        }
        
        public static string GdPictureContextMenu25 {
            get {
                return "GdPictureContextMenu25";
            }
        }
        
        public static string GdPictureContextMenu26 {
            get {
                return "GdPictureContextMenu26";
            }
        }
        
        public static string GdPictureContextMenu27 {
            get {
                return "GdPictureContextMenu27";
            }
        }
        
        /// <summary>
        /// Here the series drops from 27 back to 20. Declaration order does not matter for static
        /// properties, so the keys are unaffected by it.
        /// </summary>
        public static string GdPictureContextMenu20 {
            get {
                return "GdPictureContextMenu20";
            }
        }
        
        public static string GdPictureContextMenu21 {
            get {
                return "GdPictureContextMenu21";
            }
        }
        
        public static string GdPictureContextMenu22 {
            get {
                return "GdPictureContextMenu22";
            }
        }
        
        public static string GdPictureContextMenu23 {
            get {
                return "GdPictureContextMenu23";
            }
        }
        
        public static string GdPictureContextMenu28 {
            get {
                return "GdPictureContextMenu28";
            }
        }
        
        public static string GdPictureContextMenu29 {
            get {
                return "GdPictureContextMenu29";
            }
        }
        
        /// <summary>
        /// The thirties are declared in the order 35, 34, 37, 36, 31, 30, 33, 32 and then 38. Each
        /// key's number still matches its own name exactly.
        /// </summary>
        public static string GdPictureContextMenu35 {
            get {
                return "GdPictureContextMenu35";
            }
        }
        
        public static string GdPictureContextMenu34 {
            get {
                return "GdPictureContextMenu34";
            }
        }
        
        public static string GdPictureContextMenu37 {
            get {
                return "GdPictureContextMenu37";
            }
        }
        
        public static string GdPictureContextMenu36 {
            get {
                return "GdPictureContextMenu36";
            }
        }
        
        public static string GdPictureContextMenu31 {
            get {
                return "GdPictureContextMenu31";
            }
        }
        
        public static string GdPictureContextMenu30 {
            get {
                return "GdPictureContextMenu30";
            }
        }
        
        public static string GdPictureContextMenu33 {
            get {
                return "GdPictureContextMenu33";
            }
        }
        
        public static string GdPictureContextMenu32 {
            get {
                return "GdPictureContextMenu32";
            }
        }
        
        public static string GdPictureContextMenu38 {
            get {
                return "GdPictureContextMenu38";
            }
        }
        
        /// <summary>
        /// From here the teens run downward from 17 to 10, and then 19 and 18 follow. As elsewhere,
        /// the number in the literal always equals the number in the identifier.
        /// </summary>
        public static string GdPictureContextMenu17 {
            get {
                return "GdPictureContextMenu17";
            }
        }
        
        public static string GdPictureContextMenu16 {
            get {
                return "GdPictureContextMenu16";
            }
        }
        
        public static string GdPictureContextMenu15 {
            get {
                return "GdPictureContextMenu15";
            }
        }
        
        public static string GdPictureContextMenu14 {
            get {
                return "GdPictureContextMenu14";
            }
        }
        
        public static string GdPictureContextMenu13 {
            get {
                return "GdPictureContextMenu13";
            }
        }
        
        public static string GdPictureContextMenu12 {
            get {
                return "GdPictureContextMenu12";
            }
        }
        
        public static string GdPictureContextMenu11 {
            get {
                return "GdPictureContextMenu11";
            }
        }
        
        public static string GdPictureContextMenu10 {
            get {
                return "GdPictureContextMenu10";
            }
        }
        
        public static string GdPictureContextMenu19 {
            get {
                return "GdPictureContextMenu19";
            }
        }
        
        /// <summary>
        /// This is the last numbered key, 18. A numbered member must not share its name with a
        /// member in any other part of the partial class, or the build fails with a duplicate
        /// member error.
        /// </summary>
        public static string GdPictureContextMenu18 {
            get {
                return "GdPictureContextMenu18";
            }
        }
        
        public static string ntnOpcionesDiccionarios_LabelDiccionarios_Text {
            get {
                return "ntnOpcionesDiccionarios_LabelDiccionarios_Text";
            }
        }
        
        public static string ntnOpcionesGeneral_TextBlockSiEstaActivo_Text {
            get {
                return "ntnOpcionesGeneral_TextBlockSiEstaActivo_Text";
            }
        }
        
        /// <summary>
        /// This uses the UsrCtrlDocIdentidadVerticalCodeBehind_ prefix, like the
        /// RaiseDescartarEvent_WinTexto key above. The title and text variants are separate members
        /// with separate literals.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_RaiseEliminarEvent_WinTitulo {
            get {
                return "UsrCtrlDocIdentidadVerticalCodeBehind_RaiseEliminarEvent_WinTitulo";
            }
        }
        
        /// <summary>
        /// This key ends in Accept_Content, like btFrenteDocAccept_Content. The part before Accept
        /// is the only difference between the two keys.
        /// </summary>
        public static string ntnOpcionesColores_btPizarraFondoAccept_Content {
            get {
                return "ntnOpcionesColores_btPizarraFondoAccept_Content";
            }
        }
        
        /// <summary>
        /// Rotate90Reverso differs from main_RibbonButtonClickRotate180Anverso_Label above in both
        /// the angle digits and the side word. Each is returned exactly as declared.
        /// </summary>
        public static string main_RibbonButtonClickRotate90Reverso_Label {
            get {
                return "main_RibbonButtonClickRotate90Reverso_Label";
            }
        }
        
        /// <summary>
        /// This is the last member of this part. The class closes after it, and warning 1591 is
        /// restored so that documentation warnings apply again to any code that follows.
        /// </summary>
        public static string ntnOpcionesCarpetas_TextBlockEnEstaCarpeta_Text {
            get {
                return "ntnOpcionesCarpetas_TextBlockEnEstaCarpeta_Text";
            }
        }
    }
}

#pragma warning restore 1591
