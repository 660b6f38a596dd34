/*
 * Supplies resource key strings through static read-only properties, each returning a string
 * literal identical to its own name. Callers reach a key through a member the compiler checks, not
 * through a hand-typed string. The class is static and partial, so these members merge with any
 * declared in other parts of ResourceKeys into one type. No part holds mutable state or needs a
 * particular order of calls. Each getter runs on every access and returns an interned literal, so
 * reading a key allocates nothing and never yields null.
 */
using System.Windows;
using WPFLocalizeExtension.Engine;

namespace Lorvivex.DigiIdentidad.Localization;
public static partial class ResourceKeys
{
	/// <summary>
	/// Name and value match character for character throughout this class, including unusual casing
	/// such as the uppercase O in MsgBOx here. That equality is the one rule every member keeps, so
	/// anyone adding a key must copy the property name into the literal exactly, casing included.
	/// </summary>
	public static string Main_backgroundWorkerEscaner_DoWork_MsgBOxProcesoCancelado {
		// There is no setter and no backing field, so the key cannot be reassigned at run time.
		// The getter has no branches and reads no culture or thread state, so it returns the same
		// literal on every call.
		get { return "Main_backgroundWorkerEscaner_DoWork_MsgBOxProcesoCancelado"; }
	}

	/// <summary>
	/// The value is written out as a literal, not produced with nameof, so renaming the property
	/// alone leaves the old text in place. A rename must update both, or this member will return a
	/// string that no longer matches its own name.
	/// </summary>
	public static string ntnOpcionesDiccionarios_TextBlockNoMostrarInformacion_Text {
		get { return "ntnOpcionesDiccionarios_TextBlockNoMostrarInformacion_Text"; }
	}

	public static string ntnOpcionesDigitalizacion_btnConfigurarEscaner_Click_MsgBoxEstaUsted {
		get { return "ntnOpcionesDigitalizacion_btnConfigurarEscaner_Click_MsgBoxEstaUsted"; }
	}

	public static string main_btnObtenerDesdeEscaner_ToolTipTitle {
		get { return "main_btnObtenerDesdeEscaner_ToolTipTitle"; }
	}

	public static string ntnOpcionesCarpetas_RunEspecificoPara_Text {
		get { return "ntnOpcionesCarpetas_RunEspecificoPara_Text"; }
	}

	public static string ntnOpcionesVentanaCodeBehind_CancelarCambios_Click_MsgDeseaEstaUsted {
		get { return "ntnOpcionesVentanaCodeBehind_CancelarCambios_Click_MsgDeseaEstaUsted"; }
	}

	public static string main_RibbonButtonSiguiente_ToolTipTitle {
		get { return "main_RibbonButtonSiguiente_ToolTipTitle"; }
	}

	public static string ConfirmarAgregarDiccionarios_BtnAceptar_ToolTip {
		get { return "ConfirmarAgregarDiccionarios_BtnAceptar_ToolTip"; }
	}

	/// <summary>
	/// Every reference to this property still compiles whatever the literal contains, so a typo
	/// inside the quotes is not caught at build time. Only the property name is checked by the
	/// compiler, not the key it returns.
	/// </summary>
	public static string MainCodeBehind_CerrarDocumento_MsgBoxDeseaGuardar {
		get { return "MainCodeBehind_CerrarDocumento_MsgBoxDeseaGuardar"; }
	}

	public static string ntnOpcionesVentana_btnCancelCambios_ToolTip {
		get { return "ntnOpcionesVentana_btnCancelCambios_ToolTip"; }
	}

	/// <summary>
	/// Because the class is partial, a property with one of these names declared in another part of
	/// ResourceKeys is a compile error. Names therefore stay unique across all parts, and since
	/// each value equals its name, so do the returned keys.
	/// </summary>
	public static string main_MultiIdioma_Header {
		get { return "main_MultiIdioma_Header"; }
	}

	/// <summary>
	/// This key and ntnCtrlDocIdentidadVertical_lbProvincia_Content further down share a leading
	/// part, but keys are whole strings. One being an extension of the other creates no link; each
	/// is returned and compared on its own.
	/// </summary>
	public static string ntnCtrlDocIdentidadVertical_lbProvinciaNacimiento_Content {
		get { return "ntnCtrlDocIdentidadVertical_lbProvinciaNacimiento_Content"; }
	}

	public static string main_btnObtenerDesdeCarpeta_ToolTipTitle {
		get { return "main_btnObtenerDesdeCarpeta_ToolTipTitle"; }
	}

