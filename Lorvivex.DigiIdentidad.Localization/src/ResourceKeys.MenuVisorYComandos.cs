/*
 * Supplies a fixed set of string keys. Every static read-only property returns a string literal
 * spelled exactly like the property's own name, so `ResourceKeys.X` yields the text "X" and the
 * compiler checks that X exists. No field, state, setter or branch is involved. Reads can
 * therefore happen in any order, from any thread and any number of times, and each read gives the
 * same value. The one rule the code keeps is that each name and its literal match letter for
 * letter, including the mixed casing of every underscore-separated segment.
 */
namespace Lorvivex.DigiIdentidad.Localization;

public static partial class ResourceKeys
{
	/// <summary>
	/// Reading this property returns "ntnSeparator_TextoProperty_Texto". The getter has no branch,
	/// so the result is never null or empty. When renaming the property, edit the literal to the
	/// same spelling, because the compiler checks only the property name and not the text it
	/// returns.
	/// </summary>
	public static string ntnSeparator_TextoProperty_Texto
	{
		
		get {
			return "ntnSeparator_TextoProperty_Texto";
		}
	}
	
	/// <summary>
	/// The literal holds all three segments of the name in order. Nothing here splits or composes
	/// keys, so a caller that needs a single segment must split the string itself. The key on the
	/// matching `DocumentoAnteriorCommand_CargarAnterior_` property further down shares this prefix
	/// but is a separate string.
	/// </summary>
	public static string DocumentoAnteriorCommand_CargarAnterior_TextoDocumentosProcesados
	{
		
		get {
			return "DocumentoAnteriorCommand_CargarAnterior_TextoDocumentosProcesados";
		}
	}
	
	/// <summary>
	/// This key and `ntnOpcionesMain_GuardarOpciones_StringDeseaGuardar` share the prefix
	/// `ntnOpcionesMain_GuardarOpciones_` but are two independent literals, so editing one leaves
	/// the other unchanged.
	/// </summary>
	public static string ntnOpcionesMain_GuardarOpciones_StringNoHaGuardado
	{
		
		get {
			return "ntnOpcionesMain_GuardarOpciones_StringNoHaGuardado";
		}
	}
	
	/// <summary>
	/// The returned text keeps the segment spelled `TooltipTitle`, with a lower-case "t" in "tip".
	/// Other members here spell it `ToolTipTitle`, and under ordinal comparison these are different
	/// strings.
	/// </summary>
	public static string main_SplitEndezar_Ambos_TooltipTitle
	{
		
		get {
			return "main_SplitEndezar_Ambos_TooltipTitle";
		}
	}
	
	public static string ntnOpcionesDigitalizacion_RunAdf_Text
	{
		
		get {
			return "ntnOpcionesDigitalizacion_RunAdf_Text";
		}
	}
	
	public static string UsrCtrlImageInfo_BtnAceptar_lblPathTitle
	{
		
		get {
			return "UsrCtrlImageInfo_BtnAceptar_lblPathTitle";
		}
	}
	
	/// <summary>
	/// This key and three longer ones (`…PegaSeleccionaEn_Text`, `…PegaSeleccionaEnEsta_Text`,
	/// `…PegaSeleccionaEnEstaZona_Text`) begin with the same characters up to `PegaSelecciona`.
	/// Each is its own complete string: exact comparison tells all four apart, while matching on
	/// the text before `_Text` would not.
	/// </summary>
	public static string ntnOpcionesColores_TextBlockPegaSelecciona_Text
	{
		
		get {
			return "ntnOpcionesColores_TextBlockPegaSelecciona_Text";
		}
	}
	
	/// <summary>
	/// The name, and so the literal, starts with a capital "N". Other keys use the lower-case
	/// prefix `ntnOpcionesVentana_`, and the two spellings compare as different strings unless case
	/// is ignored.
	/// </summary>
	public static string NtnOpcionesVentana_LabelConfiguracion
	{
		
		get {
			return "NtnOpcionesVentana_LabelConfiguracion";
		}
	}
	
	/// <summary>
	/// This key and the longer `…SeleccionadoConLo_Text` and `…SeleccionadoConLoQue_Text` keys are
	/// three distinct literals that differ only in the middle of the last segments. A change to one
	/// leaves the other two as they are.
	/// </summary>
	public static string ntnOpcionesColores_TextBlockCopiaElColorSeleccionado_Text
	{
		
		get {
			return "ntnOpcionesColores_TextBlockCopiaElColorSeleccionado_Text";
		}
	}
	
	public static string ntnOpcionesColores_RunPermitePersonalizar_Text
	{
		
		get {
			return "ntnOpcionesColores_RunPermitePersonalizar_Text";
		}
	}
	
	public static string ntnOpcionesVentana_TextBlockEstadoDeLaVentana_Text
	{
		
		get {
			return "ntnOpcionesVentana_TextBlockEstadoDeLaVentana_Text";
		}
	}
	
	public static string ntnCtrlDocIdentidadVertical_lbLocalidad_ToolTip
	{
		
		get {
			return "ntnCtrlDocIdentidadVertical_lbLocalidad_ToolTip";
		}
	}
	
	public static string main_RibbonGroupDigitalizar_Header
	{
		
		get {
			return "main_RibbonGroupDigitalizar_Header";
		}
	}
	
