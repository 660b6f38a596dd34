/*
 * Gives each localizable text a typed name: every static property of ResourceKeys returns a string
 * literal spelled exactly like the property itself, and the comment after it shows a dotted form
 * of the same key. Callers write ResourceKeys.FromFolder and get back "FromFolder", so a
 * misspelled property name fails to compile, while a misspelled string literal would compile
 * unnoticed. No property keeps state or reads another, so they can be read in any order. The
 * file-scoped namespace covers the whole class, and because the class is partial its keys may be
 * spread over several declarations.
 */
namespace Lorvivex.DigiIdentidad.Localization;

public static partial class ResourceKeys
{
    /// <summary>
    /// Worked example: replacing both underscores of the returned literal with dots gives
    /// main.RibbonGroupColorTerapia.Header, the trailing comment. The returned value keeps the
    /// underscores, and that underscored form is the key callers receive.
    /// </summary>
    public static string main_RibbonGroupColorTerapia_Header { get { return "main_RibbonGroupColorTerapia_Header"; } } //main.RibbonGroupColorTerapia.Header
    /// <summary>
    /// The trailing comment puts a dot between MsgBox and ProcesoRealizado, but the literal joins
    /// them with no separator. So swapping dots for underscores in a comment does not always
    /// rebuild the key. Copy the literal, not the comment, when the key is needed elsewhere.
    /// </summary>
    public static string backgroundWorkerEscanerSinProc_DoWork_MsgBoxProcesoRealizado { get { return "backgroundWorkerEscanerSinProc_DoWork_MsgBoxProcesoRealizado"; } } //backgroundWorkerEscanerSinProc_DoWork_MsgBox.ProcesoRealizado
    public static string main_DudososToolTip { get { return "main_DudososToolTip"; } } //main.DudososToolTip
    /// <summary>
    /// Property name and literal must change together. Renaming only the property keeps callers
    /// compiling but leaves the old text as the returned value. Editing only the literal changes
    /// the key every caller gets while the name still suggests the old one.
    /// </summary>
    public static string ntnOpcionesColores_TextBlockCopiaElColor_Text { get { return "ntnOpcionesColores_TextBlockCopiaElColor_Text"; } } //ntnOpcionesColores.TextBlockCopiaElColor.Text
    public static string ntnOpcionesColores_btFullAlphaAccept_Content { get { return "ntnOpcionesColores_btFullAlphaAccept_Content"; } } //ntnOpcionesColores.btFullAlphaAccept.Content
    public static string main_TextBoxSeleccionar_Text { get { return "main_TextBoxSeleccionar_Text"; } } //main.TextBoxSeleccionar.Text
    /// <summary>
    /// The numeral is part of the key. RunNota3 here and RunNota2 further down are two separate
    /// keys, and declaration order has no bearing on which one a caller gets.
    /// </summary>
    public static string ntnOpcionesDigitalizacion_RunNota3_Text { get { return "ntnOpcionesDigitalizacion_RunNota3_Text"; } } //ntnOpcionesDigitalizacion.RunNota3.Text
    public static string ntnCtrlDocIdentidadVertical_lbNacimiento_ToolTip { get { return "ntnCtrlDocIdentidadVertical_lbNacimiento_ToolTip"; } } //ntnCtrlDocIdentidadVertical.lbNacimiento.ToolTip
    public static string ntnOpcionesDiccionarios_btnAbrirDiccionarios_ToolTip { get { return "ntnOpcionesDiccionarios_btnAbrirDiccionarios_ToolTip"; } } //ntnOpcionesDiccionarios.btnAbrirDiccionarios.ToolTip
    /// <summary>
    /// This key and the next differ only in their last segment, CodigoQR against Codigo1D. Each
    /// literal stays unique because it equals its property name, and C# forbids two members of one
    /// class with the same name.
    /// </summary>
    public static string UsrCtrlDocIdentidadVerticalCodeBehind_AddCodeBarEnumerable_CodigoQR { get { return "UsrCtrlDocIdentidadVerticalCodeBehind_AddCodeBarEnumerable_CodigoQR"; } } //UsrCtrlDocIdentidadVerticalCodeBehind_AddCodeBarEnumerable.CodigoQR
    public static string UsrCtrlDocIdentidadVerticalCodeBehind_AddCodeBarEnumerable_Codigo1D { get { return "UsrCtrlDocIdentidadVerticalCodeBehind_AddCodeBarEnumerable_Codigo1D"; } } //UsrCtrlDocIdentidadVerticalCodeBehind_AddCodeBarEnumerable.Codigo1D
    public static string main_SplitEndezar_Ambos_Label { get { return "main_SplitEndezar_Ambos_Label"; } } //main.SplitEndezar_Ambos.Label
    public static string MsgBoxPreguntaConCheckNoVolverAMostrar_Si_Content { get { return "MsgBoxPreguntaConCheckNoVolverAMostrar_Si_Content"; } } //MsgBoxPreguntaConCheckNoVolverAMostrar.Si.Content
    /// <summary>
    /// Text2 is declared above Text1. Since every property is read by name, this order changes
    /// nothing, and reordering lines in this class never changes any returned value.
    /// </summary>
    public static string ProcesarArchivoCommand_Execute_TextoBarraEstadoText2 { get { return "ProcesarArchivoCommand_Execute_TextoBarraEstadoText2"; } } //ProcesarArchivoCommand_Execute_TextoBarraEstado.Text2
    public static string ProcesarArchivoCommand_Execute_TextoBarraEstadoText1 { get { return "ProcesarArchivoCommand_Execute_TextoBarraEstadoText1"; } } //ProcesarArchivoCommand_Execute_TextoBarraEstado.Text1
    public static string PedirFecha_BtnAceptar_ToolTip { get { return "PedirFecha_BtnAceptar_ToolTip"; } } //PedirFecha.BtnAceptar.ToolTip
    public static string ntnOpcionesHoteles_chkPreview_Content { get { return "ntnOpcionesHoteles_chkPreview_Content"; } } //ntnOpcionesHoteles.chkPreview.Content
    public static string ntnOpcionesColor_TextBlockCancelLaSeleccion_Text { get { return "ntnOpcionesColor_TextBlockCancelLaSeleccion_Text"; } } //ntnOpcionesColor.TextBlockCancelLaSeleccion.Text
    public static string main_btnTipoDoc_CodBarras_Qr_ToolTip { get { return "main_btnTipoDoc_CodBarras_Qr_ToolTip"; } } //main.btnTipoDoc_CodBarras_Qr.ToolTip
    /// <summary>
    /// The getter has no backing field and evaluates a literal on each read. C# interns string
    /// literals, so every read of this property returns the same string instance and allocates
    /// nothing.
    /// </summary>
    public static string Main_backgroundWorker_RunWorkerCompleted_MsgBoxDocumentosProcesados { get { return "Main_backgroundWorker_RunWorkerCompleted_MsgBoxDocumentosProcesados"; } } //Main_backgroundWorker_RunWorkerCompleted_MsgBox.DocumentosProcesados
    public static string MainCodeBehind_EditorDocIdentidad_Aceptar_MsgBoxSeHa { get { return "MainCodeBehind_EditorDocIdentidad_Aceptar_MsgBoxSeHa"; } } //MainCodeBehind_EditorDocIdentidad_Aceptar_MsgBox.SeHa
    public static string MainCodeBehind_digitalizarCarpetaSinProcesar_MsgBoxDigitalizar { get { return "MainCodeBehind_digitalizarCarpetaSinProcesar_MsgBoxDigitalizar"; } } //MainCodeBehind_digitalizarCarpetaSinProcesar_MsgBox.Digitalizar
    public static string UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxRecorteAnverso { get { return "UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBoxRecorteAnverso"; } } //UsrCtrlVisorDNIVertical_RecortarImagenes_MsgBox.RecorteAnverso
    public static string Main_backgroundWorker_RunWorkerCompleted_MsgBoxProcesoCanceladoProcesarCarpeta { get { return "Main_backgroundWorker_RunWorkerCompleted_MsgBoxProcesoCanceladoProcesarCarpeta"; } } //Main_backgroundWorker_RunWorkerCompleted_MsgBox.ProcesoCanceladoProcesarCarpeta
    public static string ntnOpcionesDigitalizacion_TextBlockConEstaOpcionSe_Text { get { return "ntnOpcionesDigitalizacion_TextBlockConEstaOpcionSe_Text"; } } //ntnOpcionesDigitalizacion.TextBlockConEstaOpcionSe.Text
    public static string ntnOpcionesBarcode_LabelLecturaDeCodigosDeBarras_Content { get { return "ntnOpcionesBarcode_LabelLecturaDeCodigosDeBarras_Content"; } } //ntnOpcionesBarcode.LabelLecturaDeCodigosDeBarras.Content
    /// <summary>
    /// The trailing comment ends in an underscore and 1, while the key ends in 1 directly after
    /// LaImagen. It differs from the RecortarFotos key that ends in plain LaImagen only by that
    /// final digit, so the two are separate keys.
    /// </summary>
    public static string UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxLaImagen1 { get { return "UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxLaImagen1"; } } //UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxLaImagen_1
    public static string main_TextBlockSePodraExtraer_Text { get { return "main_TextBlockSePodraExtraer_Text"; } } //main.TextBlockSePodraExtraer.Text
    public static string UsrCtrlVisorDNIVertical_AutoDeskew_MsgBoxErrorLaImagen { get { return "UsrCtrlVisorDNIVertical_AutoDeskew_MsgBoxErrorLaImagen"; } } //UsrCtrlVisorDNIVertical_AutoDeskew_MsgBox.ErrorLaImagen
    public static string MainCodeBehind_ComprobarSiExisteConfiguracion_MsgBoxDigiConfig { get { return "MainCodeBehind_ComprobarSiExisteConfiguracion_MsgBoxDigiConfig"; } } //MainCodeBehind_ComprobarSiExisteConfiguracion_MsgBox.DigiConfig
    /// <summary>
    /// Here the trailing comment is identical to the key. Keys whose last part names a variable
    /// rather than a control property carry no dotted segment.
    /// </summary>
    public static string UsrCtrlDocIdentidadVerticalCodeBehind_RaiseDescartarEvent_WinTitulo { get { return "UsrCtrlDocIdentidadVerticalCodeBehind_RaiseDescartarEvent_WinTitulo"; } } //UsrCtrlDocIdentidadVerticalCodeBehind_RaiseDescartarEvent_WinTitulo
    public static string MainCodeBehind_EstablecerLabelBotonOCR_BtnHacerOCROcr { get { return "MainCodeBehind_EstablecerLabelBotonOCR_BtnHacerOCROcr"; } } //MainCodeBehind_EstablecerLabelBotonOCR_BtnHacerOCR.Ocr
    public static string main_LabelArrastre_Content { get { return "main_LabelArrastre_Content"; } } //main.LabelArrastre.Content
    public static string ntnCtrlDocIdentidadVertical_lbProvinciaNacimiento_ToolTip { get { return "ntnCtrlDocIdentidadVertical_lbProvinciaNacimiento_ToolTip"; } } //ntnCtrlDocIdentidadVertical.lbProvinciaNacimiento.ToolTip
    public static string ntnOpcionesDigitalizacion_TextBlockSiSeSelecciona_Text { get { return "ntnOpcionesDigitalizacion_TextBlockSiSeSelecciona_Text"; } } //ntnOpcionesDigitalizacion.TextBlockSiSeSelecciona.Text
    public static string ntnOpcionesColores_btFrenteDocPaste_Content { get { return "ntnOpcionesColores_btFrenteDocPaste_Content"; } } //ntnOpcionesColores.btFrenteDocPaste.Content
    public static string ntnOpcionesDigitalizacion_RunNota2_Text { get { return "ntnOpcionesDigitalizacion_RunNota2_Text"; } } //ntnOpcionesDigitalizacion.RunNota2.Text
    /// <summary>
    /// The lowercase e in eDni is kept in both the name and the literal. C# identifiers and ordinal
    /// string comparison are case-sensitive, so eDni and EDni would be two different keys.
    /// </summary>
    public static string main_btnTipoDoc_eDni_Label { get { return "main_btnTipoDoc_eDni_Label"; } } //main.btnTipoDoc_eDni.Label
    public static string ntnOpcionesDigitalizacion_TextBlockSiSeEspecifica_Text { get { return "ntnOpcionesDigitalizacion_TextBlockSiSeEspecifica_Text"; } } //ntnOpcionesDigitalizacion.TextBlockSiSeEspecifica.Text
    public static string ntnOpcionesCarpetas_LabelProcesadas_Content { get { return "ntnOpcionesCarpetas_LabelProcesadas_Content"; } } //ntnOpcionesCarpetas.LabelProcesadas.Content
    public static string ntnOpcionesGeneral_lblCancelarCambios_Content { get { return "ntnOpcionesGeneral_lblCancelarCambios_Content"; } } //ntnOpcionesGeneral.lblCancelarCambios.Content
    /// <summary>
    /// Like the Text2 and Text1 pair for ProcesarArchivoCommand, the suffixes 2 and 1 are plain
    /// parts of distinct keys. Nothing here makes one derive from the other.
    /// </summary>
    public static string Main_backgroundWorker_RunWorkerCompleted_TextoBarraEstadoText2 { get { return "Main_backgroundWorker_RunWorkerCompleted_TextoBarraEstadoText2"; } } //Main_backgroundWorker_RunWorkerCompleted_TextoBarraEstado.Text2
    public static string Main_backgroundWorker_RunWorkerCompleted_TextoBarraEstadoText1 { get { return "Main_backgroundWorker_RunWorkerCompleted_TextoBarraEstadoText1"; } } //Main_backgroundWorker_RunWorkerCompleted_TextoBarraEstado.Text1
    public static string main_RibbonButtonVerAnterior_ToolTipTitle { get { return "main_RibbonButtonVerAnterior_ToolTipTitle"; } } //main.RibbonButtonVerAnterior.ToolTipTitle
    public static string main_BtnHacerOCR2_Label { get { return "main_BtnHacerOCR2_Label"; } } //main.BtnHacerOCR2.Label
    public static string Main_backgroundWorker_RunWorkerCompleted_MsgBoxNoSeHa { get { return "Main_backgroundWorker_RunWorkerCompleted_MsgBoxNoSeHa"; } } //Main_backgroundWorker_RunWorkerCompleted_MsgBox.NoSeHa
    public static string VentanaOpciones_btnCarpetas_Content { get { return "VentanaOpciones_btnCarpetas_Content"; } } //VentanaOpciones.btnCarpetas.Content
    public static string main_btnObtenerDesdeEscaner_Label { get { return "main_btnObtenerDesdeEscaner_Label"; } } //main.btnObtenerDesdeEscaner.Label
    public static string UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxErrorAlRecortar { get { return "UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxErrorAlRecortar"; } } //UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBox.ErrorAlRecortar
    public static string ntnOpcionesColores_TextBlockAsignaEstaZona_Text { get { return "ntnOpcionesColores_TextBlockAsignaEstaZona_Text"; } } //ntnOpcionesColores.TextBlockAsignaEstaZona.Text
    public static string ntnOpcionesGeneral_btnCancelCambios_ToolTip { get { return "ntnOpcionesGeneral_btnCancelCambios_ToolTip"; } } //ntnOpcionesGeneral.btnCancelCambios.ToolTip
    public static string Main_backgroundWorker_RunWorkerCompleted_MsgBoxProcesoCancelado { get { return "Main_backgroundWorker_RunWorkerCompleted_MsgBoxProcesoCancelado"; } } //Main_backgroundWorker_RunWorkerCompleted_MsgBox.ProcesoCancelado
    /// <summary>
    /// The segment BlockSeDebeMarcar lacks the Text prefix that its sibling keys carry. Because the
    /// literal mirrors the name, the key returned is exactly this spelling.
    /// </summary>
    public static string ntnOpcionesDiccionarios_BlockSeDebeMarcar_Text { get { return "ntnOpcionesDiccionarios_BlockSeDebeMarcar_Text"; } } //ntnOpcionesDiccionarios.BlockSeDebeMarcar.Text
    public static string ntnOpcionesBarcode_cmdLaunchActivation_Content { get { return "ntnOpcionesBarcode_cmdLaunchActivation_Content"; } } //ntnOpcionesBarcode.cmdLaunchActivation.Content
    public static string main_BtnVerFotoYFirma_Label { get { return "main_BtnVerFotoYFirma_Label"; } } //main.BtnVerFotoYFirma.Label
    /// <summary>
    /// This is the shortest key, a single segment with no group prefix. A prefix test such as
    /// StartsWith("main_") or StartsWith("ntnOpciones") would not match it.
    /// </summary>
    public static string FromFolder { get { return "FromFolder"; } } //FromFolder
    public static string main_BtnHacerOCR2_ToolTipDescription { get { return "main_BtnHacerOCR2_ToolTipDescription"; } } //main.BtnHacerOCR2.ToolTipDescription
    public static string MainCodeBehind_ResetDocumento_TextoBarraEstado { get { return "MainCodeBehind_ResetDocumento_TextoBarraEstado"; } } //MainCodeBehind_ResetDocumento_TextoBarraEstado
    public static string MainCodeBehind_ProcesarCarpetaSolo_TextoBarraEstado { get { return "MainCodeBehind_ProcesarCarpetaSolo_TextoBarraEstado"; } } //MainCodeBehind_ProcesarCarpetaSolo_TextoBarraEstado
    /// <summary>
    /// The key ends in ToolTipDescription, while the key on the BtnRotateAmbasCarasSplit2 line ends
    /// in ToolTipTitle. The digit 2 and the final segment both belong to the key, so the two never
    /// collide.
    /// </summary>
    public static string main_BtnRotateAmbasCarasSplit_ToolTipDescription { get { return "main_BtnRotateAmbasCarasSplit_ToolTipDescription"; } } //main.BtnRotateAmbasCarasSplit.ToolTipDescription
    public static string backgroundWorkerEscanerSinProc_DoWork_TextoBarraEstadoText { get { return "backgroundWorkerEscanerSinProc_DoWork_TextoBarraEstadoText"; } } //backgroundWorkerEscanerSinProc_DoWork_TextoBarraEstado.Text
    public static string main_cmdDigitalizarSinProcesarCommand_ToolTip { get { return "main_cmdDigitalizarSinProcesarCommand_ToolTip"; } } //main.cmdDigitalizarSinProcesarCommand.ToolTip
    public static string ntnOpcionesDiccionarios_TextBlockEstaOpcion_Text { get { return "ntnOpcionesDiccionarios_TextBlockEstaOpcion_Text"; } } //ntnOpcionesDiccionarios.TextBlockEstaOpcion.Text
    public static string ntnOpcionesCMC7_RunSiHaAdquirido_Text { get { return "ntnOpcionesCMC7_RunSiHaAdquirido_Text"; } } //ntnOpcionesCMC7.RunSiHaAdquirido.Text
    public static string main_BtnVerFotoYFirma_ToolTipTitle { get { return "main_BtnVerFotoYFirma_ToolTipTitle"; } } //main.BtnVerFotoYFirma.ToolTipTitle
    public static string UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxRecorteDeFirma { get { return "UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxRecorteDeFirma"; } } //UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBox.RecorteDeFirma
    /// <summary>
    /// As on the WinTitulo line, the trailing comment repeats the key unchanged. The TextObteniendo
    /// suffix is one segment, with no dot inside it.
    /// </summary>
    public static string backgroundWorkerEscaner_ProgressChanged_TextObteniendo { get { return "backgroundWorkerEscaner_ProgressChanged_TextObteniendo"; } } //backgroundWorkerEscaner_ProgressChanged_TextObteniendo
    public static string main_btnTipoDoc_NIeAntiguo_Label { get { return "main_btnTipoDoc_NIeAntiguo_Label"; } } //main.btnTipoDoc_NIeAntiguo.Label
    public static string main_RibbonApplicationMenuItemAbrir_Header { get { return "main_RibbonApplicationMenuItemAbrir_Header"; } } //main.RibbonApplicationMenuItemAbrir.Header
    public static string SeleccionarDiccionariosARestaurar_TextBlockParaSeleccionar_Text { get { return "SeleccionarDiccionariosARestaurar_TextBlockParaSeleccionar_Text"; } } //SeleccionarDiccionariosARestaurar_TextBlockParaSeleccionar.Text
    public static string ntnOpcionesColores_btFullAlphaPaste1_Content { get { return "ntnOpcionesColores_btFullAlphaPaste1_Content"; } } //ntnOpcionesColores.btFullAlphaPaste1.Content
    public static string ntnOpcionesHoteles_RunGuardiaCivil_Text { get { return "ntnOpcionesHoteles_RunGuardiaCivil_Text"; } } //ntnOpcionesHoteles.RunGuardiaCivil.Text
    public static string MainCodeBehind_BtnObtenerDocumentos_Click_MsgBoxDocumentos { get { return "MainCodeBehind_BtnObtenerDocumentos_Click_MsgBoxDocumentos"; } } //MainCodeBehind_BtnObtenerDocumentos_Click_MsgBox.Documentos
    public static string MainCodeBehind_EditorDocIdentidad_Aceptar_MsgBoxLaDescripcion { get { return "MainCodeBehind_EditorDocIdentidad_Aceptar_MsgBoxLaDescripcion"; } } //MainCodeBehind_EditorDocIdentidad_Aceptar_MsgBox.LaDescripcion
    public static string backgroundWorkerEscaner_RunWorkerCompleted_MsgBoxDocumentos { get { return "backgroundWorkerEscaner_RunWorkerCompleted_MsgBoxDocumentos"; } } //backgroundWorkerEscaner_RunWorkerCompleted_MsgBox.Documentos
    public static string ntnOpcionesDigitalizacion_CancelarCambios_Click_MsgBoxEstaUsted { get { return "ntnOpcionesDigitalizacion_CancelarCambios_Click_MsgBoxEstaUsted"; } } //ntnOpcionesDigitalizacion_CancelarCambios_Click_MsgBox.EstaUsted
    public static string Main_backgroundWorker_RunWorkerCompleted_MsgBoxErrorProcesar { get { return "Main_backgroundWorker_RunWorkerCompleted_MsgBoxErrorProcesar"; } } //Main_backgroundWorker_RunWorkerCompleted_MsgBox.ErrorProcesar
    /// <summary>
    /// There are only two segments here, a group prefix and Sede, with no control or property part.
    /// Key shape varies across the class, so code should not split keys into a fixed number of
    /// parts.
    /// </summary>
    public static string ntnOpcionesAcuseRecibo_Sede { get { return "ntnOpcionesAcuseRecibo_Sede"; } } //ntnOpcionesAcuseRecibo.Sede
    public static string ntnOpcionesFormatoSalida_TextBlockDependiendoDelFormato_Text { get { return "ntnOpcionesFormatoSalida_TextBlockDependiendoDelFormato_Text"; } } //ntnOpcionesFormatoSalida.TextBlockDependiendoDelFormato.Text
    /// <summary>
    /// This is the longest key in the class. C# puts no practical limit on identifier or literal
    /// length, so long keys cost nothing beyond their text, and the trailing comment again adds a
    /// dot before FechaNacimiento.
    /// </summary>
    public static string UsrCtrlDocIdentidadVerticalCodeBehind_txtFechaNacimiento_SelectedDateChanged_MsgBoxFechaNacimiento { get { return "UsrCtrlDocIdentidadVerticalCodeBehind_txtFechaNacimiento_SelectedDateChanged_MsgBoxFechaNacimiento"; } } //UsrCtrlDocIdentidadVerticalCodeBehind_txtFechaNacimiento_SelectedDateChanged_MsgBox.FechaNacimiento
    public static string main_RibbonButtonVerAnterior_Label { get { return "main_RibbonButtonVerAnterior_Label"; } } //main.RibbonButtonVerAnterior.Label
    public static string ntnOpcionesFormatoSalida_TextBlockPermiteCambiar_Text { get { return "ntnOpcionesFormatoSalida_TextBlockPermiteCambiar_Text"; } } //ntnOpcionesFormatoSalida.TextBlockPermiteCambiar.Text
    public static string ntnCtrlDocIdentidadVertical_LabelNumeroDi_ToolTip { get { return "ntnCtrlDocIdentidadVertical_LabelNumeroDi_ToolTip"; } } //ntnCtrlDocIdentidadVertical.LabelNumeroDi.ToolTip
    public static string ntnOpcionesCarpetas_btnSelImgSinProc_ToolTip { get { return "ntnOpcionesCarpetas_btnSelImgSinProc_ToolTip"; } } //ntnOpcionesCarpetas.btnSelImgSinProc.ToolTip
    public static string MainCodeBehind_MostrarFormUpdate_MsgBoxInformacion { get { return "MainCodeBehind_MostrarFormUpdate_MsgBoxInformacion"; } } //MainCodeBehind_MostrarFormUpdate_MsgBox.Informacion
    /// <summary>
    /// This key and the one on the next line differ only by Imagen against Imegen. They are kept as
    /// two distinct keys, and changing either spelling changes the value its callers receive.
    /// </summary>
    public static string UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxLaImagen { get { return "UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxLaImagen"; } } //UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxLaImagen
    public static string UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxLaImegen { get { return "UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxLaImegen"; } } //UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxLaImegen
    public static string main_btnFrenchLang_ToolTip { get { return "main_btnFrenchLang_ToolTip"; } } //main.btnFrenchLang.ToolTip
    public static string aboutGestorDeDocumentos { get { return "aboutGestorDeDocumentos"; } } //aboutGestorDeDocumentos
    public static string main_Inicio_Header { get { return "main_Inicio_Header"; } } //main.Inicio.Header
    public static string ntnOpcionesColores_GroupBoxPerfilDeColores_Header { get { return "ntnOpcionesColores_GroupBoxPerfilDeColores_Header"; } } //ntnOpcionesColores.GroupBoxPerfilDeColores.Header
    public static string main_RibbonToggleButtonVerReverso_ToolTipDescription { get { return "main_RibbonToggleButtonVerReverso_ToolTipDescription"; } } //main.RibbonToggleButtonVerReverso.ToolTipDescription
    public static string ntnOpcionesColores_btFondoDocCancel_Content { get { return "ntnOpcionesColores_btFondoDocCancel_Content"; } } //ntnOpcionesColores.btFondoDocCancel.Content
    /// <summary>
    /// RunMaximizada here and RunMaximized further down are separate properties with separate
    /// literals. Editing one has no effect on the other.
    /// </summary>
    public static string ntnOpcionesVentana_RunMaximizada_Text { get { return "ntnOpcionesVentana_RunMaximizada_Text"; } } //ntnOpcionesVentana.RunMaximizada.Text
    public static string main_RibbonButtonClickRotate90Anverso_Label { get { return "main_RibbonButtonClickRotate90Anverso_Label"; } } //main.RibbonButtonClickRotate90Anverso.Label
    public static string ntnOpcionesColores_TextBlockPegaYSeleciona_Text { get { return "ntnOpcionesColores_TextBlockPegaYSeleciona_Text"; } } //ntnOpcionesColores.TextBlockPegaYSeleciona.Text
    public static string main_BtnRotateAmbasCarasSplit2_ToolTipTitle { get { return "main_BtnRotateAmbasCarasSplit2_ToolTipTitle"; } } //main.BtnRotateAmbasCarasSplit2.ToolTipTitle
    /// <summary>
    /// The prefix starts with a capital M, unlike the many main_ keys. Under case-sensitive
    /// comparison, StartsWith("main_") does not match this key.
    /// </summary>
    public static string Main_RibbonButtonExtraerPhoto_Label { get { return "Main_RibbonButtonExtraerPhoto_Label"; } } //Main.RibbonButtonExtraerPhoto.Label
    public static string ntnOpcionesColores_TextBlockCancelaSeleccionDelColorParaEsta_Text { get { return "ntnOpcionesColores_TextBlockCancelaSeleccionDelColorParaEsta_Text"; } } //ntnOpcionesColores.TextBlockCancelaSeleccionDelColorParaEsta.Text
    public static string main_btnTipoDoc_Automatico_ToolTip { get { return "main_btnTipoDoc_Automatico_ToolTip"; } } //main.btnTipoDoc_Automatico.ToolTip
    /// <summary>
    /// It is named like an enumeration member, but like every other member it is a string property.
    /// Nothing in this class maps an enum value to this key.
    /// </summary>
    public static string EnumCompression_Low { get { return "EnumCompression_Low"; } } //EnumCompression_Low
    public static string ntnOpcionesMain_btnbarcode_Content { get { return "ntnOpcionesMain_btnbarcode_Content"; } } //ntnOpcionesMain.btnbarcode.Content
    public static string ConfirmarAgregarDiccionarios_DataGridTextColumnHeaderTermino { get { return "ConfirmarAgregarDiccionarios_DataGridTextColumnHeaderTermino"; } } //ConfirmarAgregarDiccionarios_DataGridTextColumn.HeaderTermino
    /// <summary>
    /// The prefix is spelled ntnOpciopnesColores, not ntnOpcionesColores as on the other color
    /// keys. A test like StartsWith("ntnOpcionesColores") would not match this literal, and
    /// renaming it changes what every caller gets.
    /// </summary>
    public static string ntnOpciopnesColores_TextBlock_FondoImagenes { get { return "ntnOpciopnesColores_TextBlock_FondoImagenes"; } } //ntnOpciopnesColores.TextBlock.FondoImagenes
    public static string ntnOpcionesBarcode_TextBlockEnEsteMomento_Text { get { return "ntnOpcionesBarcode_TextBlockEnEsteMomento_Text"; } } //ntnOpcionesBarcode.TextBlockEnEsteMomento.Text
    /// <summary>
    /// The final segment SiNo is a single part of the key, not two keys. The trailing comment marks
    /// only the boundary before it with a dot.
    /// </summary>
    public static string MainCodeBehind_MostrarFormUpdate_MsgBoxSiNo { get { return "MainCodeBehind_MostrarFormUpdate_MsgBoxSiNo"; } } //MainCodeBehind_MostrarFormUpdate_MsgBox.SiNo
    public static string ntnOpcionesBarcode_RunUnaCaracteristica_Text { get { return "ntnOpcionesBarcode_RunUnaCaracteristica_Text"; } } //ntnOpcionesBarcode.RunUnaCaracteristica.Text
    public static string ntnCtrlDocIdentidadVertical_LabelTipoDocumento_ToolTip { get { return "ntnCtrlDocIdentidadVertical_LabelTipoDocumento_ToolTip"; } } //ntnCtrlDocIdentidadVertical.LabelTipoDocumento.ToolTip
    public static string ntnOpcionesColores_TextBlockCopiaEl_Text { get { return "ntnOpcionesColores_TextBlockCopiaEl_Text"; } } //ntnOpcionesColores.TextBlockCopiaEl.Text
    public static string ntnOpcionesMain_lblAceptar_Content { get { return "ntnOpcionesMain_lblAceptar_Content"; } } //ntnOpcionesMain.lblAceptar.Content
    public static string main_btnObtenerDesdeArchivo_ToolTipTitle { get { return "main_btnObtenerDesdeArchivo_ToolTipTitle"; } } //main.btnObtenerDesdeArchivo.ToolTipTitle
    public static string WpfAboutBoxDigiIdentidad_versionLabel_Content { get { return "WpfAboutBoxDigiIdentidad_versionLabel_Content"; } } //WpfAboutBoxDigiIdentidad.versionLabel.Content
    public static string main_TxtNumDocDigitalizar_ToolTip { get { return "main_TxtNumDocDigitalizar_ToolTip"; } } //main.TxtNumDocDigitalizar.ToolTip
    /// <summary>
    /// The trailing comment shows a MsgBox segment that the returned literal does not contain.
    /// Callers receive the literal exactly as written, without MsgBox.
    /// </summary>
    public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElFormatoFechaNacimiento { get { return "UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElFormatoFechaNacimiento"; } } //UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_MsgBox.ElFormatoFechaNacimiento
    public static string MainCodeBehind_CerrarDocumento_MsgBoxGuardar { get { return "MainCodeBehind_CerrarDocumento_MsgBoxGuardar"; } } //MainCodeBehind_CerrarDocumento_MsgBox.Guardar
    public static string main_RibbonButtonClickRotate180_Label { get { return "main_RibbonButtonClickRotate180_Label"; } } //main.RibbonButtonClickRotate180.Label
    public static string UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxCatchError { get { return "UsrCtrlVisorDNIVertical_RecortarFotos_MsgBoxCatchError"; } } //UsrCtrlVisorDNIVertical_RecortarFotos_MsgBox.CatchError
    public static string main_Alternar_Header { get { return "main_Alternar_Header"; } } //main.Alternar.Header
    /// <summary>
    /// The lowercase d in ntnOpcionesdigitalizacion sets this key apart from the
    /// ntnOpcionesDigitalizacion group under case-sensitive comparison. Keep the casing in both
    /// places when editing.
    /// </summary>
    public static string ntnOpcionesdigitalizacion_Reload_ToolTip { get { return "ntnOpcionesdigitalizacion_Reload_ToolTip"; } } //ntnOpcionesdigitalizacion.Reload.ToolTip
    public static string PedirFecha_LabelGestionHotelera_Content { get { return "PedirFecha_LabelGestionHotelera_Content"; } } //PedirFecha.LabelGestionHotelera.Content
    public static string backgroundWorkerEscaner_RunWorkerCompleted_MsgBoxDeseaProcesar { get { return "backgroundWorkerEscaner_RunWorkerCompleted_MsgBoxDeseaProcesar"; } } //backgroundWorkerEscaner_RunWorkerCompleted_MsgBox.DeseaProcesar
    public static string ConfirmarAgregarDiccionarios_Aceptar_Click_textoPregunta2 { get { return "ConfirmarAgregarDiccionarios_Aceptar_Click_textoPregunta2"; } } //ConfirmarAgregarDiccionarios_Aceptar_Click_textoPregunta2
    public static string main_btnTipoDoc_Dni_Label { get { return "main_btnTipoDoc_Dni_Label"; } } //main.btnTipoDoc_Dni.Label
    public static string VentanaOpciones_btnCerrar_Click_MsgBoxSiLosCambios { get { return "VentanaOpciones_btnCerrar_Click_MsgBoxSiLosCambios"; } } //VentanaOpciones_btnCerrar_Click_MsgBox.SiLosCambios
    public static string ntnOpcionesColores_btCargarPerfilColores_Content { get { return "ntnOpcionesColores_btCargarPerfilColores_Content"; } } //ntnOpcionesColores.btCargarPerfilColores.Content
    public static string ntnOpcionesVentana_TextBlockParaQue_Text { get { return "ntnOpcionesVentana_TextBlockParaQue_Text"; } } //ntnOpcionesVentana.TextBlockParaQue.Text
    /// <summary>
    /// Segments such as GrandesCiudades are ordinary text inside the key. The getter returns the
    /// whole literal and does no lookup or formatting of its own.
    /// </summary>
    public static string SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_GrandesCiudades { get { return "SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_GrandesCiudades"; } } //SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios.GrandesCiudades
    public static string ntnOpcionesCMC7_TextBlockEnEsteMomento_Text { get { return "ntnOpcionesCMC7_TextBlockEnEsteMomento_Text"; } } //ntnOpcionesCMC7.TextBlockEnEsteMomento.Text
    public static string MainCodeBehind_EditorDocIdentidad_Descartar_MsgBoxElDocumento { get { return "MainCodeBehind_EditorDocIdentidad_Descartar_MsgBoxElDocumento"; } } //MainCodeBehind_EditorDocIdentidad_Descartar_MsgBox.ElDocumento
    public static string main_RibbonButtonClickRotate90_Label { get { return "main_RibbonButtonClickRotate90_Label"; } } //main.RibbonButtonClickRotate90.Label
    public static string ntnOpcionesColoresCodeBehind_CancelarCambiosClick_MsgBoxSeRestableceran { get { return "ntnOpcionesColoresCodeBehind_CancelarCambiosClick_MsgBoxSeRestableceran"; } } //ntnOpcionesColoresCodeBehind_CancelarCambiosClick_MsgBox.SeRestableceran
    public static string main_RibbonApplicationMenuItemCerrar_Header { get { return "main_RibbonApplicationMenuItemCerrar_Header"; } } //main.RibbonApplicationMenuItemCerrar.Header
    public static string main_TextBlockExtraerFirma_Text { get { return "main_TextBlockExtraerFirma_Text"; } } //main.TextBlockExtraerFirma.Text
    public static string ntnCtrlDocIdentidadVertical_LbDomicilio_ToolTip { get { return "ntnCtrlDocIdentidadVertical_LbDomicilio_ToolTip"; } } //ntnCtrlDocIdentidadVertical.LbDomicilio.ToolTip
    public static string main_RibbonToggleButtonVerDosCaras_ToolTipDescription { get { return "main_RibbonToggleButtonVerDosCaras_ToolTipDescription"; } } //main.RibbonToggleButtonVerDosCaras.ToolTipDescription
    /// <summary>
    /// Unlike most keys from the same screen, this one has no trailing control-property segment
    /// such as _Content or _Text. It ends at the control name.
    /// </summary>
    public static string ntnOpcionesFormatoSalida_lblEscanIdentidad { get { return "ntnOpcionesFormatoSalida_lblEscanIdentidad"; } } //ntnOpcionesFormatoSalida.lblEscanIdentidad
    /// <summary>
    /// This key ends in _Text, while its btFrenteDocCancel and btFondoDocCancel siblings end in
    /// _Content. The suffix is part of the key, so it must be copied exactly.
    /// </summary>
    public static string ntnOpcionesColores_btFondoMiniCancel_Text { get { return "ntnOpcionesColores_btFondoMiniCancel_Text"; } } //ntnOpcionesColores.btFondoMiniCancel.Text
    public static string ntnOpcionesColores_btFrenteDocCancel_Content { get { return "ntnOpcionesColores_btFrenteDocCancel_Content"; } } //ntnOpcionesColores.btFrenteDocCancel.Content
    public static string ntnOpcionesDigitalizacion_pnlNombreEscaner_Content { get { return "ntnOpcionesDigitalizacion_pnlNombreEscaner_Content"; } } //ntnOpcionesDigitalizacion.pnlNombreEscaner.Content
    public static string ntnCtrlDocIdentidadVertical_txtApellido2CaraB_ToolTip { get { return "ntnCtrlDocIdentidadVertical_txtApellido2CaraB_ToolTip"; } } //ntnCtrlDocIdentidadVertical.txtApellido2CaraB.ToolTip
    public static string ntnOpcionesCMC7_RunAdquirirse_Text { get { return "ntnOpcionesCMC7_RunAdquirirse_Text"; } } //ntnOpcionesCMC7.RunAdquirirse.Text
    /// <summary>
    /// This is the English-spelled counterpart in form only. The class does not link it to the
    /// RunMaximizada key, and each returns its own literal.
    /// </summary>
    public static string ntnOpcionesVentana_RunMaximized_Text { get { return "ntnOpcionesVentana_RunMaximized_Text"; } } //ntnOpcionesVentana.RunMaximized.Text
    public static string ntnOpcionesVentana_TextBlockSiSeTilda_Text { get { return "ntnOpcionesVentana_TextBlockSiSeTilda_Text"; } } //ntnOpcionesVentana.TextBlockSiSeTilda.Text
    public static string main_BtnRotateReverso_Label { get { return "main_BtnRotateReverso_Label"; } } //main.BtnRotateReverso.Label
    public static string ntnOpcionesFormatoSalida_TextBlockRecorta_Text { get { return "ntnOpcionesFormatoSalida_TextBlockRecorta_Text"; } } //ntnOpcionesFormatoSalida.TextBlockRecorta.Text
    public static string ntnOpcionesColores_btFullAlphaCopy_Content { get { return "ntnOpcionesColores_btFullAlphaCopy_Content"; } } //ntnOpcionesColores.btFullAlphaCopy.Content
    public static string ntnOpcionesVentana_RunMinimizadoAlAbrir_Text { get { return "ntnOpcionesVentana_RunMinimizadoAlAbrir_Text"; } } //ntnOpcionesVentana.RunMinimizadoAlAbrir.Text
    public static string InformacionImagenCargada_LabelDatosDeLasImagenes_Content { get { return "InformacionImagenCargada_LabelDatosDeLasImagenes_Content"; } } //InformacionImagenCargada_LabelDatosDeLasImagenes.Content
    public static string UsrCtrlImageInfo_lblExtTitle_Content { get { return "UsrCtrlImageInfo_lblExtTitle_Content"; } } //UsrCtrlImageInfo_lblExtTitle.Content
    /// <summary>
    /// As on the ElFormatoFechaNacimiento line, the dotted comment includes a MsgBox segment that
    /// the literal lacks. The returned key ends in ValidarCampos_LaLocalidad.
    /// </summary>
    public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_LaLocalidad { get { return "UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_LaLocalidad"; } } //UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_MsgBox.LaLocalidad
    public static string ProcesarEscanerCommand_Execute_MsgBoxNoEs { get { return "ProcesarEscanerCommand_Execute_MsgBoxNoEs"; } } //ProcesarEscanerCommand_Execute_MsgBox.NoEs
    public static string ntnOpcionesColores_TextBlockAsignaEstaZonaEl_Text { get { return "ntnOpcionesColores_TextBlockAsignaEstaZonaEl_Text"; } } //ntnOpcionesColores.TextBlockAsignaEstaZonaEl.Text
    /// <summary>
    /// This is the third key under the AddCodeBarEnumerable prefix, next to CodigoQR and Codigo1D.
    /// The digits in PDF417 belong to the key and are not parsed.
    /// </summary>
    public static string UsrCtrlDocIdentidadVerticalCodeBehind_AddCodeBarEnumerable_CodigoPDF417 { get { return "UsrCtrlDocIdentidadVerticalCodeBehind_AddCodeBarEnumerable_CodigoPDF417"; } } //UsrCtrlDocIdentidadVerticalCodeBehind_AddCodeBarEnumerable.CodigoPDF417
    public static string backgroundWorkerEscanerSinProc_DoWork_MsgBoxDigitalizar { get { return "backgroundWorkerEscanerSinProc_DoWork_MsgBoxDigitalizar"; } } //backgroundWorkerEscanerSinProc_DoWork_MsgBox.Digitalizar
    public static string main_BtnEnderar_Ambos_Label { get { return "main_BtnEnderar_Ambos_Label"; } } //main.BtnEnderar_Ambos.Label
    public static string ConfirmarAgregarDiccionarios_LabelAgregarTerminos_Content { get { return "ConfirmarAgregarDiccionarios_LabelAgregarTerminos_Content"; } } //ConfirmarAgregarDiccionarios_LabelAgregarTerminos.Content
    /// <summary>
    /// The String segment is part of the key text and says nothing about the property type. Every
    /// member here is typed string.
    /// </summary>
    public static string ntnOpcionesMain_GuardarOpciones_StringSiLosCambios { get { return "ntnOpcionesMain_GuardarOpciones_StringSiLosCambios"; } } //ntnOpcionesMain_GuardarOpciones_String.SiLosCambios
    public static string ntnCtrlDocIdentidadVertical_BtnDescartar_ToolTip { get { return "ntnCtrlDocIdentidadVertical_BtnDescartar_ToolTip"; } } //ntnCtrlDocIdentidadVertical.BtnDescartar.ToolTip
    public static string main_btnTipoDoc_Dni_ToolTip { get { return "main_btnTipoDoc_Dni_ToolTip"; } } //main.btnTipoDoc_Dni.ToolTip
    public static string ntnOpcionesBarcode_RunCodigosDeBarras_Text { get { return "ntnOpcionesBarcode_RunCodigosDeBarras_Text"; } } //ntnOpcionesBarcode.RunCodigosDeBarras.Text
    public static string ntnOpcionesColores_TextBlockCancelaLaSeleccionDel_Text { get { return "ntnOpcionesColores_TextBlockCancelaLaSeleccionDel_Text"; } } //ntnOpcionesColores.TextBlockCancelaLaSeleccionDel.Text
    /// <summary>
    /// The name and literal contain the non-ASCII letter ó. C# allows Unicode letters in
    /// identifiers, but the file must be saved in an encoding that keeps it, or the literal and the
    /// name will no longer match this spelling.
    /// </summary>
    public static string main_TextBlockSiEstaActivadaLaOpción_Text { get { return "main_TextBlockSiEstaActivadaLaOpción_Text"; } } //main.TextBlockSiEstaActivadaLaOpción.Text
    public static string ntnOpcionesCMC7_RunUnTiempoLimitado_Text { get { return "ntnOpcionesCMC7_RunUnTiempoLimitado_Text"; } } //ntnOpcionesCMC7.RunUnTiempoLimitado.Text
    public static string backgroundWorkerEscaner_RunWorkerCompleted_ProcesarDesde { get { return "backgroundWorkerEscaner_RunWorkerCompleted_ProcesarDesde"; } } //backgroundWorkerEscaner_RunWorkerCompleted_ProcesarDesde
    /// <summary>
    /// The getter takes no arguments and reads no configuration. The returned value is fixed at
    /// compile time and is the same for every caller and every culture.
    /// </summary>
    public static string VentanaLicenciaNoValida_LabelDigiIdentidad_Content { get { return "VentanaLicenciaNoValida_LabelDigiIdentidad_Content"; } } //VentanaLicenciaNoValida_LabelDigiIdentidad.Content
    public static string ntnOpcionesHoteles_LabelOpciones_Content { get { return "ntnOpcionesHoteles_LabelOpciones_Content"; } } //ntnOpcionesHoteles.LabelOpciones.Content
    public static string ntnOpcionesHoteles_RunEnEspana_Text { get { return "ntnOpcionesHoteles_RunEnEspana_Text"; } } //ntnOpcionesHoteles.RunEnEspana.Text
    public static string ntnOpcionesDiccionarios_lblAbrirDiccionarios_Content { get { return "ntnOpcionesDiccionarios_lblAbrirDiccionarios_Content"; } } //ntnOpcionesDiccionarios.lblAbrirDiccionarios.Content
    public static string ntnOpcionesColores_TextBlockPegaSeleccionaEsta_Text { get { return "ntnOpcionesColores_TextBlockPegaSeleccionaEsta_Text"; } } //ntnOpcionesColores.TextBlockPegaSeleccionaEsta.Text
    public static string ntnOpcionesGeneralCodeBehind_btnCancelCambios_Click_MsgBoxEstaUstedSeguro { get { return "ntnOpcionesGeneralCodeBehind_btnCancelCambios_Click_MsgBoxEstaUstedSeguro"; } } //ntnOpcionesGeneralCodeBehind_btnCancelCambios_Click_MsgBox.EstaUstedSeguro
    /// <summary>
    /// This is the last key in this declaration. Since the class is partial, adding a key means
    /// adding one more property whose literal matches its name, and the name must be unique across
    /// all parts of ResourceKeys.
    /// </summary>
    public static string ntnOpcionesDiccionariosCodeBehind_CancelarCambios_Click_MsgBoxEstaUsted { get { return "ntnOpcionesDiccionariosCodeBehind_CancelarCambios_Click_MsgBoxEstaUsted"; } } //ntnOpcionesDiccionariosCodeBehind_CancelarCambios_Click_MsgBox.EstaUsted
}