	public static string ntnOpcionesCMC7_RunSiNoHaAdquirido_Text {
		get { return "ntnOpcionesCMC7_RunSiNoHaAdquirido_Text"; }
	}

	public static string ConfirmarAgregarDiccionarios_TextBlockParaSeleccionar_Text {
		get { return "ConfirmarAgregarDiccionarios_TextBlockParaSeleccionar_Text"; }
	}

	public static string main_btnObtenerDesdeCarpeta_Label {
		get { return "main_btnObtenerDesdeCarpeta_Label"; }
	}

	public static string main_RibbonButtonAcercaDe_Label {
		get { return "main_RibbonButtonAcercaDe_Label"; }
	}

	public static string btnLimpiarDicionariosCodeBehind_MouseEnter_lblDescartarContent {
		get { return "btnLimpiarDicionariosCodeBehind_MouseEnter_lblDescartarContent"; }
	}

	public static string ntnOpcionesDigitalizacion_TextBlockOrigenPapel_Text {
		get { return "ntnOpcionesDigitalizacion_TextBlockOrigenPapel_Text"; }
	}

	/// <summary>
	/// Short keys with no screen or control segment, such as this one, sit in the same flat set as
	/// the long ones. The returned string has no grouping level, so uniqueness rests only on the
	/// full text.
	/// </summary>
	public static string CodeBar {
		get { return "CodeBar"; }
	}

	public static string ntnOpcionesCarpetas_btPizarraFondoCancel_Content {
		get { return "ntnOpcionesCarpetas_btPizarraFondoCancel_Content"; }
	}

	public static string UsrCtrlVisorDNIVertical_AutoDeskew_MsgBoxErrorLaImagen2 {
		get { return "UsrCtrlVisorDNIVertical_AutoDeskew_MsgBoxErrorLaImagen2"; }
	}

	public static string main_BtnEnderezar_Reverso_Label {
		get { return "main_BtnEnderezar_Reverso_Label"; }
	}

	public static string MainCodeBehind_EditorDocIdentidad_Descartar_TextoBarraEstado {
		get { return "MainCodeBehind_EditorDocIdentidad_Descartar_TextoBarraEstado"; }
	}

	public static string main_BtnHacerOMR_ToolTipDescription {
		get { return "main_BtnHacerOMR_ToolTipDescription"; }
	}

	public static string ntnOpcionesColores_btFondoMarcCancel_Content {
		get { return "ntnOpcionesColores_btFondoMarcCancel_Content"; }
	}

	/// <summary>
	/// The digit is part of the key text, so Apellido1 here and Apellido2 further down are two
	/// separate keys. Neither is an index into a list.
	/// </summary>
	public static string ntnCtrlDocIdentidadVertical_lbApellido1_Content {
		get { return "ntnCtrlDocIdentidadVertical_lbApellido1_Content"; }
	}

	public static string main_btnTipoDoc_CodBarras_DataMatrix_Label {
		get { return "main_btnTipoDoc_CodBarras_DataMatrix_Label"; }
	}

	public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_MsgBoxInformacion {
		get { return "UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_MsgBoxInformacion"; }
	}

	public static string ConfirmarAgregarDiccionario_Titulo {
		get { return "ConfirmarAgregarDiccionario_Titulo"; }
	}

	/// <summary>
	/// The numbered suffixes 1, 3 and 2 are declared out of numeric order. The order of declaration
	/// has no effect: each is an independent key whose digit is only text.
	/// </summary>
	public static string ntnOpcionesHotelesCodeBehind_ErrorSavingMessage_MsgBox1 {
		get { return "ntnOpcionesHotelesCodeBehind_ErrorSavingMessage_MsgBox1"; }
	}

	public static string ntnOpcionesHotelesCodeBehind_ErrorSavingMessage_MsgBox3 {
		get { return "ntnOpcionesHotelesCodeBehind_ErrorSavingMessage_MsgBox3"; }
	}

	public static string ntnOpcionesHotelesCodeBehind_ErrorSavingMessage_MsgBox2 {
		get { return "ntnOpcionesHotelesCodeBehind_ErrorSavingMessage_MsgBox2"; }
	}

	public static string ntnOpcionesMain_btnGeneral_Content {
		get { return "ntnOpcionesMain_btnGeneral_Content"; }
	}

	public static string ntnOpcionesDigitalizacion_TextBlockSoloEnCaso_Text {
		get { return "ntnOpcionesDigitalizacion_TextBlockSoloEnCaso_Text"; }
	}