	public static string UsrCtrlImageInfo_lblDimsTitle_Content
	{
		
		get {
			return "UsrCtrlImageInfo_lblDimsTitle_Content";
		}
	}
	
	public static string ntnOpcionesDigitalizacion_TextBlockSeIniciara_Text
	{
		
		get {
			return "ntnOpcionesDigitalizacion_TextBlockSeIniciara_Text";
		}
	}
	
	public static string ConfirmarAgregarDiccionarios_BtnCancelar_ToolTip
	{
		
		get {
			return "ConfirmarAgregarDiccionarios_BtnCancelar_ToolTip";
		}
	}
	
	/// <summary>
	/// This key has two segments and no trailing kind suffix such as `_Content` or `_Text`. The
	/// getter returns it unchanged all the same, because no part of the key is checked or required.
	/// </summary>
	public static string OpcionesDuplicados_Sobrescribir
	{
		
		get {
			return "OpcionesDuplicados_Sobrescribir";
		}
	}
	
	public static string backgroundWorkerEscanerSinProc_DoWork_MsgBoxProcesoRealizado2
	{
		
		get {
			return "backgroundWorkerEscanerSinProc_DoWork_MsgBoxProcesoRealizado2";
		}
	}
	
	public static string ntnCtrlDocIdentidadVertical_BtnEliminar_ToolTip
	{
		
		get {
			return "ntnCtrlDocIdentidadVertical_BtnEliminar_ToolTip";
		}
	}
	
	public static string ntnOpcionesDigitalizacion_RunNotaBold_Text
	{
		
		get {
			return "ntnOpcionesDigitalizacion_RunNotaBold_Text";
		}
	}
	
	/// <summary>
	/// The numeric suffix belongs to the literal. `_str1`, `_str2` and `_str3` are three separate
	/// keys with the same 52-character prefix
	/// `MainCodeBehind_EditorDocIdentidad_CambioDeDocumento_`. Building the prefix plus "str" plus
	/// 2 at run time gives the same text that the `_str2` property returns.
	/// </summary>
	public static string MainCodeBehind_EditorDocIdentidad_CambioDeDocumento_str1
	{
		
		get {
			return "MainCodeBehind_EditorDocIdentidad_CambioDeDocumento_str1";
		}
	}
	
	public static string MainCodeBehind_EditorDocIdentidad_CambioDeDocumento_str2
	{
		
		get {
			return "MainCodeBehind_EditorDocIdentidad_CambioDeDocumento_str2";
		}
	}
	
	public static string MainCodeBehind_EditorDocIdentidad_CambioDeDocumento_str3
	{
		
		get {
			return "MainCodeBehind_EditorDocIdentidad_CambioDeDocumento_str3";
		}
	}
	
	public static string ntnCtrlDocIdentidadVertical_lbCaducidad_ToolTip
	{
		
		get {
			return "ntnCtrlDocIdentidadVertical_lbCaducidad_ToolTip";
		}
	}
	
	public static string ntnOpcionesVentana_btnRestablecer_ToolTip
	{
		
		get {
			return "ntnOpcionesVentana_btnRestablecer_ToolTip";
		}
	}
	
	/// <summary>
	/// `SaveCommand_Execute_MsgBoxDocumento` and `SaveCommand_Execute_MsgBoxGuardar` differ only
	/// after the final underscore, so both are needed wherever both texts are looked up.
	/// </summary>
	public static string SaveCommand_Execute_MsgBoxDocumento
	{
		
		get {
			return "SaveCommand_Execute_MsgBoxDocumento";
		}
	}
	
	public static string UsrCtrlVisorDNIVertical_ObtenerDocumentos_MsgBoxErrorSinArea
	{
		
		get {
			return "UsrCtrlVisorDNIVertical_ObtenerDocumentos_MsgBoxErrorSinArea";
		}
	}
	
	public static string ntnCtrlDocIdentidadVertical_lbNacion_Content
	{
		
		get {
			return "ntnCtrlDocIdentidadVertical_lbNacion_Content";
		}
	}
	
	/// <summary>
	/// As a worked length, this property returns "main_LabelSeleccionar_Content": 5 characters for
	/// "main_", 16 for "LabelSeleccionar" and 8 for "_Content", 29 in total.
	/// </summary>
	public static string main_LabelSeleccionar_Content
	{
		
		get {
			return "main_LabelSeleccionar_Content";
		}
	}
	
	public static string ProcesarEscanerCommand_Execute_TextoBarraEstadoText
	{
		
		get {
			return "ProcesarEscanerCommand_Execute_TextoBarraEstadoText";
		}
	}
	
	public static string UsrCtrlDocIdentidadVerticalCodeBehind_CalcularAvisos_AddMenor
	{
		
		get {
			return "UsrCtrlDocIdentidadVerticalCodeBehind_CalcularAvisos_AddMenor";
		}
	}
	
	public static string ntnOpcionesGeneral_chlValidar_Content
	{
		
		get {
			return "ntnOpcionesGeneral_chlValidar_Content";
		}
	}
	
	public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_LaProvincia2
	{
		
		get {
			return "UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_LaProvincia2";
		}
	}
	
	public static string ntnOpcionesCarpetasCodeBehind_CancelarCambiosClick_MsgBoxEstaUsted
	{
		
		get {
			return "ntnOpcionesCarpetasCodeBehind_CancelarCambiosClick_MsgBoxEstaUsted";
		}
	}
	
