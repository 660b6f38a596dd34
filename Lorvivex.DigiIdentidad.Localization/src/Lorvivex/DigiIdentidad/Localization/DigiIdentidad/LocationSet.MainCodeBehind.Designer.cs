namespace Lorvivex.DigiIdentidad.Localization.DigiIdentidad
{
    public partial class LocationSet {

        public static string main_RibbonButtonDiccionarios_Label {
            get {
                return ResourceManager.GetString("main_RibbonButtonDiccionarios_Label", resourceCulture);
            }
        }
        
        public static string main_RibbonButtonDiccionarios_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_RibbonButtonDiccionarios_ToolTipDescription", resourceCulture);
            }
        }
        
        public static string main_RibbonButtonDiccionarios_toolTipTitle {
            get {
                return ResourceManager.GetString("main_RibbonButtonDiccionarios_toolTipTitle", resourceCulture);
            }
        }
        
        public static string main_RibbonButtonDocumentoSiguiente_Label {
            get {
                return ResourceManager.GetString("main_RibbonButtonDocumentoSiguiente_Label", resourceCulture);
            }
        }
        
        public static string main_RibbonButtonDocumentoSiguiente_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_RibbonButtonDocumentoSiguiente_ToolTipDescription", resourceCulture);
            }
        }
        
        public static string main_RibbonButtonDocumentoSiguiente_TooltTipTitle {
            get {
                return ResourceManager.GetString("main_RibbonButtonDocumentoSiguiente_TooltTipTitle", resourceCulture);
            }
        }
        
        public static string Main_RibbonButtonExtraerPhoto_Label {
            get {
                return ResourceManager.GetString("Main_RibbonButtonExtraerPhoto_Label", resourceCulture);
            }
        }
        
        public static string main_RibbonButtonMostrarManual_Label {
            get {
                return ResourceManager.GetString("main_RibbonButtonMostrarManual_Label", resourceCulture);
            }
        }
        
        public static string main_RibbonButtonRotate180_Label {
            get {
                return ResourceManager.GetString("main_RibbonButtonRotate180_Label", resourceCulture);
            }
        }
        
        public static string main_RibbonButtonRotate270_Label {
            get {
                return ResourceManager.GetString("main_RibbonButtonRotate270_Label", resourceCulture);
            }
        }
        
        public static string main_RibbonButtonRotate90_Label {
            get {
                return ResourceManager.GetString("main_RibbonButtonRotate90_Label", resourceCulture);
            }
        }
        
        public static string main_RibbonButtonSalir_Click_Label {
            get {
                return ResourceManager.GetString("main_RibbonButtonSalir_Click_Label", resourceCulture);
            }
        }
        
        public static string main_RibbonButtonSiguiente_Label {
            get {
                return ResourceManager.GetString("main_RibbonButtonSiguiente_Label", resourceCulture);
            }
        }
        
        public static string main_RibbonButtonSiguiente_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_RibbonButtonSiguiente_ToolTipDescription", resourceCulture);
            }
        }
        
        public static string main_RibbonButtonSiguiente_ToolTipTitle {
            get {
                return ResourceManager.GetString("main_RibbonButtonSiguiente_ToolTipTitle", resourceCulture);
            }
        }
        
        public static string main_RibbonButtonUpdate_Label {
            get {
                return ResourceManager.GetString("main_RibbonButtonUpdate_Label", resourceCulture);
            }
        }
        
        public static string main_RibbonButtonVerAnterior_Label {
            get {
                return ResourceManager.GetString("main_RibbonButtonVerAnterior_Label", resourceCulture);
            }
        }
        
        public static string main_RibbonButtonVerAnterior_ToolTipDescrtiption {
            get {
                return ResourceManager.GetString("main_RibbonButtonVerAnterior_ToolTipDescrtiption", resourceCulture);
            }
        }
        
        public static string main_RibbonButtonVerAnterior_ToolTipTitle {
            get {
                return ResourceManager.GetString("main_RibbonButtonVerAnterior_ToolTipTitle", resourceCulture);
            }
        }
        
        public static string main_RibbonGroup_HeaderProcesar {
            get {
                return ResourceManager.GetString("main_RibbonGroup_HeaderProcesar", resourceCulture);
            }
        }
        
        public static string main_RibbonGroupArchivo_Header {
            get {
                return ResourceManager.GetString("main_RibbonGroupArchivo_Header", resourceCulture);
            }
        }
        
        public static string main_RibbonGroupColorTerapia_Header {
            get {
                return ResourceManager.GetString("main_RibbonGroupColorTerapia_Header", resourceCulture);
            }
        }
        
        public static string main_RibbonGroupDigitalizar_Header {
            get {
                return ResourceManager.GetString("main_RibbonGroupDigitalizar_Header", resourceCulture);
            }
        }
        
        public static string main_RibbonGroupDocumentos_Header {
            get {
                return ResourceManager.GetString("main_RibbonGroupDocumentos_Header", resourceCulture);
            }
        }
        
        public static string main_RibbonGroupEditar_Header {
            get {
                return ResourceManager.GetString("main_RibbonGroupEditar_Header", resourceCulture);
            }
        }
        
        public static string main_RibbonGroupImagenes_Header {
            get {
                return ResourceManager.GetString("main_RibbonGroupImagenes_Header", resourceCulture);
            }
        }
        
        public static string main_RibbonGroupRotar_Header {
            get {
                return ResourceManager.GetString("main_RibbonGroupRotar_Header", resourceCulture);
            }
        }
        
        public static string main_RibbonGroupVer_Header {
            get {
                return ResourceManager.GetString("main_RibbonGroupVer_Header", resourceCulture);
            }
        }
        
        public static string main_RibbonTabEditar_Header {
            get {
                return ResourceManager.GetString("main_RibbonTabEditar_Header", resourceCulture);
            }
        }
        
        public static string main_RibbonToggleButtonVerAnverso_Label {
            get {
                return ResourceManager.GetString("main_RibbonToggleButtonVerAnverso_Label", resourceCulture);
            }
        }
        
        public static string main_RibbonToggleButtonVerAnverso_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_RibbonToggleButtonVerAnverso_ToolTipDescription", resourceCulture);
            }
        }
        
        public static string main_RibbonToggleButtonVerAnverso_ToolTipTitle {
            get {
                return ResourceManager.GetString("main_RibbonToggleButtonVerAnverso_ToolTipTitle", resourceCulture);
            }
        }
        
        public static string main_RibbonToggleButtonVerDosCaras_Label {
            get {
                return ResourceManager.GetString("main_RibbonToggleButtonVerDosCaras_Label", resourceCulture);
            }
        }
        
        public static string main_RibbonToggleButtonVerDosCaras_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_RibbonToggleButtonVerDosCaras_ToolTipDescription", resourceCulture);
            }
        }
        
        public static string main_RibbonToggleButtonVerDosCaras_ToolTipTitle {
            get {
                return ResourceManager.GetString("main_RibbonToggleButtonVerDosCaras_ToolTipTitle", resourceCulture);
            }
        }
        
        public static string main_RibbonToggleButtonVerReverso_Label {
            get {
                return ResourceManager.GetString("main_RibbonToggleButtonVerReverso_Label", resourceCulture);
            }
        }
        
        public static string main_RibbonToggleButtonVerReverso_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_RibbonToggleButtonVerReverso_ToolTipDescription", resourceCulture);
            }
        }
        
        public static string main_RibbonToggleButtonVerReverso_ToolTipTitle {
            get {
                return ResourceManager.GetString("main_RibbonToggleButtonVerReverso_ToolTipTitle", resourceCulture);
            }
        }
        
        public static string main_RibbonToolTipPerfilDeColores_Description {
            get {
                return ResourceManager.GetString("main_RibbonToolTipPerfilDeColores_Description", resourceCulture);
            }
        }
        
        public static string main_RibbonToolTipPerfilDeColores_Title {
            get {
                return ResourceManager.GetString("main_RibbonToolTipPerfilDeColores_Title", resourceCulture);
            }
        }
        
        public static string main_RunTextBlockYDespuesDeRealizar_Text {
            get {
                return ResourceManager.GetString("main_RunTextBlockYDespuesDeRealizar_Text", resourceCulture);
            }
        }
        
        public static string main_RunTextBlockYUnaVezHecho_Text {
            get {
                return ResourceManager.GetString("main_RunTextBlockYUnaVezHecho_Text", resourceCulture);
            }
        }
        
        public static string Main_SelectButtonImageToolTip {
            get {
                return ResourceManager.GetString("Main_SelectButtonImageToolTip", resourceCulture);
            }
        }
        
        public static string main_SplitEndezar_Ambos_Label {
            get {
                return ResourceManager.GetString("main_SplitEndezar_Ambos_Label", resourceCulture);
            }
        }
        
        public static string main_SplitEndezar_Ambos_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_SplitEndezar_Ambos_ToolTipDescription", resourceCulture);
            }
        }
        
        public static string main_SplitEndezar_Ambos_TooltipTitle {
            get {
                return ResourceManager.GetString("main_SplitEndezar_Ambos_TooltipTitle", resourceCulture);
            }
        }
        
        public static string main_TextBlockEsteBotonEstara_Text {
            get {
                return ResourceManager.GetString("main_TextBlockEsteBotonEstara_Text", resourceCulture);
            }
        }
        
        public static string main_TextBlockExtraerDocumenrtos_Text {
            get {
                return ResourceManager.GetString("main_TextBlockExtraerDocumenrtos_Text", resourceCulture);
            }
        }
        
        public static string main_TextBlockExtraerFirma_Text {
            get {
                return ResourceManager.GetString("main_TextBlockExtraerFirma_Text", resourceCulture);
            }
        }
        
        public static string main_TextBlockLosArchivosSonDejadosEn_Text {
            get {
                return ResourceManager.GetString("main_TextBlockLosArchivosSonDejadosEn_Text", resourceCulture);
            }
        }
        
        public static string main_TextBlockMedianteEsteBoton_Text {
            get {
                return ResourceManager.GetString("main_TextBlockMedianteEsteBoton_Text", resourceCulture);
            }
        }
        
        public static string main_TextBlockMedianteEsteBotonSiSe_Text {
            get {
                return ResourceManager.GetString("main_TextBlockMedianteEsteBotonSiSe_Text", resourceCulture);
            }
        }
        
        public static string main_TextBlockOParaLaLecturaDecodigos_Text {
            get {
                return ResourceManager.GetString("main_TextBlockOParaLaLecturaDecodigos_Text", resourceCulture);
            }
        }
        
        public static string main_TextBlockParaExtraerLaFoto_Text {
            get {
                return ResourceManager.GetString("main_TextBlockParaExtraerLaFoto_Text", resourceCulture);
            }
        }
        
        public static string main_TextBlockPerfilDeColores_Text {
            get {
                return ResourceManager.GetString("main_TextBlockPerfilDeColores_Text", resourceCulture);
            }
        }
        
        public static string main_TextBlockPermiteSelecionarUnAreaDeLa_Text {
            get {
                return ResourceManager.GetString("main_TextBlockPermiteSelecionarUnAreaDeLa_Text", resourceCulture);
            }
        }
        
        public static string main_TextBlockSePodraExtraer_Text {
            get {
                return ResourceManager.GetString("main_TextBlockSePodraExtraer_Text", resourceCulture);
            }
        }
        
        public static string main_TextBlockSePodraExtraerEsaArea_Text {
            get {
                return ResourceManager.GetString("main_TextBlockSePodraExtraerEsaArea_Text", resourceCulture);
            }
        }
        
        public static string main_TextBlockSiEstaActivadaLaOpción_Text {
            get {
                return ResourceManager.GetString("main_TextBlockSiEstaActivadaLaOpción_Text", resourceCulture);
            }
        }
        
        public static string main_TextBoxSeleccionar_Text {
            get {
                return ResourceManager.GetString("main_TextBoxSeleccionar_Text", resourceCulture);
            }
        }
        
        public static string main_TextoBarraEstado_Text {
            get {
                return ResourceManager.GetString("main_TextoBarraEstado_Text", resourceCulture);
            }
        }
        
        public static string main_ThumbButtonInfoDigitalizarCarpetaSinProcesar_Description {
            get {
                return ResourceManager.GetString("main_ThumbButtonInfoDigitalizarCarpetaSinProcesar_Description", resourceCulture);
            }
        }
        
        public static string main_ThumbButtonInfoProcesarDesdeEscaner_Description {
            get {
                return ResourceManager.GetString("main_ThumbButtonInfoProcesarDesdeEscaner_Description", resourceCulture);
            }
        }
        
        public static string main_TxtBuscar_ToolTip {
            get {
                return ResourceManager.GetString("main_TxtBuscar_ToolTip", resourceCulture);
            }
        }
        
        public static string main_TxtBuscarQuickAccestoolBar_ToolTip {
            get {
                return ResourceManager.GetString("main_TxtBuscarQuickAccestoolBar_ToolTip", resourceCulture);
            }
        }
        
        public static string main_TxtNumDocDigitalizar_ToolTip {
            get {
                return ResourceManager.GetString("main_TxtNumDocDigitalizar_ToolTip", resourceCulture);
            }
        }
        
        public static string main_Ver_Header {
            get {
                return ResourceManager.GetString("main_Ver_Header", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_AbrirDesdeXML_MsgBoxDocumentoNo {
            get {
                return ResourceManager.GetString("MainCodeBehind_AbrirDesdeXML_MsgBoxDocumentoNo", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_AbrirDesdeXML_MsgBoxErrorAlCargar {
            get {
                return ResourceManager.GetString("MainCodeBehind_AbrirDesdeXML_MsgBoxErrorAlCargar", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_AbrirDesdeXML_MsgBoxNoSeHa {
            get {
                return ResourceManager.GetString("MainCodeBehind_AbrirDesdeXML_MsgBoxNoSeHa", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_AbrirDesdeXML_TextoBarraEstadoText {
            get {
                return ResourceManager.GetString("MainCodeBehind_AbrirDesdeXML_TextoBarraEstadoText", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_AbrirDocumento_Click_dlgTitle {
            get {
                return ResourceManager.GetString("MainCodeBehind_AbrirDocumento_Click_dlgTitle", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_ArchivoCreado_MsgBoxNoSeHa {
            get {
                return ResourceManager.GetString("MainCodeBehind_ArchivoCreado_MsgBoxNoSeHa", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_BtnObtenerDocumentos_Click_MsgBoxDocumentos {
            get {
                return ResourceManager.GetString("MainCodeBehind_BtnObtenerDocumentos_Click_MsgBoxDocumentos", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_BtnObtenerDocumentos_Click_MsgBoxProcesoCompletado {
            get {
                return ResourceManager.GetString("MainCodeBehind_BtnObtenerDocumentos_Click_MsgBoxProcesoCompletado", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_CerrarDocumento_MsgBoxDeseaGuardar {
            get {
                return ResourceManager.GetString("MainCodeBehind_CerrarDocumento_MsgBoxDeseaGuardar", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_CerrarDocumento_MsgBoxGuardar {
            get {
                return ResourceManager.GetString("MainCodeBehind_CerrarDocumento_MsgBoxGuardar", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_CerrarDocumento_MsgBoxLosCambios {
            get {
                return ResourceManager.GetString("MainCodeBehind_CerrarDocumento_MsgBoxLosCambios", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_CerrarDocumento_TextoBarraEstado {
            get {
                return ResourceManager.GetString("MainCodeBehind_CerrarDocumento_TextoBarraEstado", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_CmbPerfiles_SelectionChanged_MsgBoxNoHa {
            get {
                return ResourceManager.GetString("MainCodeBehind_CmbPerfiles_SelectionChanged_MsgBoxNoHa", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_CmbPerfiles_SelectionChanged_MsgBoxPerfil {
            get {
                return ResourceManager.GetString("MainCodeBehind_CmbPerfiles_SelectionChanged_MsgBoxPerfil", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_ComprobarSiExisteConfiguracion_MsgBoxDigiConfig {
            get {
                return ResourceManager.GetString("MainCodeBehind_ComprobarSiExisteConfiguracion_MsgBoxDigiConfig", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_ComprobarSiExisteConfiguracion_MsgBoxNoSeHa {
            get {
                return ResourceManager.GetString("MainCodeBehind_ComprobarSiExisteConfiguracion_MsgBoxNoSeHa", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_CopiarDirectorioConfiguracionUSuario_MsgBoxDigiIdentidad {
            get {
                return ResourceManager.GetString("MainCodeBehind_CopiarDirectorioConfiguracionUSuario_MsgBoxDigiIdentidad", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_CopiarDirectorioConfiguracionUSuario_MsgBoxNoSeHan {
            get {
                return ResourceManager.GetString("MainCodeBehind_CopiarDirectorioConfiguracionUSuario_MsgBoxNoSeHan", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_CopiarDirectorioConfiguracionUSuario_StringMsg1 {
            get {
                return ResourceManager.GetString("MainCodeBehind_CopiarDirectorioConfiguracionUSuario_StringMsg1", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_CopiarDirectorioConfiguracionUSuario_StringMsg2 {
            get {
                return ResourceManager.GetString("MainCodeBehind_CopiarDirectorioConfiguracionUSuario_StringMsg2", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_CopiarDirectorioConfiguracionUSuario_StringMsg3 {
            get {
                return ResourceManager.GetString("MainCodeBehind_CopiarDirectorioConfiguracionUSuario_StringMsg3", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_digitalizarCarpetaSinProcesar_MsgBoxDigitalizar {
            get {
                return ResourceManager.GetString("MainCodeBehind_digitalizarCarpetaSinProcesar_MsgBoxDigitalizar", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_digitalizarCarpetaSinProcesar_MsgBoxProceso {
            get {
                return ResourceManager.GetString("MainCodeBehind_digitalizarCarpetaSinProcesar_MsgBoxProceso", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_EditorDocIdentidad_Aceptar_MsgBoxLaDescripcion {
            get {
                return ResourceManager.GetString("MainCodeBehind_EditorDocIdentidad_Aceptar_MsgBoxLaDescripcion", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_EditorDocIdentidad_Aceptar_MsgBoxNoSePuede {
            get {
                return ResourceManager.GetString("MainCodeBehind_EditorDocIdentidad_Aceptar_MsgBoxNoSePuede", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_EditorDocIdentidad_Aceptar_MsgBoxRelleneEl {
            get {
                return ResourceManager.GetString("MainCodeBehind_EditorDocIdentidad_Aceptar_MsgBoxRelleneEl", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_EditorDocIdentidad_Aceptar_MsgBoxSeHa {
            get {
                return ResourceManager.GetString("MainCodeBehind_EditorDocIdentidad_Aceptar_MsgBoxSeHa", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_EditorDocIdentidad_Aceptar_TextoBarraEstado {
            get {
                return ResourceManager.GetString("MainCodeBehind_EditorDocIdentidad_Aceptar_TextoBarraEstado", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_EditorDocIdentidad_Aceptar_TextoBarraEstado2 {
            get {
                return ResourceManager.GetString("MainCodeBehind_EditorDocIdentidad_Aceptar_TextoBarraEstado2", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_EditorDocIdentidad_CambioDeDocumento_MsgBoxHacambiado1 {
            get {
                return ResourceManager.GetString("MainCodeBehind_EditorDocIdentidad_CambioDeDocumento_MsgBoxHacambiado1", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_EditorDocIdentidad_CambioDeDocumento_MsgBoxHacambiado2 {
            get {
                return ResourceManager.GetString("MainCodeBehind_EditorDocIdentidad_CambioDeDocumento_MsgBoxHacambiado2", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_EditorDocIdentidad_CambioDeDocumento_str1 {
            get {
                return ResourceManager.GetString("MainCodeBehind_EditorDocIdentidad_CambioDeDocumento_str1", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_EditorDocIdentidad_CambioDeDocumento_str2 {
            get {
                return ResourceManager.GetString("MainCodeBehind_EditorDocIdentidad_CambioDeDocumento_str2", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_EditorDocIdentidad_CambioDeDocumento_str3 {
            get {
                return ResourceManager.GetString("MainCodeBehind_EditorDocIdentidad_CambioDeDocumento_str3", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_EditorDocIdentidad_Cancelar_MsgBoxCancelar {
            get {
                return ResourceManager.GetString("MainCodeBehind_EditorDocIdentidad_Cancelar_MsgBoxCancelar", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_EditorDocIdentidad_Cancelar_MsgBoxEstaSeguro {
            get {
                return ResourceManager.GetString("MainCodeBehind_EditorDocIdentidad_Cancelar_MsgBoxEstaSeguro", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_EditorDocIdentidad_Cancelar_MsgBoxSePerderan {
            get {
                return ResourceManager.GetString("MainCodeBehind_EditorDocIdentidad_Cancelar_MsgBoxSePerderan", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_EditorDocIdentidad_Cancelar_TextoBarraEstado {
            get {
                return ResourceManager.GetString("MainCodeBehind_EditorDocIdentidad_Cancelar_TextoBarraEstado", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_EditorDocIdentidad_Descartar_MsgBoxDescartar {
            get {
                return ResourceManager.GetString("MainCodeBehind_EditorDocIdentidad_Descartar_MsgBoxDescartar", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_EditorDocIdentidad_Descartar_MsgBoxDocumentoDescartado {
            get {
                return ResourceManager.GetString("MainCodeBehind_EditorDocIdentidad_Descartar_MsgBoxDocumentoDescartado", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_EditorDocIdentidad_Descartar_MsgBoxElDocumento {
            get {
                return ResourceManager.GetString("MainCodeBehind_EditorDocIdentidad_Descartar_MsgBoxElDocumento", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_EditorDocIdentidad_Descartar_MsgBoxEsteDocumento {
            get {
                return ResourceManager.GetString("MainCodeBehind_EditorDocIdentidad_Descartar_MsgBoxEsteDocumento", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_EditorDocIdentidad_Descartar_TextoBarraEstado {
            get {
                return ResourceManager.GetString("MainCodeBehind_EditorDocIdentidad_Descartar_TextoBarraEstado", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_EditorDocIdentidad_Descartar_TextoBarraEstado2 {
            get {
                return ResourceManager.GetString("MainCodeBehind_EditorDocIdentidad_Descartar_TextoBarraEstado2", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_EditorDocIdentidad_Eliminar_MsgBoxElDocumento {
            get {
                return ResourceManager.GetString("MainCodeBehind_EditorDocIdentidad_Eliminar_MsgBoxElDocumento", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_EditorDocIdentidad_Eliminar_MsgBoxEliminarDocumento {
            get {
                return ResourceManager.GetString("MainCodeBehind_EditorDocIdentidad_Eliminar_MsgBoxEliminarDocumento", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_EditorDocIdentidad_Eliminar_TextoBarraEstado {
            get {
                return ResourceManager.GetString("MainCodeBehind_EditorDocIdentidad_Eliminar_TextoBarraEstado", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_EditorDocIdentidad_Eliminar_TextoBarraEstado2 {
            get {
                return ResourceManager.GetString("MainCodeBehind_EditorDocIdentidad_Eliminar_TextoBarraEstado2", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_EditorDocIdentidad_MsgBoxTipo {
            get {
                return ResourceManager.GetString("MainCodeBehind_EditorDocIdentidad_MsgBoxTipo", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_EstablecerLabelBotonOCR_BtnHacerOCRCheque {
            get {
                return ResourceManager.GetString("MainCodeBehind_EstablecerLabelBotonOCR_BtnHacerOCRCheque", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_EstablecerLabelBotonOCR_BtnHacerOCRCodigo {
            get {
                return ResourceManager.GetString("MainCodeBehind_EstablecerLabelBotonOCR_BtnHacerOCRCodigo", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_EstablecerLabelBotonOCR_BtnHacerOCROcr {
            get {
                return ResourceManager.GetString("MainCodeBehind_EstablecerLabelBotonOCR_BtnHacerOCROcr", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_MostrarFormUpdate_MsgBoxElAgente {
            get {
                return ResourceManager.GetString("MainCodeBehind_MostrarFormUpdate_MsgBoxElAgente", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_MostrarFormUpdate_MsgBoxInformacion {
            get {
                return ResourceManager.GetString("MainCodeBehind_MostrarFormUpdate_MsgBoxInformacion", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_MostrarFormUpdate_MsgBoxSiNo {
            get {
                return ResourceManager.GetString("MainCodeBehind_MostrarFormUpdate_MsgBoxSiNo", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_ProcesarCarpetaSolo_TextoBarraEstado {
            get {
                return ResourceManager.GetString("MainCodeBehind_ProcesarCarpetaSolo_TextoBarraEstado", resourceCulture);
            }
        }
        
        public static string MainCodeBehind_ResetDocumento_TextoBarraEstado {
            get {
                return ResourceManager.GetString("MainCodeBehind_ResetDocumento_TextoBarraEstado", resourceCulture);
            }
        }
        
        public static string ModOpcionesCarpetas_RutaCarpetasImagenesSinProcesar_MsgBoxCarpetaNoAccesible {
            get {
                return ResourceManager.GetString("ModOpcionesCarpetas_RutaCarpetasImagenesSinProcesar_MsgBoxCarpetaNoAccesible", resourceCulture);
            }
        }
        
        public static string ModOpcionesCarpetas_RutaCarpetasImagenesSinProcesar_MsgBoxNoSeTiene {
            get {
                return ResourceManager.GetString("ModOpcionesCarpetas_RutaCarpetasImagenesSinProcesar_MsgBoxNoSeTiene", resourceCulture);
            }
        }
        
        public static string ModOpcionesCarpetas_RutaCarpetasImagenesSinProcesar_MsgBoxSolucione {
            get {
                return ResourceManager.GetString("ModOpcionesCarpetas_RutaCarpetasImagenesSinProcesar_MsgBoxSolucione", resourceCulture);
            }
        }
        
        public static string MsgBoxPreguntaConCheckNoVolverAMostrar_chkNoVolverAMostrar_Content {
            get {
                return ResourceManager.GetString("MsgBoxPreguntaConCheckNoVolverAMostrar_chkNoVolverAMostrar_Content", resourceCulture);
            }
        }
        
        public static string MsgBoxPreguntaConCheckNoVolverAMostrar_No_Content {
            get {
                return ResourceManager.GetString("MsgBoxPreguntaConCheckNoVolverAMostrar_No_Content", resourceCulture);
            }
        }
        
        public static string MsgBoxPreguntaConCheckNoVolverAMostrar_Si_Content {
            get {
                return ResourceManager.GetString("MsgBoxPreguntaConCheckNoVolverAMostrar_Si_Content", resourceCulture);
            }
        }
        
        public static string NtnColores_CargarPerfil_MsgBoxNoExiste {
            get {
                return ResourceManager.GetString("NtnColores_CargarPerfil_MsgBoxNoExiste", resourceCulture);
            }
        }
        
        public static string NtnColores_CargarPerfil_MsgBoxNoSeHa {
            get {
                return ResourceManager.GetString("NtnColores_CargarPerfil_MsgBoxNoSeHa", resourceCulture);
            }
        }
        
        public static string NtnColores_CargarPerfil_MsgBoxNoSeHaPodido {
            get {
                return ResourceManager.GetString("NtnColores_CargarPerfil_MsgBoxNoSeHaPodido", resourceCulture);
            }
        }
        
        public static string NtnColores_EliminarPerfil_MsgBoxNoExiste {
            get {
                return ResourceManager.GetString("NtnColores_EliminarPerfil_MsgBoxNoExiste", resourceCulture);
            }
        }
        
        public static string NtnColores_EliminarPerfil_MsgBoxNoSeHaPodido {
            get {
                return ResourceManager.GetString("NtnColores_EliminarPerfil_MsgBoxNoSeHaPodido", resourceCulture);
            }
        }
        
        public static string NtnColores_EliminarPerfil_MsgBoxSeHaPodido {
            get {
                return ResourceManager.GetString("NtnColores_EliminarPerfil_MsgBoxSeHaPodido", resourceCulture);
            }
        }
        
        public static string NtnColores_GuardarPerfilActual_MsgBoxElPerfil {
            get {
                return ResourceManager.GetString("NtnColores_GuardarPerfilActual_MsgBoxElPerfil", resourceCulture);
            }
        }
        
        public static string NtnColores_GuardarPerfilActual_MsgBoxNoSeHa {
            get {
                return ResourceManager.GetString("NtnColores_GuardarPerfilActual_MsgBoxNoSeHa", resourceCulture);
            }
        }
        
        public static string NtnColores_GuardarPerfilActual_MsgBoxPerfilExistente {
            get {
                return ResourceManager.GetString("NtnColores_GuardarPerfilActual_MsgBoxPerfilExistente", resourceCulture);
            }
        }
        
        public static string NtnColores_ObtenerListaPerfiles_MsgBoxErrorAlObtener {
            get {
                return ResourceManager.GetString("NtnColores_ObtenerListaPerfiles_MsgBoxErrorAlObtener", resourceCulture);
            }
        }
    }
}