	public static string UsrCtrlVisorDNIVertical_ObtenerDocumentos_MsgBoxErrorNoHa {
		get { return "UsrCtrlVisorDNIVertical_ObtenerDocumentos_MsgBoxErrorNoHa"; }
	}

	public static string InformacionImagenCargada_lblResTitle_Content {
		get { return "InformacionImagenCargada_lblResTitle_Content"; }
	}

	/// <summary>
	/// The Descrtiption spelling is kept in both the name and the literal. Any change to it, even
	/// to match sibling keys ending in ToolTipDescription, yields a different string and so a
	/// different key. A text search for Description will not find this member.
	/// </summary>
	public static string main_RibbonButtonVerAnterior_ToolTipDescrtiption {
		get { return "main_RibbonButtonVerAnterior_ToolTipDescrtiption"; }
	}

	public static string main_btnTipoDoc_Automatico_Label {
		get { return "main_btnTipoDoc_Automatico_Label"; }
	}

	public static string ntnOpcionesHoteles_checkBoxActivarGestion_Content {
		get { return "ntnOpcionesHoteles_checkBoxActivarGestion_Content"; }
	}

	public static string main_Extraer_Header {
		get { return "main_Extraer_Header"; }
	}

	public static string ntnOpcionesCarpetas_LabelCarpetaCsv_Content {
		get { return "ntnOpcionesCarpetas_LabelCarpetaCsv_Content"; }
	}

	public static string VentanaLicenciaNoValida_BtnAceptar_ToolTip {
		get { return "VentanaLicenciaNoValida_BtnAceptar_ToolTip"; }
	}

	public static string UsrCtrlDocIdentidadVerticalCodeBehind_GuardarCambiosImgPDFRotar_MsgBoxOperacionCancelada {
		get { return "UsrCtrlDocIdentidadVerticalCodeBehind_GuardarCambiosImgPDFRotar_MsgBoxOperacionCancelada"; }
	}

	public static string AcuseReciboValidacion {
		get { return "AcuseReciboValidacion"; }
	}

	public static string SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Provincias {
		get { return "SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Provincias"; }
	}

	public static string main_RibbonButtonMostrarManual_Label {
		get { return "main_RibbonButtonMostrarManual_Label"; }
	}

	public static string ConfirmarAgregarDiccionarios_DataGridTextColumnHeaderCorreccion_Header {
		get { return "ConfirmarAgregarDiccionarios_DataGridTextColumnHeaderCorreccion_Header"; }
	}

	/// <summary>
	/// This key and main_BtnEliminarArea_Reverso_Label further down differ only by the s in Areas,
	/// so they are two keys. Merging or renaming either changes which string its callers receive.
	/// </summary>
	public static string main_BtnEliminarAreas_Reverso_Label {
		get { return "main_BtnEliminarAreas_Reverso_Label"; }
	}

	public static string ProcesarCarpetaCommand_Execute_MsgBoxDesea {
		get { return "ProcesarCarpetaCommand_Execute_MsgBoxDesea"; }
	}

	public static string main_Lectura_Header {
		get { return "main_Lectura_Header"; }
	}

	public static string ntnOpcionesColores_btPizarraFondoCopy_Content {
		get { return "ntnOpcionesColores_btPizarraFondoCopy_Content"; }
	}

	public static string UsrCtrlVisorDNIVertical_RecopilarInformacionImagen_resEscalaBitonal {
		get { return "UsrCtrlVisorDNIVertical_RecopilarInformacionImagen_resEscalaBitonal"; }
	}

	public static string SeleccionarDiccionariosARestaurar_BtnAceptar_ToolTip {
		get { return "SeleccionarDiccionariosARestaurar_BtnAceptar_ToolTip"; }
	}

	public static string ntnOpcionesColores_btFondoDocFinalAccept_Content {
		get { return "ntnOpcionesColores_btFondoDocFinalAccept_Content"; }
	}

	public static string UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxNohaSeleccionado {
		get { return "UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxNohaSeleccionado"; }
	}

	public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_LaNacion {
		get { return "UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_LaNacion"; }
	}

	public static string ntnCtrlDocIdentidadVertical_lbApellido2_Content {
		get { return "ntnCtrlDocIdentidadVertical_lbApellido2_Content"; }
	}

	public static string ntnOpcionesColores_btFondoMarcCopy_Content {
		get { return "ntnOpcionesColores_btFondoMarcCopy_Content"; }
	}

	public static string main_RibbonButtonSiguiente_Label {
		get { return "main_RibbonButtonSiguiente_Label"; }
	}