	public static string ntnOpcionesGeneral_TextBlockMostrarAnimaciones_Content
	{
		
		get {
			return "ntnOpcionesGeneral_TextBlockMostrarAnimaciones_Content";
		}
	}
	
	public static string ntnOpcionesMain_btnHoteles_Content
	{
		
		get {
			return "ntnOpcionesMain_btnHoteles_Content";
		}
	}
	
	public static string ntnOpcionesVentana_RunMuestraLa_Text
	{
		
		get {
			return "ntnOpcionesVentana_RunMuestraLa_Text";
		}
	}
	
	public static string ntnOpcionesBarcode_RunAdquirirse_Text
	{
		
		get {
			return "ntnOpcionesBarcode_RunAdquirirse_Text";
		}
	}
	
	/// <summary>
	/// Splitting this key on '_' gives five pieces: main, btnTipoDoc, CodBarras, PDF417, ToolTip.
	/// The digits in PDF417 are kept as written.
	/// </summary>
	public static string main_btnTipoDoc_CodBarras_PDF417_ToolTip
	{
		
		get {
			return "main_btnTipoDoc_CodBarras_PDF417_ToolTip";
		}
	}
	
	public static string ntnOpcionesColores_TextBlockInicioFondo_Text
	{
		
		get {
			return "ntnOpcionesColores_TextBlockInicioFondo_Text";
		}
	}
	
	public static string ConfirmarAgregarDiccionarios_BtnSelecTodo_ToolTip
	{
		
		get {
			return "ConfirmarAgregarDiccionarios_BtnSelecTodo_ToolTip";
		}
	}
	
	public static string main_RibbonAplicationArchivo_ToolTipFooterTitle
	{
		
		get {
			return "main_RibbonAplicationArchivo_ToolTipFooterTitle";
		}
	}
	
	public static string AlternarCarasCommand_Execute_msgBoxAlternar
	{
		
		get {
			return "AlternarCarasCommand_Execute_msgBoxAlternar";
		}
	}
	
	public static string ntnOpcionesHoteles_RunLosArchivos_Text
	{
		
		get {
			return "ntnOpcionesHoteles_RunLosArchivos_Text";
		}
	}
	
	public static string ntnOpcionesCMC7_cmdLaunchActivation_Content
	{
		
		get {
			return "ntnOpcionesCMC7_cmdLaunchActivation_Content";
		}
	}
	
	public static string ntnOpcionesDigitalizacion_RunEstaOpcion_Text
	{
		
		get {
			return "ntnOpcionesDigitalizacion_RunEstaOpcion_Text";
		}
	}
	
	public static string VentanaAvisoLicencia_BtnAceptar_ToolTip
	{
		
		get {
			return "VentanaAvisoLicencia_BtnAceptar_ToolTip";
		}
	}
	
	public static string main_RibbonButton1_ToolTipTitle
	{
		
		get {
			return "main_RibbonButton1_ToolTipTitle";
		}
	}
	
	/// <summary>
	/// This is one of the longest keys. The getter returns it without truncation, so the key length
	/// equals the name length. It has four segments separated by three underscores: the control
	/// code-behind name, the date field, the event name and the message name.
	/// </summary>
	public static string UsrCtrlDocIdentidadVerticalCodeBehind_txtFechaNacimiento_SelectedDateChanged_MsgBoxCompruebeFecha
	{
		
		get {
			return "UsrCtrlDocIdentidadVerticalCodeBehind_txtFechaNacimiento_SelectedDateChanged_MsgBoxCompruebeFecha";
		}
	}
	
	public static string BocadilloAceptarProcesar_txtB_Texto_Text
	{
		
		get {
			return "BocadilloAceptarProcesar_txtB_Texto_Text";
		}
	}
	
	/// <summary>
	/// This key and `OpcionesAutoProcesar_NoAutoProcesar` share the `OpcionesAutoProcesar_` prefix.
	/// Because the properties are fixed literals, that shared prefix exists only in the spelling
	/// and is not a computed grouping.
	/// </summary>
	public static string OpcionesAutoProcesar_Titulo
	{
		
		get {
			return "OpcionesAutoProcesar_Titulo";
		}
	}
	
	public static string main_RunTextBlockYDespuesDeRealizar_Text
	{
		
		get {
			return "main_RunTextBlockYDespuesDeRealizar_Text";
		}
	}
	
	public static string ntnOpcionesDigitalizacion_btnCancelCambios_ToolTip
	{
		
		get {
			return "ntnOpcionesDigitalizacion_btnCancelCambios_ToolTip";
		}
	}
	
	/// <summary>
	/// Nine keys, `GdPictureContextMenu1` through `GdPictureContextMenu9`, are declared here in the
	/// order 6, 7, 4, 5, 2, 3, 1, 8, 9. Declaration order has no effect: each returns its own
	/// numbered name. For example, "GdPictureContextMenu" + 4 produces the same text that
	/// `GdPictureContextMenu4` returns.
	/// </summary>
	public static string GdPictureContextMenu6
	{
		
		get {
			return "GdPictureContextMenu6";
		}
	}
	
	public static string GdPictureContextMenu7
	{
		
		get {
			return "GdPictureContextMenu7";
		}
	}
	
	public static string GdPictureContextMenu4
	{
		
		get {
			return "GdPictureContextMenu4";
		}
	}
	
