/*
 * Supplies string keys as static read-only properties whose getters each return a literal spelled
 * exactly like the property's own name. A misspelled member name fails at compile time, while a
 * misspelled literal typed elsewhere would not. No state is kept and no call order is needed,
 * because every getter stands alone and returns a fixed literal. The class is partial, so these
 * members share one set of names with the other parts of ResourceKeys. Any member name repeated
 * across parts fails to compile.
 */
namespace Lorvivex.DigiIdentidad.Localization;

public static partial class ResourceKeys
{
#pragma warning disable 1591

    /// <summary>
    /// In every member shown, the name and the returned literal match character for character. A
    /// rename that changes only one of the two makes the key drift from the member name, so both
    /// must change together. Example: this getter returns the 43-character text
    /// ntnOpcionesColores_btnCancelCambios_ToolTip, built from 18 + 1 + 16 + 1 + 7 characters.
    /// </summary>
    public static string ntnOpcionesColores_btnCancelCambios_ToolTip
    {
        // Because this is a getter and not a const, the literal is read at run time from this
        // assembly. Editing it therefore reaches callers in other assemblies without recompiling
        // them. In exchange, the value cannot serve as an attribute argument or a switch case
        // label, since both require compile-time constants.
        get { return "ntnOpcionesColores_btnCancelCambios_ToolTip"; }
    }
    /// <summary>
    /// Members appear in no sorted order. Each getter stands alone, so moving, adding or removing
    /// one changes no other member's result.
    /// </summary>
    public static string ntnOpcionesDigitalizacion_LabelReducida_Content
    {
        // None of these getters returns null or an empty string, because each returns a non-empty
        // literal. Callers need no null check on the key itself.
        get { return "ntnOpcionesDigitalizacion_LabelReducida_Content"; }
    }
    public static string ntnOpcionesCarpetas_ExportarCSV_Content
    {
        get { return "ntnOpcionesCarpetas_ExportarCSV_Content"; }
    }
    /// <summary>
    /// Keys in this group start with a lowercase main segment. Keys such as
    /// Main_backgroundWorker_RunWorkerCompleted_MsgBoxDeseaProcesar start with an uppercase M.
    /// Under an ordinal, case-sensitive comparison, those prefixes are different strings and never
    /// stand in for one another.
    /// </summary>
    public static string main_btnCancelarProcesando_ToolTipTitle
    {
        get { return "main_btnCancelarProcesando_ToolTipTitle"; }
    }
    public static string main_RibbonButtonDiccionarios_toolTipTitle
    {
        get { return "main_RibbonButtonDiccionarios_toolTipTitle"; }
    }
    public static string ntnCtrlDocIdentidadVertical_lbCaducidad_Content
    {
        get { return "ntnCtrlDocIdentidadVertical_lbCaducidad_Content"; }
    }
    public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElFormato
    {
        get { return "UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElFormato"; }
    }
    public static string ntnOpcionesMain_btnCarpetas_Content
    {
        get { return "ntnOpcionesMain_btnCarpetas_Content"; }
    }
    public static string main_RibbonAplicationArchivo_ToolTipTitle
    {
        get { return "main_RibbonAplicationArchivo_ToolTipTitle"; }
    }
    public static string InformacionImagenCargada_BtnAceptar_ToolTip
    {
        get { return "InformacionImagenCargada_BtnAceptar_ToolTip"; }
    }
    /// <summary>
    /// These getters read no shared mutable state. Calling them from a background worker thread
    /// gives the same result as calling them from the UI thread, and concurrent calls need no
    /// locking.
    /// </summary>
    public static string backgroundWorkerEscaner_RunWorkerCompleted_MsgBoxProcesoCancelado
    {
        get { return "backgroundWorkerEscaner_RunWorkerCompleted_MsgBoxProcesoCancelado"; }
    }
    /// <summary>
    /// String literals are interned, so each call returns the same string instance. Repeated reads
    /// of this property allocate nothing new, and reference comparison between two reads of it is
    /// true.
    /// </summary>
    public static string ntnOpcionesVentana_RunManual_Text
    {
        get { return "ntnOpcionesVentana_RunManual_Text"; }
    }
    public static string ProcesarArchivoCommand_Execute_dlgTitle
    {
        get { return "ProcesarArchivoCommand_Execute_dlgTitle"; }
    }
    public static string main_RibbonGroupImagenes_Header
    {
        get { return "main_RibbonGroupImagenes_Header"; }
    }
    public static string backgroundWorkerEscaner_ProgressChanged_TextAbriendo
    {
        get { return "backgroundWorkerEscaner_ProgressChanged_TextAbriendo"; }
    }
    public static string SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Informacion
    {
        get { return "SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Informacion"; }
    }
    public static string UsrCtrlImageInfo_lblResTitle_Content
    {
        get { return "UsrCtrlImageInfo_lblResTitle_Content"; }
    }
    public static string VentanaAvisoLicencia_LabelPuedeIgnorar_Text
    {
        get { return "VentanaAvisoLicencia_LabelPuedeIgnorar_Text"; }
    }
    public static string VentanaOpciones_btnCMC7_Content
    {
        get { return "VentanaOpciones_btnCMC7_Content"; }
    }
    /// <summary>
    /// This key differs from NtnColores_EliminarPerfil_MsgBoxSeHaPodido only by the No inside its
    /// last segment. The two are separate entries, so a caller that reads one property instead of
    /// the other gets a different key.
    /// </summary>
    public static string NtnColores_EliminarPerfil_MsgBoxNoSeHaPodido
    {
        get { return "NtnColores_EliminarPerfil_MsgBoxNoSeHaPodido"; }
    }
    public static string ntnOpcionesDigitalizacion_LabelOrigenPapel_Content
    {
        get { return "ntnOpcionesDigitalizacion_LabelOrigenPapel_Content"; }
    }
    public static string ntnCtrlDocIdentidadVertical_lbNombrePadres_ToolTip
    {
        get { return "ntnCtrlDocIdentidadVertical_lbNombrePadres_ToolTip"; }
    }
    public static string ntnOpcionesDigitalizacion_btnConfigurarEscaner_Click_MsgBoxseRestableceran
    {
        get { return "ntnOpcionesDigitalizacion_btnConfigurarEscaner_Click_MsgBoxseRestableceran"; }
    }
    public static string SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_CiudadesProvincias
    {
        get { return "SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_CiudadesProvincias"; }
    }
    public static string MainCodeBehind_MostrarFormUpdate_MsgBoxElAgente
    {
        get { return "MainCodeBehind_MostrarFormUpdate_MsgBoxElAgente"; }
    }
    public static string WpfAboutBoxDigiIdentidad_Description_programDesc
    {
        get { return "WpfAboutBoxDigiIdentidad_Description_programDesc"; }
    }
    /// <summary>
    /// This key contains no underscore at all. The getter treats it like any other, because nothing
    /// in this class parses, splits or checks the segmented pattern that most neighbouring keys
    /// follow.
    /// </summary>
    public static string AutoProcesarMovidos
    {
        get { return "AutoProcesarMovidos"; }
    }
    public static string MainCodeBehind_CerrarDocumento_MsgBoxLosCambios
    {
        get { return "MainCodeBehind_CerrarDocumento_MsgBoxLosCambios"; }
    }
    public static string ntnCtrlDocIdentidadVertical_lbLocalidad_Content
    {
        get { return "ntnCtrlDocIdentidadVertical_lbLocalidad_Content"; }
    }
    public static string ntnCtrlDocIdentidadVertical_LabelObservaciones_Content
    {
        get { return "ntnCtrlDocIdentidadVertical_LabelObservaciones_Content"; }
    }
    public static string MainCodeBehind_digitalizarCarpetaSinProcesar_MsgBoxProceso
    {
        get { return "MainCodeBehind_digitalizarCarpetaSinProcesar_MsgBoxProceso"; }
    }
    public static string MainCodeBehind_EditorDocIdentidad_Descartar_MsgBoxEsteDocumento
    {
        get { return "MainCodeBehind_EditorDocIdentidad_Descartar_MsgBoxEsteDocumento"; }
    }
    public static string ntnOpcionesColores_TextBlockAsignaEstaZonaElColor_Name
    {
        get { return "ntnOpcionesColores_TextBlockAsignaEstaZonaElColor_Name"; }
    }
    /// <summary>
    /// Example: main_Enderezar_Header returns 21 characters, made of 4 + 1 + 9 + 1 + 6 across three
    /// segments and two underscores. The segment count has no effect on how the getter behaves.
    /// </summary>
    public static string main_Enderezar_Header
    {
        get { return "main_Enderezar_Header"; }
    }
    public static string ntnOpcionesDiccionarios_RunTrateDe_Text
    {
        get { return "ntnOpcionesDiccionarios_RunTrateDe_Text"; }
    }
    public static string main_BtnObtenerTipoDOCSplit_ToolTipTitle
    {
        get { return "main_BtnObtenerTipoDOCSplit_ToolTipTitle"; }
    }
    public static string Main_backgroundWorker_RunWorkerCompleted_MsgBoxDeseaProcesar
    {
        get { return "Main_backgroundWorker_RunWorkerCompleted_MsgBoxDeseaProcesar"; }
    }
    public static string VentanaAvisoLicencia_NoVolverAMostrar_Content
    {
        get { return "VentanaAvisoLicencia_NoVolverAMostrar_Content"; }
    }
    public static string main_btnTipoDoc_Extranjero_Label
    {
        get { return "main_btnTipoDoc_Extranjero_Label"; }
    }
    public static string ProcesarCarpetaCommand_Execute_MsgBoxDeseaContinuar
    {
        get { return "ProcesarCarpetaCommand_Execute_MsgBoxDeseaContinuar"; }
    }
    public static string ntnOpcionesColor_TextBlockCancelaLaSeleccionDelColorPara_Text
    {
        get { return "ntnOpcionesColor_TextBlockCancelaLaSeleccionDelColorPara_Text"; }
    }
    public static string ntnOpcionesHoteles_lblMunicipo_Content
    {
        get { return "ntnOpcionesHoteles_lblMunicipo_Content"; }
    }
    public static string VentanaOpciones_btnDigitalizacion_Content
    {
        get { return "VentanaOpciones_btnDigitalizacion_Content"; }
    }
    public static string ntnOpcionesDigitalizacion_TextBlockRestardoDelEscaner_Text
    {
        get { return "ntnOpcionesDigitalizacion_TextBlockRestardoDelEscaner_Text"; }
    }
    public static string ntnOpcionesDiccionarios_TextBlockSolicitaInformacion_Text
    {
        get { return "ntnOpcionesDiccionarios_TextBlockSolicitaInformacion_Text"; }
    }
    public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_DebeSolucionar
    {
        get { return "UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_DebeSolucionar"; }
    }
    /// <summary>
    /// Example: reading ResourceKeys.main_Recortar_Header yields the 20-character text
    /// main_Recortar_Header, made of 4 + 1 + 8 + 1 + 6 characters. The result is the key text
    /// itself, not any display wording.
    /// </summary>
    public static string main_Recortar_Header
    {
        get { return "main_Recortar_Header"; }
    }
    public static string ntnOpcionesDiccionariosCodeBehind_btnLimpiarDicionarios_MouseEnter_lblDescartarContent
    {
        get { return "ntnOpcionesDiccionariosCodeBehind_btnLimpiarDicionarios_MouseEnter_lblDescartarContent"; }
    }
    public static string ntnOpcionesDigitalizacion_btnConfigurarEscaner_Click_MsgBoxNoseHaPodido
    {
        get { return "ntnOpcionesDigitalizacion_btnConfigurarEscaner_Click_MsgBoxNoseHaPodido"; }
    }
    /// <summary>
    /// Lowercase, underscore-joined keys such as this one, recortar_anverso_reverso and
    /// extraer_foto_firma follow the same rule as the rest. The returned literal is the member name
    /// verbatim, lowercase letters included.
    /// </summary>
    public static string leer_datos_ocr
    {
        get { return "leer_datos_ocr"; }
    }
    public static string ntnOpcionesDigitalizacion_RunCamaplanaManual_Text
    {
        get { return "ntnOpcionesDigitalizacion_RunCamaplanaManual_Text"; }
    }
    public static string recortar_anverso_reverso
    {
        get { return "recortar_anverso_reverso"; }
    }
    /// <summary>
    /// This key and EnumCompression_Medium differ only in their last segment. Reading the property
    /// picks a key by member. Code that instead builds EnumCompression_ plus a value name gets the
    /// same text only when that name is spelled High with the same casing.
    /// </summary>
    public static string EnumCompression_High
    {
        get { return "EnumCompression_High"; }
    }
    public static string ntnOpcionesBarcode_RunUnTiempo_Text
    {
        get { return "ntnOpcionesBarcode_RunUnTiempo_Text"; }
    }
    public static string ntnOpcionesGeneral_chkMostrarTodosLosCampos_ToolTip
    {
        get { return "ntnOpcionesGeneral_chkMostrarTodosLosCampos_ToolTip"; }
    }
    public static string ntnOpcionesColores_TextBlockPegaYsoluciona_Text
    {
        get { return "ntnOpcionesColores_TextBlockPegaYsoluciona_Text"; }
    }
    public static string ntnOpcionesFormatoSalida_chkObtenerFirma_Content
    {
        get { return "ntnOpcionesFormatoSalida_chkObtenerFirma_Content"; }
    }
    public static string ntnOpcionesMain_btnColorTerapia_Content
    {
        get { return "ntnOpcionesMain_btnColorTerapia_Content"; }
    }
    public static string main_PrintAll_Header
    {
        get { return "main_PrintAll_Header"; }
    }
    public static string InformacionImagenCargada_lblDimsTitle2_Content
    {
        get { return "InformacionImagenCargada_lblDimsTitle2_Content"; }
    }
    public static string backgroundWorkerEscaner_ProgressChanged_TextImagenes
    {
        get { return "backgroundWorkerEscaner_ProgressChanged_TextImagenes"; }
    }
    public static string SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Apellidos
    {
        get { return "SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Apellidos"; }
    }
    public static string ntnOpcionesDiccionariosCodeBehind_CancelarCambios_Click_MsgBoxSeRestableceran
    {
        get { return "ntnOpcionesDiccionariosCodeBehind_CancelarCambios_Click_MsgBoxSeRestableceran"; }
    }
    public static string ntnOpcionesColoresCodeBehind_btEliminarPerfilColores_MsgBoxPerfilNo
    {
        get { return "ntnOpcionesColoresCodeBehind_btEliminarPerfilColores_MsgBoxPerfilNo"; }
    }
    public static string backgroundWorkerEscaner_ProgressChanged_TextProcesando
    {
        get { return "backgroundWorkerEscaner_ProgressChanged_TextProcesando"; }
    }
    public static string main_BtnEliminarAreaSeleccionada_Reverso_Label
    {
        get { return "main_BtnEliminarAreaSeleccionada_Reverso_Label"; }
    }
    public static string UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxSinArea
    {
        get { return "UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxSinArea"; }
    }
    public static string main_BtnRotateReverso_ToolTipTitle
    {
        get { return "main_BtnRotateReverso_ToolTipTitle"; }
    }
    /// <summary>
    /// The class sets no length limit on keys. This one is 99 characters: 37 + 1 + 19 + 1 + 19 + 1
    /// + 21 across four segments and three underscores. The getter returns all of it unchanged.
    /// </summary>
    public static string UsrCtrlDocIdentidadVerticalCodeBehind_dateFechaExpedicion_SelectedDateChanged_MsgBoxFechaExpedicion
    {
        get { return "UsrCtrlDocIdentidadVerticalCodeBehind_dateFechaExpedicion_SelectedDateChanged_MsgBoxFechaExpedicion"; }
    }
    public static string ntnOpcionesVentana_LabelPosicionArriba_Text
    {
        get { return "ntnOpcionesVentana_LabelPosicionArriba_Text"; }
    }
    /// <summary>
    /// The trailing digit 1 is part of the key, so this text equals no key that lacks the digit or
    /// ends in another digit.
    /// </summary>
    public static string backgroundWorkerEscanerSinProc_ProgressChanged_TextoBarraEstadoTextDigitalizando1
    {
        get { return "backgroundWorkerEscanerSinProc_ProgressChanged_TextoBarraEstadoTextDigitalizando1"; }
    }
    public static string InformacionImagenCargada_lblPathTitle2_Content
    {
        get { return "InformacionImagenCargada_lblPathTitle2_Content"; }
    }
    public static string ntnOpcionesColores_btPizarraFondoPaste_Content
    {
        get { return "ntnOpcionesColores_btPizarraFondoPaste_Content"; }
    }
    public static string ntnOpcionesFormatoSalida_TextBlockAislaLa_Text
    {
        get { return "ntnOpcionesFormatoSalida_TextBlockAislaLa_Text"; }
    }
    public static string ModOpcionesCarpetas_RutaCarpetasImagenesSinProcesar_MsgBoxSolucione
    {
        get { return "ModOpcionesCarpetas_RutaCarpetasImagenesSinProcesar_MsgBoxSolucione"; }
    }
    public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElLugar
    {
        get { return "UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElLugar"; }
    }
    public static string MainCodeBehind_EditorDocIdentidad_Cancelar_MsgBoxSePerderan
    {
        get { return "MainCodeBehind_EditorDocIdentidad_Cancelar_MsgBoxSePerderan"; }
    }
    public static string ntnOpcionesColores_TextBlockCopiaColorSeleccionado_Text
    {
        get { return "ntnOpcionesColores_TextBlockCopiaColorSeleccionado_Text"; }
    }
    public static string ntnOpcionesColores_GroupBoxCintaMenus_Text
    {
        get { return "ntnOpcionesColores_GroupBoxCintaMenus_Text"; }
    }
    public static string VentanaAvisoLicencia_LabelPongaseEnContacto_Content
    {
        get { return "VentanaAvisoLicencia_LabelPongaseEnContacto_Content"; }
    }
    public static string ntnOpcionesDigitalizacion_TextBlockConEstaOpcion_Text
    {
        get { return "ntnOpcionesDigitalizacion_TextBlockConEstaOpcion_Text"; }
    }
    public static string UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxNoHaSeleccionado
    {
        get { return "UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxNoHaSeleccionado"; }
    }
    public static string ntnOpcionesColoresCodeBehind_btCargarPerfilColoresClick_MesgBoxPerfilNo
    {
        get { return "ntnOpcionesColoresCodeBehind_btCargarPerfilColoresClick_MesgBoxPerfilNo"; }
    }
    public static string ntnOpcionesColores_TextBlockguardaLasSelecciones_Text
    {
        get { return "ntnOpcionesColores_TextBlockguardaLasSelecciones_Text"; }
    }
    public static string ntnOpcionesCarpetas_LabelDatos_Content
    {
        get { return "ntnOpcionesCarpetas_LabelDatos_Content"; }
    }
    public static string main_BtnHacerOCR2_ToolTipTitle
    {
        get { return "main_BtnHacerOCR2_ToolTipTitle"; }
    }
    /// <summary>
    /// This key has only two segments. A reader that expects a fixed number of underscore-separated
    /// parts would not fit every member here, because the counts range from zero underscores
    /// upward.
    /// </summary>
    public static string ntnOpcionesDigitalizacion_Intercalar
    {
        get { return "ntnOpcionesDigitalizacion_Intercalar"; }
    }
    public static string main_BtnAutodetectarAreas_ToolTipDescription
    {
        get { return "main_BtnAutodetectarAreas_ToolTipDescription"; }
    }
    public static string ntnOpcionesDigitalizacion_RunAlimentadorDeFoliosEsta_Text
    {
        get { return "ntnOpcionesDigitalizacion_RunAlimentadorDeFoliosEsta_Text"; }
    }
    public static string AlternarCarasCommand_Execute_msgBoxElDocumento
    {
        get { return "AlternarCarasCommand_Execute_msgBoxElDocumento"; }
    }
    public static string UsrCtrlVisorDNIVertical_RecopilarInformacionImagen_resEscalaColor
    {
        get { return "UsrCtrlVisorDNIVertical_RecopilarInformacionImagen_resEscalaColor"; }
    }
    public static string main_RibbonButtonSiguiente_ToolTipDescription
    {
        get { return "main_RibbonButtonSiguiente_ToolTipDescription"; }
    }
    public static string ntnOpcionesCMC7_LabelLecturaCmc7_Content
    {
        get { return "ntnOpcionesCMC7_LabelLecturaCmc7_Content"; }
    }
    public static string ntnOpcionesMain_BtnAceptar_ToolTip
    {
        get { return "ntnOpcionesMain_BtnAceptar_ToolTip"; }
    }
    public static string main_RibbonAplicationArchivo_Label
    {
        get { return "main_RibbonAplicationArchivo_Label"; }
    }
    /// <summary>
    /// Four segments here, ending in Automatico. The getter does not interpret the segment that
    /// names a combo entry; it returns the literal as is.
    /// </summary>
    public static string ntnOpcionesDigitalizacion_ComboOrigenPapel_Automatico
    {
        get { return "ntnOpcionesDigitalizacion_ComboOrigenPapel_Automatico"; }
    }
    public static string ntnOpcionesHoteles_LabelContador_Content
    {
        get { return "ntnOpcionesHoteles_LabelContador_Content"; }
    }
    public static string main_RibbonButtonUpdate_Label
    {
        get { return "main_RibbonButtonUpdate_Label"; }
    }
    public static string UsrCtrlVisorDNIVertical_ObtenerDocumentos_MsgBoxErrorNumeroAreas
    {
        get { return "UsrCtrlVisorDNIVertical_ObtenerDocumentos_MsgBoxErrorNumeroAreas"; }
    }
    public static string main_BtnAutodetectarAreas_Label
    {
        get { return "main_BtnAutodetectarAreas_Label"; }
    }
    public static string SeleccionarDiccionariosARestaurar_BtnDeselecTodo_ToolTip
    {
        get { return "SeleccionarDiccionariosARestaurar_BtnDeselecTodo_ToolTip"; }
    }
    public static string ntnOpcionesDigitalizacion_TextBlockConfigurar_Text
    {
        get { return "ntnOpcionesDigitalizacion_TextBlockConfigurar_Text"; }
    }
    public static string main_RibbonButtonClickRotate180Reverso_Label
    {
        get { return "main_RibbonButtonClickRotate180Reverso_Label"; }
    }
    public static string ntnOpcionesVentanaCodeBehind_String_MsgDeseaContinuar
    {
        get { return "ntnOpcionesVentanaCodeBehind_String_MsgDeseaContinuar"; }
    }
    public static string main_BtnEnderezar_Anverso_Label
    {
        get { return "main_BtnEnderezar_Anverso_Label"; }
    }
    public static string extraer_foto_firma
    {
        get { return "extraer_foto_firma"; }
    }
    public static string main_RibbonToggleButtonVerDosCaras_ToolTipTitle
    {
        get { return "main_RibbonToggleButtonVerDosCaras_ToolTipTitle"; }
    }
    public static string ntnOpcionesAcuseRecibo_NoLicencia
    {
        get { return "ntnOpcionesAcuseRecibo_NoLicencia"; }
    }
    /// <summary>
    /// Letters and digits mix within one segment, as in PDF417. Both the identifier and the literal
    /// keep this exact spelling and casing, so an ordinal match needs PDF417 written the same way.
    /// </summary>
    public static string main_btnTipoDoc_CodBarras_PDF417_Label
    {
        get { return "main_btnTipoDoc_CodBarras_PDF417_Label"; }
    }
    public static string main_ThumbButtonInfoProcesarDesdeEscaner_Description
    {
        get { return "main_ThumbButtonInfoProcesarDesdeEscaner_Description"; }
    }
    public static string MainCodeBehind_EditorDocIdentidad_Aceptar_TextoBarraEstado2
    {
        get { return "MainCodeBehind_EditorDocIdentidad_Aceptar_TextoBarraEstado2"; }
    }
    public static string ntnOpcionesAcuseRecibo_SiLicencia
    {
        get { return "ntnOpcionesAcuseRecibo_SiLicencia"; }
    }
    public static string main_btnTipoDoc_PermisoResidencia_Label
    {
        get { return "main_btnTipoDoc_PermisoResidencia_Label"; }
    }
    public static string ntnOpciones_RunParaActivar_Text
    {
        get { return "ntnOpciones_RunParaActivar_Text"; }
    }
    /// <summary>
    /// This is the second of the two EnumCompression keys in this part. Like its neighbour, its
    /// value does not depend on any enum at run time; it is a fixed literal.
    /// </summary>
    public static string EnumCompression_Medium
    {
        get { return "EnumCompression_Medium"; }
    }
    /// <summary>
    /// The keys ending in 2 and in 1 are separate entries, because the trailing digit belongs to
    /// the text. They never resolve to the same key. Listing 2 before 1 in the class has no effect
    /// on either.
    /// </summary>
    public static string MainCodeBehind_EditorDocIdentidad_CambioDeDocumento_MsgBoxHacambiado2
    {
        get { return "MainCodeBehind_EditorDocIdentidad_CambioDeDocumento_MsgBoxHacambiado2"; }
    }
    public static string MainCodeBehind_EditorDocIdentidad_CambioDeDocumento_MsgBoxHacambiado1
    {
        get { return "MainCodeBehind_EditorDocIdentidad_CambioDeDocumento_MsgBoxHacambiado1"; }
    }
    public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_LaProvincia
    {
        get { return "UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_LaProvincia"; }
    }
    public static string ntnOpcionesHoteles_LabelNombreDel_Content
    {
        get { return "ntnOpcionesHoteles_LabelNombreDel_Content"; }
    }
    public static string main_TextBlockMedianteEsteBotonSiSe_Text
    {
        get { return "main_TextBlockMedianteEsteBotonSiSe_Text"; }
    }
    public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElPrimer
    {
        get { return "UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElPrimer"; }
    }
    public static string ntnOpcionesBarcode_RunEspecificoParaEsta_Text
    {
        get { return "ntnOpcionesBarcode_RunEspecificoParaEsta_Text"; }
    }
    public static string ntnOpcionesColores_btGuardarPerfilColores_Content
    {
        get { return "ntnOpcionesColores_btGuardarPerfilColores_Content"; }
    }
    public static string ntnOpcionesColores_TextBlockAsignaEsta_Text
    {
        get { return "ntnOpcionesColores_TextBlockAsignaEsta_Text"; }
    }
    public static string ntnOpcionesColores_CancelarCambios_ToolTip
    {
        get { return "ntnOpcionesColores_CancelarCambios_ToolTip"; }
    }
    public static string ntnOpcionesGeneral_TextBlockMostrarAnimaciones_Text
    {
        get { return "ntnOpcionesGeneral_TextBlockMostrarAnimaciones_Text"; }
    }
    public static string backgroundWorkerEscanerSinProc_DoWork_MsgBoxProcesarDesde
    {
        get { return "backgroundWorkerEscanerSinProc_DoWork_MsgBoxProcesarDesde"; }
    }
    public static string ntnOpcionesColores_btFondoDocFinalPaste_Content
    {
        get { return "ntnOpcionesColores_btFondoDocFinalPaste_Content"; }
    }
    public static string ntnOpcionesCarpetas_LabelSinProcesar_Content
    {
        get { return "ntnOpcionesCarpetas_LabelSinProcesar_Content"; }
    }
    public static string ntnOpcionesCMC7_RunCheques_Text
    {
        get { return "ntnOpcionesCMC7_RunCheques_Text"; }
    }
    public static string Main_backgroundWorker_RunWorkerCompleted_MsgBoxProcesadoReaLizado
    {
        get { return "Main_backgroundWorker_RunWorkerCompleted_MsgBoxProcesadoReaLizado"; }
    }
    public static string main_BtnEliminarAreas_Reverso_ToolTipDescription
    {
        get { return "main_BtnEliminarAreas_Reverso_ToolTipDescription"; }
    }
    public static string DigitalizarSinProcesarCommand_Execute_msgBoxNoEs
    {
        get { return "DigitalizarSinProcesarCommand_Execute_msgBoxNoEs"; }
    }
    public static string NtnColores_EliminarPerfil_MsgBoxSeHaPodido
    {
        get { return "NtnColores_EliminarPerfil_MsgBoxSeHaPodido"; }
    }
    public static string InformacionImagenCargada_lblDimsTitle_Content
    {
        get { return "InformacionImagenCargada_lblDimsTitle_Content"; }
    }
    public static string backgroundWorkerEscanerSinProc_DoWork_MsgBoxProcesoCancelado
    {
        get { return "backgroundWorkerEscanerSinProc_DoWork_MsgBoxProcesoCancelado"; }
    }
    /// <summary>
    /// The second segment here is written with a lowercase o, unlike
    /// ntnOpcionesVentana_RunManual_Text. Under an ordinal, case-sensitive comparison, this key
    /// matches only the lowercase spelling returned here.
    /// </summary>
    public static string ntnopcionesVentana_MinimizarRibbon_Content
    {
        get { return "ntnopcionesVentana_MinimizarRibbon_Content"; }
    }
    public static string main_cmdAlternarCaras2_ToolTipDescription
    {
        get { return "main_cmdAlternarCaras2_ToolTipDescription"; }
    }
    public static string ntnOpcionesCarpetas_TextBlockSiSeTilda_Text
    {
        get { return "ntnOpcionesCarpetas_TextBlockSiSeTilda_Text"; }
    }
    public static string ntnOpcionesDigitalizacion_TextBlockPermiteRegular_Text
    {
        get { return "ntnOpcionesDigitalizacion_TextBlockPermiteRegular_Text"; }
    }
    public static string MainCodeBehind_CmbPerfiles_SelectionChanged_MsgBoxPerfil
    {
        get { return "MainCodeBehind_CmbPerfiles_SelectionChanged_MsgBoxPerfil"; }
    }
    public static string ntnCtrlDocIdentidadVertical_LabelNumeroDi_Content
    {
        get { return "ntnCtrlDocIdentidadVertical_LabelNumeroDi_Content"; }
    }
    public static string main_BtnCropAmbas_Label
    {
        get { return "main_BtnCropAmbas_Label"; }
    }
    public static string UsrCtrlDocIdentidadVerticalCodeBehind_EntradaCreadaoNoActivada_MsgBoxPorFavor
    {
        get { return "UsrCtrlDocIdentidadVerticalCodeBehind_EntradaCreadaoNoActivada_MsgBoxPorFavor"; }
    }
    public static string ntnCtrlDocIdentidadVertical_lbNacion_ToolTip
    {
        get { return "ntnCtrlDocIdentidadVertical_lbNacion_ToolTip"; }
    }
    public static string ConfirmarAgregarDiccionarios_DataGridTextColumnHeaderCorreccion2_Header
    {
        get { return "ConfirmarAgregarDiccionarios_DataGridTextColumnHeaderCorreccion2_Header"; }
    }
    public static string ntnOpcionesDigitalizacion_LabelExcelente_Content
    {
        get { return "ntnOpcionesDigitalizacion_LabelExcelente_Content"; }
    }
    public static string ntnOpcionesColores_TextBlockCopiaElColorSeleccionadoCon_Text
    {
        get { return "ntnOpcionesColores_TextBlockCopiaElColorSeleccionadoCon_Text"; }
    }
    public static string UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxLaImagen
    {
        get { return "UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxLaImagen"; }
    }
    public static string ntnOpcionesColores_TextBlockCancelaLaSeleccion_Text
    {
        get { return "ntnOpcionesColores_TextBlockCancelaLaSeleccion_Text"; }
    }
    public static string ConfirmarAgregarDiccionarios_BtnDeselecTodo_ToolTip
    {
        get { return "ConfirmarAgregarDiccionarios_BtnDeselecTodo_ToolTip"; }
    }
    public static string ntnOpcionesDigitalizacion_TextBlockPulseEste_Text
    {
        get { return "ntnOpcionesDigitalizacion_TextBlockPulseEste_Text"; }
    }
    public static string VentanaOpciones_btnCerrar_Click_MsgBoxParaQueLa
    {
        get { return "VentanaOpciones_btnCerrar_Click_MsgBoxParaQueLa"; }
    }
    public static string ntnOpcionesAvisos_LabelElDocumento_Content
    {
        get { return "ntnOpcionesAvisos_LabelElDocumento_Content"; }
    }
    public static string NtnColores_ObtenerListaPerfiles_MsgBoxErrorAlObtener
    {
        get { return "NtnColores_ObtenerListaPerfiles_MsgBoxErrorAlObtener"; }
    }
    /// <summary>
    /// A segment may begin with a digit, as 1D does here, because only the first character of the
    /// whole C# identifier must not be a digit. The literal copies the segment unchanged.
    /// </summary>
    public static string main_btnTipoDoc_CodBarras_1D_Label
    {
        get { return "main_btnTipoDoc_CodBarras_1D_Label"; }
    }
    public static string ntnOpcionesColores_btFondoMiniAccept_Content
    {
        get { return "ntnOpcionesColores_btFondoMiniAccept_Content"; }
    }
    /// <summary>
    /// The member name and the literal both contain the non-ASCII character ó, which C# allows in
    /// identifiers. For an ordinal match, a store listing this key must hold the same precomposed
    /// character, because a plain o, or an o followed by a combining accent, compares as different
    /// text.
    /// </summary>
    public static string ntnOpcionesDigitalizacion_labelDigitalización_Content
    {
        get { return "ntnOpcionesDigitalizacion_labelDigitalización_Content"; }
    }
    public static string main_btnTipoDoc_CodBarras_DataMatrix_ToolTip
    {
        get { return "main_btnTipoDoc_CodBarras_DataMatrix_ToolTip"; }
    }
    public static string UsrCtrlImageInfo_BtnAceptar_lblPathTitle2
    {
        get { return "UsrCtrlImageInfo_BtnAceptar_lblPathTitle2"; }
    }
    public static string UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxSinAreaSeleccionada
    {
        get { return "UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxSinAreaSeleccionada"; }
    }
    public static string ntnOpcionesColores_TextBlockAsignaAesta_Text
    {
        get { return "ntnOpcionesColores_TextBlockAsignaAesta_Text"; }
    }
    public static string UsrCtrlVisorDNIVertical_GuardarCambiosImgPDFRotar_StringOperacionNoCompletada
    {
        get { return "UsrCtrlVisorDNIVertical_GuardarCambiosImgPDFRotar_StringOperacionNoCompletada"; }
    }
    public static string main_BtnRecortar_ToolTipTitle
    {
        get { return "main_BtnRecortar_ToolTipTitle"; }
    }
    /// <summary>
    /// Keys of this three-segment form with their own prefix obey the same invariant as the longer
    /// ones: the literal is the property name verbatim.
    /// </summary>
    public static string WinSel_Acuse_Recibo
    {
        get { return "WinSel_Acuse_Recibo"; }
    }
    public static string main_cmdOpenDocumentCommand_ToolTip
    {
        get { return "main_cmdOpenDocumentCommand_ToolTip"; }
    }
    public static string main_BtnEliminarAreaSeleccionada_Anverso_Label
    {
        get { return "main_BtnEliminarAreaSeleccionada_Anverso_Label"; }
    }
    public static string main_RibbonButtonAnterior_ToolTipDescription
    {
        get { return "main_RibbonButtonAnterior_ToolTipDescription"; }
    }
    public static string main_RibbonToggleButtonVerDosCaras_Label
    {
        get { return "main_RibbonToggleButtonVerDosCaras_Label"; }
    }
    public static string ntnOpcionesMain_LabelCategorias_Content
    {
        get { return "ntnOpcionesMain_LabelCategorias_Content"; }
    }
    public static string Main_backgroundWorker_ProgressChanged_TextoBarraEstadoText
    {
        // As with every key above, the getter performs no lookup, formatting or translation. What
        // it yields is the key text itself, identical to the member name, not any text meant for
        // display.
        get { return "Main_backgroundWorker_ProgressChanged_TextoBarraEstadoText"; }
    }

#pragma warning restore 1591
}