	public static string ntnOpcionesVentana_LabelEstado_Content {
		get { return "ntnOpcionesVentana_LabelEstado_Content"; }
	}

	/// <summary>
	/// Unlike ConfirmarAgregarDiccionarios_DataGridTextColumnHeaderCorreccion_Header, this name has
	/// no underscore after Diccionarios, and the literal keeps that form. Adding the underscore to
	/// make the set uniform would change the key.
	/// </summary>
	public static string ConfirmarAgregarDiccionariosDataGridTextColumnHeaderDiccionario_Header {
		get { return "ConfirmarAgregarDiccionariosDataGridTextColumnHeaderDiccionario_Header"; }
	}

	public static string ntnOpcionesCarpetas_TextBlockEstaCarpetaContieneLos_Text {
		get { return "ntnOpcionesCarpetas_TextBlockEstaCarpetaContieneLos_Text"; }
	}

	/// <summary>
	/// The language buttons each have their own ToolTip and Label keys, for example
	/// main_btnItalianLang_Label further down. A control's tooltip and label are therefore separate
	/// strings, not one key reused.
	/// </summary>
	public static string main_btnEnglishLang_ToolTip {
		get { return "main_btnEnglishLang_ToolTip"; }
	}

	public static string UsrCtrlImageInfo_BtnAceptar_LabelDatosDeLa {
		get { return "UsrCtrlImageInfo_BtnAceptar_LabelDatosDeLa"; }
	}

	public static string ntnOpcionesColores_TextBlockColoFrente_Text {
		get { return "ntnOpcionesColores_TextBlockColoFrente_Text"; }
	}

	public static string ntnSexoMasculino {
		get { return "ntnSexoMasculino"; }
	}

	public static string SeleccionarDiccionariosARestaurar_restaurarDiccionariosFabrica_MsgBoxLoArchivos {
		get { return "SeleccionarDiccionariosARestaurar_restaurarDiccionariosFabrica_MsgBoxLoArchivos"; }
	}

	public static string Main_SelectButtonImageToolTip {
		get { return "Main_SelectButtonImageToolTip"; }
	}

	public static string ntnOpcionesHoteles_LabelContador_ToolTip {
		get { return "ntnOpcionesHoteles_LabelContador_ToolTip"; }
	}

	public static string main_BtnRecortarToolTipDescription {
		get { return "main_BtnRecortarToolTipDescription"; }
	}

	public static string VentanaOpciones_btnHoteles_Content {
		get { return "VentanaOpciones_btnHoteles_Content"; }
	}

	public static string ntnOpcionesMain_btnCMC7_Content {
		get { return "ntnOpcionesMain_btnCMC7_Content"; }
	}

	public static string MainCodeBehind_AbrirDesdeXML_MsgBoxNoSeHa {
		get { return "MainCodeBehind_AbrirDesdeXML_MsgBoxNoSeHa"; }
	}

	public static string ntnOpcionesFormatoSalida_LabelFormatoImagen_Content {
		get { return "ntnOpcionesFormatoSalida_LabelFormatoImagen_Content"; }
	}

	public static string main_cmdAlternarCaras2_ToolTipTitle {
		get { return "main_cmdAlternarCaras2_ToolTipTitle"; }
	}

	public static string MainCodeBehind_EditorDocIdentidad_MsgBoxTipo {
		get { return "MainCodeBehind_EditorDocIdentidad_MsgBoxTipo"; }
	}

	/// <summary>
	/// Msg2, Msg3 and Msg1 appear in that order. The digits are plain text inside the key, so
	/// reordering or renumbering these properties only matters if the literal changes along with
	/// the name.
	/// </summary>
	public static string MainCodeBehind_CopiarDirectorioConfiguracionUSuario_StringMsg2 {
		get { return "MainCodeBehind_CopiarDirectorioConfiguracionUSuario_StringMsg2"; }
	}

	public static string MainCodeBehind_CopiarDirectorioConfiguracionUSuario_StringMsg3 {
		get { return "MainCodeBehind_CopiarDirectorioConfiguracionUSuario_StringMsg3"; }
	}

	public static string MainCodeBehind_CopiarDirectorioConfiguracionUSuario_StringMsg1 {
		get { return "MainCodeBehind_CopiarDirectorioConfiguracionUSuario_StringMsg1"; }
	}

	public static string main_btnObtenerDesdeEscaner_ToolTipDescription {
		get { return "main_btnObtenerDesdeEscaner_ToolTipDescription"; }
	}