	public static string GdPictureContextMenu5
	{
		
		get {
			return "GdPictureContextMenu5";
		}
	}
	
	public static string GdPictureContextMenu2
	{
		
		get {
			return "GdPictureContextMenu2";
		}
	}
	
	public static string GdPictureContextMenu3
	{
		
		get {
			return "GdPictureContextMenu3";
		}
	}
	
	public static string GdPictureContextMenu1
	{
		
		get {
			return "GdPictureContextMenu1";
		}
	}
	
	public static string GdPictureContextMenu8
	{
		
		get {
			return "GdPictureContextMenu8";
		}
	}
	
	public static string GdPictureContextMenu9
	{
		
		get {
			return "GdPictureContextMenu9";
		}
	}
	
	public static string ntnOpcionesGeneralCodeBehind_btnCancelCambios_Click_MsgBoxSeRestableceran
	{
		
		get {
			return "ntnOpcionesGeneralCodeBehind_btnCancelCambios_Click_MsgBoxSeRestableceran";
		}
	}
	
	public static string ntnOpcionesVentana_RunCenterScreen_Text
	{
		
		get {
			return "ntnOpcionesVentana_RunCenterScreen_Text";
		}
	}
	
	public static string NtnColores_CargarPerfil_MsgBoxNoSeHa
	{
		
		get {
			return "NtnColores_CargarPerfil_MsgBoxNoSeHa";
		}
	}
	
	public static string VentanaOpciones_btnVentana_Content
	{
		
		get {
			return "VentanaOpciones_btnVentana_Content";
		}
	}
	
	public static string VentanaOpciones_btnFormatoSalida_Content
	{
		
		get {
			return "VentanaOpciones_btnFormatoSalida_Content";
		}
	}
	
	public static string ntnOpcionesColores_LabelColorTerapia_Content
	{
		
		get {
			return "ntnOpcionesColores_LabelColorTerapia_Content";
		}
	}
	
	public static string main_BtnHacerOMR_Label
	{
		
		get {
			return "main_BtnHacerOMR_Label";
		}
	}
	
	public static string ntnOpcionesColores_TextBlockPegaSeleccionaEnEsta_Text
	{
		
		get {
			return "ntnOpcionesColores_TextBlockPegaSeleccionaEnEsta_Text";
		}
	}
	
	public static string ntnOpcionesDigitalizacion_chkMostrarVentanProgresoEscaner_Content
	{
		
		get {
			return "ntnOpcionesDigitalizacion_chkMostrarVentanProgresoEscaner_Content";
		}
	}
	
	public static string ntnOpcionesGeneral_chkMostrarTodosLosCampos_Content
	{
		
		get {
			return "ntnOpcionesGeneral_chkMostrarTodosLosCampos_Content";
		}
	}
	
	public static string UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxSinArea
	{
		
		get {
			return "UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxSinArea";
		}
	}
	
	public static string PedirFecha_BtnCancelar_ToolTip
	{
		
		get {
			return "PedirFecha_BtnCancelar_ToolTip";
		}
	}
	
	public static string ntnOpcionesColores_btFondoDocAccept_Content
	{
		
		get {
			return "ntnOpcionesColores_btFondoDocAccept_Content";
		}
	}
	
	public static string main_SplitEndezar_Ambos_ToolTipDescription
	{
		
		get {
			return "main_SplitEndezar_Ambos_ToolTipDescription";
		}
	}
	
	public static string MainCodeBehind_CerrarDocumento_TextoBarraEstado
	{
		
		get {
			return "MainCodeBehind_CerrarDocumento_TextoBarraEstado";
		}
	}
	
	public static string SeleccionarDiccionariosARestaurar_TBtnSelecTodo_ToolTip
	{
		
		get {
			return "SeleccionarDiccionariosARestaurar_TBtnSelecTodo_ToolTip";
		}
	}
	
	public static string ntnOpcionesDigitalizacion_RunSeEncargara_Text
	{
		
		get {
			return "ntnOpcionesDigitalizacion_RunSeEncargara_Text";
		}
	}
	
	public static string ntnOpcionesColores_btFondoMarcPaste_Content
	{
		
		get {
			return "ntnOpcionesColores_btFondoMarcPaste_Content";
		}
	}
	
	public static string NtnColores_CargarPerfil_MsgBoxNoExiste
	{
		
		get {
			return "NtnColores_CargarPerfil_MsgBoxNoExiste";
		}
	}
	
	public static string ntnOpcionesDigitalizacion_btnConfigurarEscaner_Click_MsgBoxDeseanContinuar
	{
		
		get {
			return "ntnOpcionesDigitalizacion_btnConfigurarEscaner_Click_MsgBoxDeseanContinuar";
		}
	}
	
	public static string DigitalizarSinProcesarCommand_Execute_msgBoxElValor
	{
		
		get {
			return "DigitalizarSinProcesarCommand_Execute_msgBoxElValor";
		}
	}
	
	public static string ntnOpcionesColores_btPanelesPaste_Content
	{
		
		get {
			return "ntnOpcionesColores_btPanelesPaste_Content";
		}
	}
	
	public static string OpcionesAutoProcesar_NoAutoProcesar
	{
		
		get {
			return "OpcionesAutoProcesar_NoAutoProcesar";
		}
	}
	
	public static string main_BtnMostrarOpciones_Label
	{
		
		get {
			return "main_BtnMostrarOpciones_Label";
		}
	}
	
