namespace Lorvivex.DigiIdentidad.Localization.DigiIdentidad {
    public partial class LocationSet {
        
        public static string ntnCtrlDocIdentidadVertical_BtnAceptar_ToolTip {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_BtnAceptar_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_btnApellido1_ToolTip {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_btnApellido1_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_btnApellido2_ToolTip {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_btnApellido2_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_BtnCancelar_ToolTip {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_BtnCancelar_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_BtnDescartar_ToolTip {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_BtnDescartar_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_BtnEliminar_ToolTip {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_BtnEliminar_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_btnNombre_ToolTip {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_btnNombre_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_ComboTipoDoc_ToolTip {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_ComboTipoDoc_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_LabelNumeroDi_Content {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_LabelNumeroDi_Content", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_LabelNumeroDi_ToolTip {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_LabelNumeroDi_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_LabelObservaciones_Content {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_LabelObservaciones_Content", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_LabelObservaciones_ToolTip {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_LabelObservaciones_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_LabelTipoDocumento_Content {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_LabelTipoDocumento_Content", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_LabelTipoDocumento_ToolTip {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_LabelTipoDocumento_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_lbApellido1_Content {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_lbApellido1_Content", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_lbApellido1_ToolTip {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_lbApellido1_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_lbApellido2_Content {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_lbApellido2_Content", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_lbApellido2_ToolTip {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_lbApellido2_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_lbCaducidad_Content {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_lbCaducidad_Content", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_lbCaducidad_ToolTip {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_lbCaducidad_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_LbDomicilio_Content {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_LbDomicilio_Content", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_LbDomicilio_ToolTip {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_LbDomicilio_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_LbFechaExpedicion_Content {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_LbFechaExpedicion_Content", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_LbFechaExpedicion_ToolTip {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_LbFechaExpedicion_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_lbLocalidad_Content {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_lbLocalidad_Content", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_lbLocalidad_ToolTip {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_lbLocalidad_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_lbLugarNacimiento_Content {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_lbLugarNacimiento_Content", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_lbLugarNacimiento_ToolTip {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_lbLugarNacimiento_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_lbNacimiento_Content {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_lbNacimiento_Content", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_lbNacimiento_ToolTip {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_lbNacimiento_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_lbNacion_Content {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_lbNacion_Content", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_lbNacion_ToolTip {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_lbNacion_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_lbNombre_Content {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_lbNombre_Content", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_lbNombre_ToolTip {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_lbNombre_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_lbNombrePadres_Content {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_lbNombrePadres_Content", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_lbNombrePadres_ToolTip {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_lbNombrePadres_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_lbProvincia_Content {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_lbProvincia_Content", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_lbProvincia_ToolTip {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_lbProvincia_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_lbProvinciaNacimiento_Content {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_lbProvinciaNacimiento_Content", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_lbProvinciaNacimiento_ToolTip {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_lbProvinciaNacimiento_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_LbSexo_ToolTip {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_LbSexo_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_txtApellido1CaraB_ToolTip {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_txtApellido1CaraB_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_txtApellido2CaraB_ToolTip {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_txtApellido2CaraB_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnCtrlDocIdentidadVertical_txtNombrePropioBis_ToolTip {
            get {
                return ResourceManager.GetString("ntnCtrlDocIdentidadVertical_txtNombrePropioBis_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnDatePicker_TextoProperty_Texto {
            get {
                return ResourceManager.GetString("ntnDatePicker_TextoProperty_Texto", resourceCulture);
            }
        }
        
        public static string NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_Exception {
            get {
                return ResourceManager.GetString("NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcess" +
                        "ing_Exception", resourceCulture);
            }
        }
        
        public static string NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg1 {
            get {
                return ResourceManager.GetString("NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcess" +
                        "ing_strMsg1", resourceCulture);
            }
        }
        
        public static string NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg10 {
            get {
                return ResourceManager.GetString("NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcess" +
                        "ing_strMsg10", resourceCulture);
            }
        }
        
        public static string NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg2 {
            get {
                return ResourceManager.GetString("NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcess" +
                        "ing_strMsg2", resourceCulture);
            }
        }
        
        public static string NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg3 {
            get {
                return ResourceManager.GetString("NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcess" +
                        "ing_strMsg3", resourceCulture);
            }
        }
        
        public static string NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg4 {
            get {
                return ResourceManager.GetString("NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcess" +
                        "ing_strMsg4", resourceCulture);
            }
        }
        
        public static string NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg5 {
            get {
                return ResourceManager.GetString("NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcess" +
                        "ing_strMsg5", resourceCulture);
            }
        }
        
        public static string NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg6 {
            get {
                return ResourceManager.GetString("NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcess" +
                        "ing_strMsg6", resourceCulture);
            }
        }
        
        public static string NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg7 {
            get {
                return ResourceManager.GetString("NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcess" +
                        "ing_strMsg7", resourceCulture);
            }
        }
        
        public static string NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg8 {
            get {
                return ResourceManager.GetString("NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcess" +
                        "ing_strMsg8", resourceCulture);
            }
        }
        
        public static string NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg9 {
            get {
                return ResourceManager.GetString("NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcess" +
                        "ing_strMsg9", resourceCulture);
            }
        }
        
        public static string ntnOpciones_lblDescartar_Content {
            get {
                return ResourceManager.GetString("ntnOpciones_lblDescartar_Content", resourceCulture);
            }
        }
        
        public static string ntnOpciones_RunParaActivar_Text {
            get {
                return ResourceManager.GetString("ntnOpciones_RunParaActivar_Text", resourceCulture);
            }
        }
        
        public static string ntnOpciones_RunSiNoHaAdquirido_Text {
            get {
                return ResourceManager.GetString("ntnOpciones_RunSiNoHaAdquirido_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesAvisos_LabelCaducado_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesAvisos_LabelCaducado_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesAvisos_LabelElDocumento_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesAvisos_LabelElDocumento_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesAvisos_LabelLasCaras_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesAvisos_LabelLasCaras_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesAvisos_LabelMenorEdad_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesAvisos_LabelMenorEdad_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesAvisos_LabelPermanente_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesAvisos_LabelPermanente_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesBarcode_cmdLaunchActivation_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesBarcode_cmdLaunchActivation_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesBarcode_LabelLecturaDeCodigosDeBarras_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesBarcode_LabelLecturaDeCodigosDeBarras_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesBarcode_RunAdquirirse_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesBarcode_RunAdquirirse_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesBarcode_RunCodigosDeBarras_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesBarcode_RunCodigosDeBarras_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesBarcode_RunEspecificoParaEsta_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesBarcode_RunEspecificoParaEsta_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesBarcode_RunLaLectura_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesBarcode_RunLaLectura_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesBarcode_RunSiHaAdquirido_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesBarcode_RunSiHaAdquirido_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesBarcode_RunUnaCaracteristica_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesBarcode_RunUnaCaracteristica_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesBarcode_RunUnaDemo_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesBarcode_RunUnaDemo_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesBarcode_RunUnTiempo_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesBarcode_RunUnTiempo_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesBarcode_TextBlockEnEsteMomento_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesBarcode_TextBlockEnEsteMomento_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCarpetas_btnCancelCambios_ToolTip {
            get {
                return ResourceManager.GetString("ntnOpcionesCarpetas_btnCancelCambios_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCarpetas_btnCSV_ToolTip {
            get {
                return ResourceManager.GetString("ntnOpcionesCarpetas_btnCSV_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCarpetas_btnSelImgProc_ToolTip {
            get {
                return ResourceManager.GetString("ntnOpcionesCarpetas_btnSelImgProc_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCarpetas_btnSelImgSinProc_ToolTip {
            get {
                return ResourceManager.GetString("ntnOpcionesCarpetas_btnSelImgSinProc_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCarpetas_btnXML_ToolTip {
            get {
                return ResourceManager.GetString("ntnOpcionesCarpetas_btnXML_ToolTip", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCarpetas_btPizarraFondoCancel_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesCarpetas_btPizarraFondoCancel_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCarpetas_ExportarCSV_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesCarpetas_ExportarCSV_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCarpetas_LabelCarpetaCsv_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesCarpetas_LabelCarpetaCsv_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCarpetas_LabelDatos_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesCarpetas_LabelDatos_Content", resourceCulture);
            }
        }
        
        public static string ntnopcionesCarpetas_LabelImagenes_Content {
            get {
                return ResourceManager.GetString("ntnopcionesCarpetas_LabelImagenes_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCarpetas_LabelLeft_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesCarpetas_LabelLeft_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCarpetas_LabelProcesadas_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesCarpetas_LabelProcesadas_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCarpetas_LabelSinProcesar_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesCarpetas_LabelSinProcesar_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCarpetas_lblCancelarCambios_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesCarpetas_lblCancelarCambios_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCarpetas_RunEspecificoPara_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesCarpetas_RunEspecificoPara_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCarpetas_TextBlockAlProcesarDesde_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesCarpetas_TextBlockAlProcesarDesde_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCarpetas_TextBlockCarpetaEnLaQue_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesCarpetas_TextBlockCarpetaEnLaQue_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCarpetas_TextBlockEnEstaCarpeta_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesCarpetas_TextBlockEnEstaCarpeta_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCarpetas_TextBlockEstaCarpetaContiene_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesCarpetas_TextBlockEstaCarpetaContiene_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCarpetas_TextBlockEstaCarpetaContieneLos_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesCarpetas_TextBlockEstaCarpetaContieneLos_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCarpetas_TextBlockLosDocumentosDeEsta_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesCarpetas_TextBlockLosDocumentosDeEsta_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCarpetas_TextBlockSiSeTilda_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesCarpetas_TextBlockSiSeTilda_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCarpetas_TextBlockYaQueUnaVez_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesCarpetas_TextBlockYaQueUnaVez_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCarpetasCodeBehind_CancelarCambiosClick_MsgBoxEstaUsted {
            get {
                return ResourceManager.GetString("ntnOpcionesCarpetasCodeBehind_CancelarCambiosClick_MsgBoxEstaUsted", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCarpetasCodeBehind_CancelarCambiosClick_MsgBoxSeDeseaContinuar {
            get {
                return ResourceManager.GetString("ntnOpcionesCarpetasCodeBehind_CancelarCambiosClick_MsgBoxSeDeseaContinuar", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCarpetasCodeBehind_CancelarCambiosClick_MsgBoxSeRestableceran {
            get {
                return ResourceManager.GetString("ntnOpcionesCarpetasCodeBehind_CancelarCambiosClick_MsgBoxSeRestableceran", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCMC7_cmdLaunchActivation_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesCMC7_cmdLaunchActivation_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCMC7_LabelLecturaCmc7_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesCMC7_LabelLecturaCmc7_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCMC7_RunAdquirirse_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesCMC7_RunAdquirirse_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCMC7_RunCheques_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesCMC7_RunCheques_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCMC7_RunLaLecturaAutomatica_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesCMC7_RunLaLecturaAutomatica_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCMC7_RunParaActivar_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesCMC7_RunParaActivar_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCMC7_RunSiHaAdquirido_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesCMC7_RunSiHaAdquirido_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCMC7_RunSiNoHaAdquirido_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesCMC7_RunSiNoHaAdquirido_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCMC7_RunUnaCaracteristicaAvanzada_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesCMC7_RunUnaCaracteristicaAvanzada_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCMC7_RunUnaDemo_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesCMC7_RunUnaDemo_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCMC7_RunUnTiempoLimitado_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesCMC7_RunUnTiempoLimitado_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesCMC7_TextBlockEnEsteMomento_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesCMC7_TextBlockEnEsteMomento_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesColor_TextBlockCancelaLaSeleccionDelColorPara_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesColor_TextBlockCancelaLaSeleccionDelColorPara_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesColor_TextBlockCancelLaSeleccion_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesColor_TextBlockCancelLaSeleccion_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesColores_btCargarPerfilColores_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesColores_btCargarPerfilColores_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesColores_btEliminarPerfilColores_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesColores_btEliminarPerfilColores_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesColores_btFondoDocAccept_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesColores_btFondoDocAccept_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesColores_btFondoDocCancel_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesColores_btFondoDocCancel_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesColores_btFondoDocCopy_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesColores_btFondoDocCopy_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesColores_btFondoDocFinalAccept_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesColores_btFondoDocFinalAccept_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesColores_btFondoDocFinalCancel_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesColores_btFondoDocFinalCancel_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesColores_btFondoDocFinalCopy_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesColores_btFondoDocFinalCopy_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesColores_btFondoDocFinalPaste_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesColores_btFondoDocFinalPaste_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesColores_btFondoDocPaste_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesColores_btFondoDocPaste_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesColores_btFondoMarcAccept_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesColores_btFondoMarcAccept_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesColores_btFondoMarcCancel_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesColores_btFondoMarcCancel_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesColores_btFondoMarcCopy_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesColores_btFondoMarcCopy_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesColores_btFondoMarcPaste_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesColores_btFondoMarcPaste_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesColores_btFondoMiniAccept_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesColores_btFondoMiniAccept_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesColores_btFondoMiniCancel_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesColores_btFondoMiniCancel_Text", resourceCulture);
            }
        }
        
        public static string ntnOpcionesColores_btFondoMiniCopy_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesColores_btFondoMiniCopy_Content", resourceCulture);
            }
        }
        
        public static string ntnOpcionesColores_btFondoMiniPaste_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesColores_btFondoMiniPaste_Content", resourceCulture);
            }
        }
    }
}