	/// <summary>
	/// NtnColores starts with an uppercase N, while the ntnOpcionesColores keys start lowercase.
	/// Under an ordinal, case-sensitive match on a leading part of the key these prefixes differ,
	/// so such a match treats the two families as different.
	/// </summary>
	public static string NtnColores_EliminarPerfil_MsgBoxNoExiste {
		get { return "NtnColores_EliminarPerfil_MsgBoxNoExiste"; }
	}

	public static string ProcesarEscanerCommand_Execute_MsgBoxElValor {
		get { return "ProcesarEscanerCommand_Execute_MsgBoxElValor"; }
	}

	public static string AcuseReciboNoHaySedes {
		get { return "AcuseReciboNoHaySedes"; }
	}

	public static string ntnOpcionesDiccionarios_TextBlockRestaurarDiccionarios_Text {
		get { return "ntnOpcionesDiccionarios_TextBlockRestaurarDiccionarios_Text"; }
	}

	public static string main_btnGermanLang_ToolTip {
		get { return "main_btnGermanLang_ToolTip"; }
	}

	public static string ntnOpcionesColores_btFondoMarcAccept_Content {
		get { return "ntnOpcionesColores_btFondoMarcAccept_Content"; }
	}

	public static string ntnOpcionesColores_btEliminarPerfilColores_Content {
		get { return "ntnOpcionesColores_btEliminarPerfilColores_Content"; }
	}

	public static string ntnOpcionesDigitalizacion_LabelSegundos_Content {
		get { return "ntnOpcionesDigitalizacion_LabelSegundos_Content"; }
	}

	public static string main_BtnObtenerTipoDOCSplit_CodBarras_ToolTip {
		get { return "main_BtnObtenerTipoDOCSplit_CodBarras_ToolTip"; }
	}

	public static string VentanaOpciones_btnDiccionarios_Content {
		get { return "VentanaOpciones_btnDiccionarios_Content"; }
	}

	public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElDomicilio {
		get { return "UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElDomicilio"; }
	}

	public static string OpcionesAutoProcesar_NoPresentarDatos {
		get { return "OpcionesAutoProcesar_NoPresentarDatos"; }
	}

	public static string ntnOpcionesColores_TextBlockColorDeFondo_Text {
		get { return "ntnOpcionesColores_TextBlockColorDeFondo_Text"; }
	}

	public static string main_TextoBarraEstado_Text {
		get { return "main_TextoBarraEstado_Text"; }
	}

	public static string ntnOpcionesMain_btnDiccionarios_Content {
		get { return "ntnOpcionesMain_btnDiccionarios_Content"; }
	}

	public static string ntnOpcionesColores_lblConfig_Content {
		get { return "ntnOpcionesColores_lblConfig_Content"; }
	}

	public static string VentanaOpciones_lblAceptar_Content {
		get { return "VentanaOpciones_lblAceptar_Content"; }
	}

	public static string MainCodeBehind_CmbPerfiles_SelectionChanged_MsgBoxNoHa {
		get { return "MainCodeBehind_CmbPerfiles_SelectionChanged_MsgBoxNoHa"; }
	}

	public static string ntnCtrlDocIdentidadVertical_BtnCancelar_ToolTip {
		get { return "ntnCtrlDocIdentidadVertical_BtnCancelar_ToolTip"; }
	}

	public static string NtnColores_GuardarPerfilActual_MsgBoxPerfilExistente {
		get { return "NtnColores_GuardarPerfilActual_MsgBoxPerfilExistente"; }
	}

	public static string MainCodeBehind_BtnObtenerDocumentos_Click_MsgBoxProcesoCompletado {
		get { return "MainCodeBehind_BtnObtenerDocumentos_Click_MsgBoxProcesoCompletado"; }
	}

	public static string InformacionImagenCargada_lblExtTitle_Content {
		get { return "InformacionImagenCargada_lblExtTitle_Content"; }
	}

	public static string main_btnItalianLang_Label {
		get { return "main_btnItalianLang_Label"; }
	}

	public static string ntnOpcionesColores_btFondoDocCopy_Content {
		get { return "ntnOpcionesColores_btFondoDocCopy_Content"; }
	}

	public static string ntnOpcionesColores_TextBlockAsignaAestaZona_Text {
		get { return "ntnOpcionesColores_TextBlockAsignaAestaZona_Text"; }
	}

	public static string UsrCtrlDocIdentidadVerticalCodeBehind_CalcularAvisos_Alternadas {
		get { return "UsrCtrlDocIdentidadVerticalCodeBehind_CalcularAvisos_Alternadas"; }
	}