	public static string ntnOpcionesVentana_TextPosAlto_Tooltip
	{
		
		get {
			return "ntnOpcionesVentana_TextPosAlto_Tooltip";
		}
	}
	
	/// <summary>
	/// The name ends in the two-digit suffix `strMsg10`, which the literal keeps. An ordinal sort
	/// of key strings compares character by character, so "10" orders by its "1" rather than by
	/// numeric value.
	/// </summary>
	public static string NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg10
	{
		
		get {
			return "NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg10";
		}
	}
	
	public static string ntnOpcionesColores_TextBlockPegaSeleccionaEn_Text
	{
		
		get {
			return "ntnOpcionesColores_TextBlockPegaSeleccionaEn_Text";
		}
	}
	
	public static string ntnOpcionesDigitalizacion_TextBlockSiEntre_Text
	{
		
		get {
			return "ntnOpcionesDigitalizacion_TextBlockSiEntre_Text";
		}
	}
	
	public static string ntnOpcionesColores_TextBlockFrenteDatos_Text
	{
		
		get {
			return "ntnOpcionesColores_TextBlockFrenteDatos_Text";
		}
	}
	
	public static string backgroundWorkerEscanerSinProc_ProgressChanged_TextoBarraEstadoTextDigitalizandoImagenes
	{
		
		get {
			return "backgroundWorkerEscanerSinProc_ProgressChanged_TextoBarraEstadoTextDigitalizandoImagenes";
		}
	}
	
	public static string InformacionImagenCargada_CopiarPath1AlPortapapeles_ToolTip
	{
		
		get {
			return "InformacionImagenCargada_CopiarPath1AlPortapapeles_ToolTip";
		}
	}
	
	public static string VentanaOpciones_btnCerrar_Click_MsgBoxPerfilSiLosCambios
	{
		
		get {
			return "VentanaOpciones_btnCerrar_Click_MsgBoxPerfilSiLosCambios";
		}
	}
	
	public static string ntnCtrlDocIdentidadVertical_ComboTipoDoc_ToolTip
	{
		
		get {
			return "ntnCtrlDocIdentidadVertical_ComboTipoDoc_ToolTip";
		}
	}
	
	public static string main_AreaZoom_ToolTipDescription
	{
		
		get {
			return "main_AreaZoom_ToolTipDescription";
		}
	}
	
	public static string ntnOpcionesColores_RetablecerOpcionesColores_ToolTip
	{
		
		get {
			return "ntnOpcionesColores_RetablecerOpcionesColores_ToolTip";
		}
	}
	
	/// <summary>
	/// The key ending in 2 is declared before the key ending in 1. Each returns its own suffix, so
	/// swapping the declarations would change nothing.
	/// </summary>
	public static string backgroundWorkerEscaner_ProgressChanged_TextDigitalizandoCarpetaTemporal2
	{
		
		get {
			return "backgroundWorkerEscaner_ProgressChanged_TextDigitalizandoCarpetaTemporal2";
		}
	}
	
	public static string backgroundWorkerEscaner_ProgressChanged_TextDigitalizandoCarpetaTemporal1
	{
		
		get {
			return "backgroundWorkerEscaner_ProgressChanged_TextDigitalizandoCarpetaTemporal1";
		}
	}
	
	public static string MainCodeBehind_EditorDocIdentidad_Aceptar_MsgBoxRelleneEl
	{
		
		get {
			return "MainCodeBehind_EditorDocIdentidad_Aceptar_MsgBoxRelleneEl";
		}
	}
	
	public static string VentanaLicenciaNoValida_LabelNoDipone_Content
	{
		
		get {
			return "VentanaLicenciaNoValida_LabelNoDipone_Content";
		}
	}
	
	public static string NtnColores_GuardarPerfilActual_MsgBoxNoSeHa
	{
		
		get {
			return "NtnColores_GuardarPerfilActual_MsgBoxNoSeHa";
		}
	}
	
	public static string ntnOpcionesCarpetas_LabelLeft_Content
	{
		
		get {
			return "ntnOpcionesCarpetas_LabelLeft_Content";
		}
	}
	
	/// <summary>
	/// Like its `StringNoHaGuardado` sibling, this key returns the whole name. Nothing here
	/// requires the two to be looked up together.
	/// </summary>
	public static string ntnOpcionesMain_GuardarOpciones_StringDeseaGuardar
	{
		
		get {
			return "ntnOpcionesMain_GuardarOpciones_StringDeseaGuardar";
		}
	}
	
	public static string ntnOpcionesCMC7_RunParaActivar_Text
	{
		
		get {
			return "ntnOpcionesCMC7_RunParaActivar_Text";
		}
	}
	
	public static string main_RibbonApplicationMenuItemInformacion_Header
	{
		
		get {
			return "main_RibbonApplicationMenuItemInformacion_Header";
		}
	}
	
	public static string main_PrintOnlyImages_Header
	{
		
		get {
			return "main_PrintOnlyImages_Header";
		}
	}
	
	/// <summary>
	/// The digits in `Rotate90` are part of the identifier and therefore of the returned text. They
	/// are not parsed as a number anywhere in this class.
	/// </summary>
	public static string main_RibbonButtonRotate90_Label
	{
		
		get {
			return "main_RibbonButtonRotate90_Label";
		}
	}
	
	public static string ntnCtrlDocIdentidadVertical_lbNombre_Content
	{
		
		get {
			return "ntnCtrlDocIdentidadVertical_lbNombre_Content";
		}
	}
	
	/// <summary>
	/// The last segment is spelled `ToolTiptitle`, with a lower-case "t" in "title". The `Reverso`
	/// counterpart further down spells it `ToolTipTitle`, and each literal keeps its own casing.
	/// </summary>
	public static string main_BtnEliminarAreas_Anverso_ToolTiptitle
	{
		
		get {
			return "main_BtnEliminarAreas_Anverso_ToolTiptitle";
		}
	}
	
	public static string main_BtnObtenerTipoDOCSplit_ToolTipDescription
	{
		
		get {
			return "main_BtnObtenerTipoDOCSplit_ToolTipDescription";
		}
	}
	
	public static string main_RatonPuntero_Header
	{
		
		get {
			return "main_RatonPuntero_Header";
		}
	}
	
	public static string ntnOpcionesFormatoSalida_TextBlockSiSeSelecciona_Text
	{
		
		get {
			return "ntnOpcionesFormatoSalida_TextBlockSiSeSelecciona_Text";
		}
	}
	
	public static string UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxLaImagen
	{
		
		get {
			return "UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxLaImagen";
		}
	}
	
	public static string MsgBoxPreguntaConCheckNoVolverAMostrar_No_Content
	{
		
		get {
			return "MsgBoxPreguntaConCheckNoVolverAMostrar_No_Content";
		}
	}
	
	public static string ntnOpcionesColores_RunCargaLoscolores_Text
	{
		
		get {
			return "ntnOpcionesColores_RunCargaLoscolores_Text";
		}
	}
	
	public static string backgroundWorkerEscaner_ProgressChanged_TextFijando
	{
		
		get {
			return "backgroundWorkerEscaner_ProgressChanged_TextFijando";
		}
	}
	
	/// <summary>
	/// The key `…MsgBoxRecorte`, declared further down, is a prefix of this `…MsgBoxRecorteFoto`
	/// key. A lookup that matched by `StartsWith` on the shorter one would also hit this one.
	/// </summary>
	public static string UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxRecorteFoto
	{
		
		get {
			return "UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxRecorteFoto";
		}
	}
	
	public static string ntnOpcionesDiccionarios_TextBlockSeDebeMarcar_Text
	{
		
		get {
			return "ntnOpcionesDiccionarios_TextBlockSeDebeMarcar_Text";
		}
	}
	
	public static string ntnOpcionesDigitalizacion_RunElUsuario_Text
	{
		
		get {
			return "ntnOpcionesDigitalizacion_RunElUsuario_Text";
		}
	}
	
	public static string ntnCtrlDocIdentidadVertical_lbApellido1_ToolTip
	{
		
		get {
			return "ntnCtrlDocIdentidadVertical_lbApellido1_ToolTip";
		}
	}
	
	public static string ntnOpcionesColores_TextBlockPegaSeleccionaEnEstaZona_Text
	{
		
		get {
			return "ntnOpcionesColores_TextBlockPegaSeleccionaEnEstaZona_Text";
		}
	}
	
	public static string ntnOpcionesColores_btFondoMiniCopy_Content
	{
		
		get {
			return "ntnOpcionesColores_btFondoMiniCopy_Content";
		}
	}
	
	/// <summary>
	/// The whole key is lower case with two segments. The getter applies no case normalisation, so
	/// it returns "extraer_documentos" exactly.
	/// </summary>
	public static string extraer_documentos
	{
		
		get {
			return "extraer_documentos";
		}
	}
	
	public static string VentanaOpciones_btnGeneral_Content
	{
		
		get {
			return "VentanaOpciones_btnGeneral_Content";
		}
	}
	
	public static string UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxRecorte
	{
		
		get {
			return "UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxRecorte";
		}
	}
	
	public static string UsrCtrlDocIdentidadVerticalCodeBehind_CalcularAvisos_AddPermanente
	{
		
		get {
			return "UsrCtrlDocIdentidadVerticalCodeBehind_CalcularAvisos_AddPermanente";
		}
	}
	
	public static string ntnOpcionesDigitalizacion_chkProcesarScanSnapAutomatico_Content
	{
		
		get {
			return "ntnOpcionesDigitalizacion_chkProcesarScanSnapAutomatico_Content";
		}
	}
	
	public static string main_PunteroArrastre_ToolTipTitle
	{
		
		get {
			return "main_PunteroArrastre_ToolTipTitle";
		}
	}
	
	public static string SaveCommand_Execute_MsgBoxGuardar
	{
		
		get {
			return "SaveCommand_Execute_MsgBoxGuardar";
		}
	}
	
	public static string main_RibbonGroupRotar_Header
	{
		
		get {
			return "main_RibbonGroupRotar_Header";
		}
	}
	
	public static string main_BtnRecortar_Label
	{
		
		get {
			return "main_BtnRecortar_Label";
		}
	}
	
	/// <summary>
	/// The segment `1D` starts with a digit. That is legal because it is not the first character of
	/// the identifier, and the literal keeps it unchanged.
	/// </summary>
	public static string main_btnTipoDoc_CodBarras_1D_ToolTip
	{
		
		get {
			return "main_btnTipoDoc_CodBarras_1D_ToolTip";
		}
	}
	