	public static string main_btnTipoDoc_NIe_ToolTip {
		get { return "main_btnTipoDoc_NIe_ToolTip"; }
	}

	public static string ntnOpcionesDigitalizacion_CancelarCambios_Click_MsgBoxSeRestableceran {
		get { return "ntnOpcionesDigitalizacion_CancelarCambios_Click_MsgBoxSeRestableceran"; }
	}

	public static string ntnOpcionesColores_TextBlockFinFondoDatos_Text {
		get { return "ntnOpcionesColores_TextBlockFinFondoDatos_Text"; }
	}

	public static string main_BtnEliminarArea_Reverso_Label {
		get { return "main_BtnEliminarArea_Reverso_Label"; }
	}

	/// <summary>
	/// The lowercase o in ntnopcionesCarpetas differs from the ntnOpcionesCarpetas keys elsewhere
	/// in this class. The literal mirrors the name exactly, so an ordinal comparison against the
	/// capitalised prefix does not match it.
	/// </summary>
	public static string ntnopcionesCarpetas_LabelImagenes_Content {
		get { return "ntnopcionesCarpetas_LabelImagenes_Content"; }
	}

	public static string ntnCtrlDocIdentidadVertical_txtNombrePropioBis_ToolTip {
		get { return "ntnCtrlDocIdentidadVertical_txtNombrePropioBis_ToolTip"; }
	}

	public static string ntnOpcionesVentana_BarraHerramientas_Content {
		get { return "ntnOpcionesVentana_BarraHerramientas_Content"; }
	}

	public static string UsrCtrlDocIdentidadVerticalCodeBehind_CalcularAvisos_AddRotado180 {
		get { return "UsrCtrlDocIdentidadVerticalCodeBehind_CalcularAvisos_AddRotado180"; }
	}

	public static string ntnOpcionesColoresCodeBehind_btEliminarPerfilColores_MsgBoxNoSeHa {
		get { return "ntnOpcionesColoresCodeBehind_btEliminarPerfilColores_MsgBoxNoSeHa"; }
	}

	public static string VentanaAvisoLicencia_LabelDiasParaQue_Content {
		get { return "VentanaAvisoLicencia_LabelDiasParaQue_Content"; }
	}

	public static string main_btnCancelarProcesando_Label {
		get { return "main_btnCancelarProcesando_Label"; }
	}

	public static string UsrCtrlDocIdentidadVerticalCodeBehind_GuardarCambiosImgPDFRotar_MsgBoxRotacion {
		get { return "UsrCtrlDocIdentidadVerticalCodeBehind_GuardarCambiosImgPDFRotar_MsgBoxRotacion"; }
	}

	public static string SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Codigos {
		get { return "SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Codigos"; }
	}

	public static string main_RibbonButtonAnterior_ToolTipTitle {
		get { return "main_RibbonButtonAnterior_ToolTipTitle"; }
	}

	public static string main_MenuGuardar_Header {
		get { return "main_MenuGuardar_Header"; }
	}

	public static string ntnOpcionesDigitalizacion_RunAdfDuplex_Text {
		get { return "ntnOpcionesDigitalizacion_RunAdfDuplex_Text"; }
	}

	public static string NtnColores_GuardarPerfilActual_MsgBoxElPerfil {
		get { return "NtnColores_GuardarPerfilActual_MsgBoxElPerfil"; }
	}

	public static string ntnOpcionesColores_GroupBox_Paneles {
		get { return "ntnOpcionesColores_GroupBox_Paneles"; }
	}

	public static string InformacionImagenCargada_lblPesoTitle2_Content {
		get { return "InformacionImagenCargada_lblPesoTitle2_Content"; }
	}

	public static string ntnCtrlDocIdentidadVertical_btnApellido1_ToolTip {
		get { return "ntnCtrlDocIdentidadVertical_btnApellido1_ToolTip"; }
	}

	public static string main_RibbonApplicationMenuItemImprimir_Header {
		get { return "main_RibbonApplicationMenuItemImprimir_Header"; }
	}

	public static string ntnOpcionesColores_btPanelesAccept_Content {
		get { return "ntnOpcionesColores_btPanelesAccept_Content"; }
	}

	public static string main_Area_Header {
		get { return "main_Area_Header"; }
	}

	public static string ntnOpcionesHoteles_btnSelImgProc_ToolTip {
		get { return "ntnOpcionesHoteles_btnSelImgProc_ToolTip"; }
	}