	public static string ntnOpcionesGeneral_LabelOpcionesGenerales_Content
	{
		
		get {
			return "ntnOpcionesGeneral_LabelOpcionesGenerales_Content";
		}
	}
	
	public static string ntnOpcionesColores_btFrenteDocCopy_Content
	{
		
		get {
			return "ntnOpcionesColores_btFrenteDocCopy_Content";
		}
	}
	
	public static string main_BtnObtenerTipoDOCSplit_Label
	{
		
		get {
			return "main_BtnObtenerTipoDOCSplit_Label";
		}
	}
	
	public static string ntnOpcionesColoresCodeBehind_CancelarCambiosClick_MsgBoxDeseaContinuar
	{
		
		get {
			return "ntnOpcionesColoresCodeBehind_CancelarCambiosClick_MsgBoxDeseaContinuar";
		}
	}
	
	/// <summary>
	/// The four `RestauradorDeDiccionariosCorruptos_Procesar_msg` keys are declared in the order 2,
	/// 3, 1, 4. Each still returns the key with its own number.
	/// </summary>
	public static string RestauradorDeDiccionariosCorruptos_Procesar_msg2
	{
		
		get {
			return "RestauradorDeDiccionariosCorruptos_Procesar_msg2";
		}
	}
	
	public static string RestauradorDeDiccionariosCorruptos_Procesar_msg3
	{
		
		get {
			return "RestauradorDeDiccionariosCorruptos_Procesar_msg3";
		}
	}
	
	public static string RestauradorDeDiccionariosCorruptos_Procesar_msg1
	{
		
		get {
			return "RestauradorDeDiccionariosCorruptos_Procesar_msg1";
		}
	}
	
	public static string RestauradorDeDiccionariosCorruptos_Procesar_msg4
	{
		
		get {
			return "RestauradorDeDiccionariosCorruptos_Procesar_msg4";
		}
	}
	
	/// <summary>
	/// This key contains an underscore inside the last part. Splitting it on '_' gives four pieces,
	/// ntnOpcionesDigitalizacion, ComboOrigenPapel, ADF and DUPLEX, not the three that the usual
	/// control-member-kind pattern would suggest.
	/// </summary>
	public static string ntnOpcionesDigitalizacion_ComboOrigenPapel_ADF_DUPLEX
	{
		
		get {
			return "ntnOpcionesDigitalizacion_ComboOrigenPapel_ADF_DUPLEX";
		}
	}
	
	public static string main_btnTipoDoc_DniAntiguo_ToolTip
	{
		
		get {
			return "main_btnTipoDoc_DniAntiguo_ToolTip";
		}
	}
	
	public static string main_btnTipoDoc_eDni30_ToolTip
	{
		
		get {
			return "main_btnTipoDoc_eDni30_ToolTip";
		}
	}
	
	public static string ConfirmarAgregarDiccionarios_DataGridTextColumnHeaderDiccionario
	{
		
		get {
			return "ConfirmarAgregarDiccionarios_DataGridTextColumnHeaderDiccionario";
		}
	}
	
	public static string ntnOpcionesCMC7_RunUnaDemo_Text
	{
		
		get {
			return "ntnOpcionesCMC7_RunUnaDemo_Text";
		}
	}
	
	public static string backgroundWorkerEscaner_ProgressChanged_TextoBarraEstadDe
	{
		
		get {
			return "backgroundWorkerEscaner_ProgressChanged_TextoBarraEstadDe";
		}
	}
	
	public static string WpfAboutBoxDigiIdentidad_okButton_Content
	{
		
		get {
			return "WpfAboutBoxDigiIdentidad_okButton_Content";
		}
	}
	
	public static string ntnOpcionesColores_TextBlockCopiaElColorSeleccionadoConLoQue_Text
	{
		
		get {
			return "ntnOpcionesColores_TextBlockCopiaElColorSeleccionadoConLoQue_Text";
		}
	}
	
	public static string main_RibbonButtonDiccionarios_Label
	{
		
		get {
			return "main_RibbonButtonDiccionarios_Label";
		}
	}
	
	/// <summary>
	/// This key and `…MsgBoxPerfilSiLosCambios` share `VentanaOpciones_btnCerrar_Click_` and differ
	/// only in the message segment.
	/// </summary>
	public static string VentanaOpciones_btnCerrar_Click_MsgBoxPerfilNoGuardado
	{
		
		get {
			return "VentanaOpciones_btnCerrar_Click_MsgBoxPerfilNoGuardado";
		}
	}
	
	public static string main_BtnAutodetectarAreas_ToolTipTitle
	{
		
		get {
			return "main_BtnAutodetectarAreas_ToolTipTitle";
		}
	}
	
	public static string DocumentoAnteriorCommand_CargarAnterior_TextoBarraEstado
	{
		
		get {
			return "DocumentoAnteriorCommand_CargarAnterior_TextoBarraEstado";
		}
	}
	
	/// <summary>
	/// This key differs from `ntnSeparator_TextoProperty_Texto` only in its first segment. The two
	/// return different strings even though their last two segments are identical.
	/// </summary>
	public static string ntnDatePicker_TextoProperty_Texto
	{
		
		get {
			return "ntnDatePicker_TextoProperty_Texto";
		}
	}
	
	public static string WpfAboutBoxDigiIdentidad_reserved_Content
	{
		
		get {
			return "WpfAboutBoxDigiIdentidad_reserved_Content";
		}
	}
	
	public static string ntnOpcionesColores_btFondoMiniPaste_Content
	{
		
		get {
			return "ntnOpcionesColores_btFondoMiniPaste_Content";
		}
	}
	
	/// <summary>
	/// The final segment here uses an upper-case "T" in `ToolTipTitle`, unlike the `Anverso` key.
	/// The literal matches this property's own spelling.
	/// </summary>
	public static string main_BtnEliminarAreas_Reverso_ToolTipTitle
	{
		
		get {
			return "main_BtnEliminarAreas_Reverso_ToolTipTitle";
		}
	}
	
	public static string main_BtnRotateAmbasCarasSplit2_ToolTipDescription
	{
		
		get {
			return "main_BtnRotateAmbasCarasSplit2_ToolTipDescription";
		}
	}
	
	public static string ModOpcionesCarpetas_RutaCarpetasImagenesSinProcesar_MsgBoxCarpetaNoAccesible
	{
		
		get {
			return "ModOpcionesCarpetas_RutaCarpetasImagenesSinProcesar_MsgBoxCarpetaNoAccesible";
		}
	}
	
	public static string ntnOpcionesColoresCodeBehind_btGuardarPerfilColoresClick_MsgBoxPerfilNoSeleccionado
	{
		
		get {
			return "ntnOpcionesColoresCodeBehind_btGuardarPerfilColoresClick_MsgBoxPerfilNoSeleccionado";
		}
	}
	
	public static string ntnOpcionesCarpetas_TextBlockLosDocumentosDeEsta_Text
	{
		
		get {
			return "ntnOpcionesCarpetas_TextBlockLosDocumentosDeEsta_Text";
		}
	}
	
	public static string ntnOpcionesAvisos_LabelPermanente_Content
	{
		
		get {
			return "ntnOpcionesAvisos_LabelPermanente_Content";
		}
	}
	
	public static string ntnOpcionesColores_TextBlockCopiaElColorSeleccionadoConLo_Text
	{
		
		get {
			return "ntnOpcionesColores_TextBlockCopiaElColorSeleccionadoConLo_Text";
		}
	}
	
	public static string main_BtnRotateAnverso_ToolTipTitle
	{
		
		get {
			return "main_BtnRotateAnverso_ToolTipTitle";
		}
	}
	
	public static string backgroundWorkerEscanerSinProc_ProgressChanged_TextoBarraEstadoTextAbriendo
	{
		
		get {
			return "backgroundWorkerEscanerSinProc_ProgressChanged_TextoBarraEstadoTextAbriendo";
		}
	}
	
	public static string ntnOpcionesDiccionarios_TextBlockSiSeTilda_Text
	{
		
		get {
			return "ntnOpcionesDiccionarios_TextBlockSiSeTilda_Text";
		}
	}
	
	public static string OpenDocumentCommand_Execute_dlgTitle
	{
		
		get {
			return "OpenDocumentCommand_Execute_dlgTitle";
		}
	}
	
	public static string main_TxtBuscarQuickAccestoolBar_ToolTip
	{
		
		get {
			return "main_TxtBuscarQuickAccestoolBar_ToolTip";
		}
	}
	
	public static string InformacionImagenCargada_textoCopiarPortapapeles_Content
	{
		
		get {
			return "InformacionImagenCargada_textoCopiarPortapapeles_Content";
		}
	}
	
	public static string ntnOpcionesAvisos_LabelLasCaras_Content
	{
		
		get {
			return "ntnOpcionesAvisos_LabelLasCaras_Content";
		}
	}
	
	public static string SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Nacionalidades
	{
		
		get {
			return "SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Nacionalidades";
		}
	}
	
	/// <summary>
	/// The first segment is `Main` with a capital "M", while other keys begin with lower-case
	/// `main_`. The literals keep that difference.
	/// </summary>
	public static string Main_backgroundWorker_RunWorkerCompleted_MsgBoxProcesarCarpeta
	{
		
		get {
			return "Main_backgroundWorker_RunWorkerCompleted_MsgBoxProcesarCarpeta";
		}
	}
	
	/// <summary>
	/// This key has no underscore. Splitting it on '_' yields a single piece, the whole string
	/// "AutoProcesarExito".
	/// </summary>
	public static string AutoProcesarExito
	{
		
		get {
			return "AutoProcesarExito";
		}
	}
	
	public static string main_BtnCropReverso_Label
	{
		
		get {
			return "main_BtnCropReverso_Label";
		}
	}
	
	public static string ntnOpcionesVentana_RunPermiteConfigurar_Text
	{
		
		get {
			return "ntnOpcionesVentana_RunPermiteConfigurar_Text";
		}
	}
	
	public static string ntnOpcionesHoteles_RunDigiIdentidad_Text
	{
		
		get {
			return "ntnOpcionesHoteles_RunDigiIdentidad_Text";
		}
	}
	
	/// <summary>
	/// Like `AutoProcesarExito`, this is a single-segment key. The getter returns
	/// "AcuseReciboNoHayCarpetaParaSede" unchanged, with the same value on every read.
	/// </summary>
	public static string AcuseReciboNoHayCarpetaParaSede
	{
		
		get {
			return "AcuseReciboNoHayCarpetaParaSede";
		}
	}
}