	public static string main_btnTipoDoc_Pasaporte_ToolTip {
		get { return "main_btnTipoDoc_Pasaporte_ToolTip"; }
	}

	public static string Main_backgroundWorker_RunWorkerCompleted_MsgBoxDocumentosNo {
		get { return "Main_backgroundWorker_RunWorkerCompleted_MsgBoxDocumentosNo"; }
	}

	public static string ntnOpcionesMain_GuardarOpciones_StringPerfilNo {
		get { return "ntnOpcionesMain_GuardarOpciones_StringPerfilNo"; }
	}

	public static string UsrCtrlVisorDNIVertical_ObtenerDocumentos_MsgBoxDebeTener {
		get { return "UsrCtrlVisorDNIVertical_ObtenerDocumentos_MsgBoxDebeTener"; }
	}

	public static string UsrCtrlDocIdentidadVerticalCodeBehind_GuardarCambiosImg_MsgBoxFormatoDeImagen {
		get { return "UsrCtrlDocIdentidadVerticalCodeBehind_GuardarCambiosImg_MsgBoxFormatoDeImagen"; }
	}

	public static string ntnCtrlDocIdentidadVertical_lbProvincia_Content {
		get { return "ntnCtrlDocIdentidadVertical_lbProvincia_Content"; }
	}

	public static string main_RibbonTabEditar_Header {
		get { return "main_RibbonTabEditar_Header"; }
	}

	public static string SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Localidades {
		get { return "SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Localidades"; }
	}

	/// <summary>
	/// This key and the OCR Cheque key on the next property share every segment but the last word.
	/// Exact string equality is what keeps them apart.
	/// </summary>
	public static string MainCodeBehind_EstablecerLabelBotonOCR_BtnHacerOCRCodigo {
		get { return "MainCodeBehind_EstablecerLabelBotonOCR_BtnHacerOCRCodigo"; }
	}

	public static string MainCodeBehind_EstablecerLabelBotonOCR_BtnHacerOCRCheque {
		get { return "MainCodeBehind_EstablecerLabelBotonOCR_BtnHacerOCRCheque"; }
	}

	public static string ntnOpcionesAcuseRecibo_SeleccionarPorDefecto {
		get { return "ntnOpcionesAcuseRecibo_SeleccionarPorDefecto"; }
	}

	public static string ntnCtrlDocIdentidadVertical_LbFechaExpedicion_Content {
		get { return "ntnCtrlDocIdentidadVertical_LbFechaExpedicion_Content"; }
	}

	/// <summary>
	/// The MesgBox spelling is kept in both the name and the literal, unlike most message keys
	/// here, which use MsgBox. A search for MsgBox alone will not find this member.
	/// </summary>
	public static string ntnOpcionesColoresCodeBehind_RestablecerOpcionesVentanaClick_MesgBoxEstaUsted {
		get { return "ntnOpcionesColoresCodeBehind_RestablecerOpcionesVentanaClick_MesgBoxEstaUsted"; }
	}

	public static string main_BtnEliminarAreas_Anverso_Label {
		get { return "main_BtnEliminarAreas_Anverso_Label"; }
	}

	public static string UsrCtrlDocIdentidadVerticalCodeBehind_EntradaCreadaoNoActivada_MsgBoxPorfavorRevise {
		get { return "UsrCtrlDocIdentidadVerticalCodeBehind_EntradaCreadaoNoActivada_MsgBoxPorfavorRevise"; }
	}

	public static string Main_backgroundWorkerEscaner_DoWork_MsgBOxProcesarDesdeEscaner {
		get { return "Main_backgroundWorkerEscaner_DoWork_MsgBOxProcesarDesdeEscaner"; }
	}

	public static string ntnOpcionesGeneral_chkImprimirAutomaticamente_ToolTip {
		get { return "ntnOpcionesGeneral_chkImprimirAutomaticamente_ToolTip"; }
	}

	public static string ntnOpcionesColores_TextBlockCancelaLa_Text {
		get { return "ntnOpcionesColores_TextBlockCancelaLa_Text"; }
	}

	public static string ntnOpcionesDigitalizacion_RunCamaPlana_Text {
		get { return "ntnOpcionesDigitalizacion_RunCamaPlana_Text"; }
	}

	public static string SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_CiudadesPaises {
		get { return "SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_CiudadesPaises"; }
	}

	public static string UsrCtrlImageInfo_lblDimsTitle2_Content {
		get { return "UsrCtrlImageInfo_lblDimsTitle2_Content"; }
	}

	public static string backgroundWorkerEscanerSinProc_ProgressChanged_TextoBarraEstadoTextDigitalizandoImagenes2 {
		get { return "backgroundWorkerEscanerSinProc_ProgressChanged_TextoBarraEstadoTextDigitalizandoImagenes2"; }
	}

	public static string main_btnTipoDoc_Cheque_ToolTip {
		get { return "main_btnTipoDoc_Cheque_ToolTip"; }
	}

	public static string UsrCtrlDocIdentidadVertical_AddCheckEnumerable_ChequeDescription {
		get { return "UsrCtrlDocIdentidadVertical_AddCheckEnumerable_ChequeDescription"; }
	}

	public static string main_Abrir_ToolTipTitle {
		get { return "main_Abrir_ToolTipTitle"; }
	}

	public static string VentanaLicenciaNoValida_LabelElMensaje_Content {
		get { return "VentanaLicenciaNoValida_LabelElMensaje_Content"; }
	}

	/// <summary>
	/// This key is a leading part of Main_backgroundWorkerEscaner_DoWork_MsgBOxProcesarDesdeEscaner
	/// declared earlier. A StartsWith match would hit both, so only exact comparison tells them
	/// apart.
	/// </summary>
	public static string Main_backgroundWorkerEscaner_DoWork_MsgBOxProcesar {
		get { return "Main_backgroundWorkerEscaner_DoWork_MsgBOxProcesar"; }
	}

	public static string VentanaAvisoLicencia_lblType_Content {
		get { return "VentanaAvisoLicencia_lblType_Content"; }
	}

	public static string backgroundWorkerEscaner_RunWorkerCompleted_MsgBoxProcesarDesde {
		get { return "backgroundWorkerEscaner_RunWorkerCompleted_MsgBoxProcesarDesde"; }
	}

	public static string main_RibbonToggleButtonVerReverso_ToolTipTitle {
		get { return "main_RibbonToggleButtonVerReverso_ToolTipTitle"; }
	}

	public static string ntnOpcionesColoresCodeBehind_btGuardarPerfilColoresClick_MsgBoxPerfilGuardado {
		get { return "ntnOpcionesColoresCodeBehind_btGuardarPerfilColoresClick_MsgBoxPerfilGuardado"; }
	}

	public static string OpcionesDuplicados_Preguntar {
		get { return "OpcionesDuplicados_Preguntar"; }
	}

	public static string main_TextBlockParaExtraerLaFoto_Text {
		get { return "main_TextBlockParaExtraerLaFoto_Text"; }
	}

	public static string main_TextBlockEsteBotonEstara_Text {
		get { return "main_TextBlockEsteBotonEstara_Text"; }
	}

	public static string ConfirmarAgregarDiccionariosDataGridTextColumnHeaderTermino_Header {
		get { return "ConfirmarAgregarDiccionariosDataGridTextColumnHeaderTermino_Header"; }
	}

	public static string main_cmdRapidoProcesarDesdeEscaner_ToolTip {
		get { return "main_cmdRapidoProcesarDesdeEscaner_ToolTip"; }
	}

	public static string ntnOpcionesFormatoSalida_LabelFormatoSalida_Content {
		get { return "ntnOpcionesFormatoSalida_LabelFormatoSalida_Content"; }
	}

	/// <summary>
	/// The suffix is lowercase _text, while most keys end in _Text. The literal keeps that casing,
	/// so the returned key differs from one ending in _Text under an ordinal comparison.
	/// </summary>
	public static string ntnOpcionesDigitalizacion_SeSeleccionara_text {
		get { return "ntnOpcionesDigitalizacion_SeSeleccionara_text"; }
	}

	public static string InformacionImagenCargada_lblPathTitle_Content {
		get { return "InformacionImagenCargada_lblPathTitle_Content"; }
	}

	public static string ntnOpcionesColoresCodeBehind_btGuardarPerfilColoresClick_MsgBoxelPerfil {
		get { return "ntnOpcionesColoresCodeBehind_btGuardarPerfilColoresClick_MsgBoxelPerfil"; }
	}

	public static string ntnOpcionesMain_btnFormatoSalida_Content {
		get { return "ntnOpcionesMain_btnFormatoSalida_Content"; }
	}

	/// <summary>
	/// The 270 is only part of the key text; nothing in this class parses or uses it as a number.
	/// Like every other member, the getter simply returns the property's own name.
	/// </summary>
	public static string main_RibbonButtonRotate270_Label {
		get { return "main_RibbonButtonRotate270_Label"; }
	}
}
