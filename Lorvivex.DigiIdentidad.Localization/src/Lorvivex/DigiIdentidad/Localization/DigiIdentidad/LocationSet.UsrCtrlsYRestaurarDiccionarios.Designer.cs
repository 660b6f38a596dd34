namespace Lorvivex.DigiIdentidad.Localization.DigiIdentidad {
    public partial class LocationSet {
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string ntnOpcionesVentana_TextBlockHabraQueExpulsar_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesVentana_TextBlockHabraQueExpulsar_Text", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string ntnOpcionesVentana_TextBlockParaQue_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesVentana_TextBlockParaQue_Text", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string ntnOpcionesVentana_TextBlockPosicionInicial_Content {
            get {
                return ResourceManager.GetString("ntnOpcionesVentana_TextBlockPosicionInicial_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string ntnOpcionesVentana_TextBlockPosicionInicial_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesVentana_TextBlockPosicionInicial_Text", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string ntnOpcionesVentana_TextBlockSeMostrara_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesVentana_TextBlockSeMostrara_Text", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string ntnOpcionesVentana_TextBlockSiSeTilda_Text {
            get {
                return ResourceManager.GetString("ntnOpcionesVentana_TextBlockSiSeTilda_Text", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string ntnOpcionesVentana_TextPosAlto_Tooltip {
            get {
                return ResourceManager.GetString("ntnOpcionesVentana_TextPosAlto_Tooltip", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string ntnOpcionesVentana_TextPosIzda_ToolTip {
            get {
                return ResourceManager.GetString("ntnOpcionesVentana_TextPosIzda_ToolTip", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string ntnOpcionesVentanaCodeBehind_CancelarCambios_Click_MsgDeseaEstaUsted {
            get {
                return ResourceManager.GetString("ntnOpcionesVentanaCodeBehind_CancelarCambios_Click_MsgDeseaEstaUsted", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string ntnOpcionesVentanaCodeBehind_CancelarCambios_Click_MsgSeRestableceran {
            get {
                return ResourceManager.GetString("ntnOpcionesVentanaCodeBehind_CancelarCambios_Click_MsgSeRestableceran", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string ntnOpcionesVentanaCodeBehind_OnLoad_MsgEstaUsted {
            get {
                return ResourceManager.GetString("ntnOpcionesVentanaCodeBehind_OnLoad_MsgEstaUsted", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string ntnOpcionesVentanaCodeBehind_String_MsgDeseaContinuar {
            get {
                return ResourceManager.GetString("ntnOpcionesVentanaCodeBehind_String_MsgDeseaContinuar", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string ntnSeparator_TextoProperty_Texto {
            get {
                return ResourceManager.GetString("ntnSeparator_TextoProperty_Texto", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string OpenDocumentCommand_Execute_dlgTitle {
            get {
                return ResourceManager.GetString("OpenDocumentCommand_Execute_dlgTitle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string PedirFecha_BtnAceptar_ToolTip {
            get {
                return ResourceManager.GetString("PedirFecha_BtnAceptar_ToolTip", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string PedirFecha_BtnCancelar_ToolTip {
            get {
                return ResourceManager.GetString("PedirFecha_BtnCancelar_ToolTip", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string PedirFecha_LabelGestionHotelera_Content {
            get {
                return ResourceManager.GetString("PedirFecha_LabelGestionHotelera_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string PedirFecha_TextBlockIndiqueLa_Text {
            get {
                return ResourceManager.GetString("PedirFecha_TextBlockIndiqueLa_Text", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string PedirFecha_TextBlockParaEsteTipo_Text {
            get {
                return ResourceManager.GetString("PedirFecha_TextBlockParaEsteTipo_Text", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string ProcesarArchivoCommand_Execute_dlgTitle {
            get {
                return ResourceManager.GetString("ProcesarArchivoCommand_Execute_dlgTitle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string ProcesarArchivoCommand_Execute_TextoBarraEstadoText {
            get {
                return ResourceManager.GetString("ProcesarArchivoCommand_Execute_TextoBarraEstadoText", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string ProcesarArchivoCommand_Execute_TextoBarraEstadoText1 {
            get {
                return ResourceManager.GetString("ProcesarArchivoCommand_Execute_TextoBarraEstadoText1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string ProcesarArchivoCommand_Execute_TextoBarraEstadoText2 {
            get {
                return ResourceManager.GetString("ProcesarArchivoCommand_Execute_TextoBarraEstadoText2", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string ProcesarCarpetaCommand_Execute_MsgBoxDesea {
            get {
                return ResourceManager.GetString("ProcesarCarpetaCommand_Execute_MsgBoxDesea", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string ProcesarCarpetaCommand_Execute_MsgBoxDeseaContinuar {
            get {
                return ResourceManager.GetString("ProcesarCarpetaCommand_Execute_MsgBoxDeseaContinuar", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string ProcesarCarpetaCommand_Execute_TextoBarraEstadoText {
            get {
                return ResourceManager.GetString("ProcesarCarpetaCommand_Execute_TextoBarraEstadoText", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string ProcesarEscanerCommand_Execute_MsgBoxElValor {
            get {
                return ResourceManager.GetString("ProcesarEscanerCommand_Execute_MsgBoxElValor", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string ProcesarEscanerCommand_Execute_MsgBoxNoEs {
            get {
                return ResourceManager.GetString("ProcesarEscanerCommand_Execute_MsgBoxNoEs", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string ProcesarEscanerCommand_Execute_TextoBarraEstadoText {
            get {
                return ResourceManager.GetString("ProcesarEscanerCommand_Execute_TextoBarraEstadoText", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized resource of type System.Drawing.Bitmap.
        /// </summary>
        public static System.Drawing.Bitmap recortar_anverso_reverso {
            get {
                object obj = ResourceManager.GetObject("recortar_anverso_reverso", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string RestauradorDeDiccionariosCorruptos_Procesar_msg1 {
            get {
                return ResourceManager.GetString("RestauradorDeDiccionariosCorruptos_Procesar_msg1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string RestauradorDeDiccionariosCorruptos_Procesar_msg2 {
            get {
                return ResourceManager.GetString("RestauradorDeDiccionariosCorruptos_Procesar_msg2", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string RestauradorDeDiccionariosCorruptos_Procesar_msg3 {
            get {
                return ResourceManager.GetString("RestauradorDeDiccionariosCorruptos_Procesar_msg3", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string RestauradorDeDiccionariosCorruptos_Procesar_msg4 {
            get {
                return ResourceManager.GetString("RestauradorDeDiccionariosCorruptos_Procesar_msg4", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string SaveAsCommand_guardarDocumentoComo_SaveFileDialog1Title {
            get {
                return ResourceManager.GetString("SaveAsCommand_guardarDocumentoComo_SaveFileDialog1Title", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string SaveCommand_Execute_MsgBoxDocumento {
            get {
                return ResourceManager.GetString("SaveCommand_Execute_MsgBoxDocumento", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string SaveCommand_Execute_MsgBoxGuardar {
            get {
                return ResourceManager.GetString("SaveCommand_Execute_MsgBoxGuardar", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized resource of type System.Drawing.Bitmap.
        /// </summary>
        public static System.Drawing.Bitmap seleccionar {
            get {
                object obj = ResourceManager.GetObject("seleccionar", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string SeleccionarDiccionariosARestaurar_BtnAceptar_ToolTip {
            get {
                return ResourceManager.GetString("SeleccionarDiccionariosARestaurar_BtnAceptar_ToolTip", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string SeleccionarDiccionariosARestaurar_BtnCancelar_ToolTip {
            get {
                return ResourceManager.GetString("SeleccionarDiccionariosARestaurar_BtnCancelar_ToolTip", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string SeleccionarDiccionariosARestaurar_BtnDeselecTodo_ToolTip {
            get {
                return ResourceManager.GetString("SeleccionarDiccionariosARestaurar_BtnDeselecTodo_ToolTip", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Apellidos {
            get {
                return ResourceManager.GetString("SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Apellidos", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_CiudadesPaises {
            get {
                return ResourceManager.GetString("SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_CiudadesPaises", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_CiudadesProvincias {
            get {
                return ResourceManager.GetString("SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_CiudadesProvincias", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Codigos {
            get {
                return ResourceManager.GetString("SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Codigos", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_GrandesCiudades {
            get {
                return ResourceManager.GetString("SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_GrandesCiudades", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Informacion {
            get {
                return ResourceManager.GetString("SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Informacion", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Localidades {
            get {
                return ResourceManager.GetString("SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Localidades", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Nacionalidades {
            get {
                return ResourceManager.GetString("SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Nacionalidades", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Nombres {
            get {
                return ResourceManager.GetString("SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Nombres", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Paises {
            get {
                return ResourceManager.GetString("SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Paises", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Provincias {
            get {
                return ResourceManager.GetString("SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Provincias", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Vias {
            get {
                return ResourceManager.GetString("SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Vias", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string SeleccionarDiccionariosARestaurar_LabelRestaurarDiccionarios_Content {
            get {
                return ResourceManager.GetString("SeleccionarDiccionariosARestaurar_LabelRestaurarDiccionarios_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string SeleccionarDiccionariosARestaurar_restaurarDiccionariosFabrica_MsgBoxLoArchivos {
            get {
                return ResourceManager.GetString("SeleccionarDiccionariosARestaurar_restaurarDiccionariosFabrica_MsgBoxLoArchivos", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string SeleccionarDiccionariosARestaurar_restaurarDiccionariosFabrica_MsgBoxLosDiccionarios {
            get {
                return ResourceManager.GetString("SeleccionarDiccionariosARestaurar_restaurarDiccionariosFabrica_MsgBoxLosDiccionarios", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string SeleccionarDiccionariosARestaurar_TBtnSelecTodo_ToolTip {
            get {
                return ResourceManager.GetString("SeleccionarDiccionariosARestaurar_TBtnSelecTodo_ToolTip", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string SeleccionarDiccionariosARestaurar_TextBlockConEstaInterfaz_Text {
            get {
                return ResourceManager.GetString("SeleccionarDiccionariosARestaurar_TextBlockConEstaInterfaz_Text", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string SeleccionarDiccionariosARestaurar_TextBlockParaSeleccionar_Text {
            get {
                return ResourceManager.GetString("SeleccionarDiccionariosARestaurar_TextBlockParaSeleccionar_Text", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVertical_AddCheckEnumerable_ChequeDescription {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVertical_AddCheckEnumerable_ChequeDescription", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_AddCodeBarEnumerable_Codigo1D {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_AddCodeBarEnumerable_Codigo1D", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_AddCodeBarEnumerable_CodigoDataMatrix {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_AddCodeBarEnumerable_CodigoDataMatrix", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_AddCodeBarEnumerable_CodigoPDF417 {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_AddCodeBarEnumerable_CodigoPDF417", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_AddCodeBarEnumerable_CodigoQR {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_AddCodeBarEnumerable_CodigoQR", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_CalcularAvisos_AddCaducado {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_CalcularAvisos_AddCaducado", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_CalcularAvisos_AddMenor {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_CalcularAvisos_AddMenor", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_CalcularAvisos_AddPermanente {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_CalcularAvisos_AddPermanente", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_CalcularAvisos_AddRotado180 {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_CalcularAvisos_AddRotado180", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_CalcularAvisos_Alternadas {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_CalcularAvisos_Alternadas", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_dateFechaExpedicion_SelectedDateChanged_MsgBoxFechaExpedicion {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_dateFechaExpedicion_SelectedDateChanged_MsgBoxFechaExpedicion", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_dateFechaExpedicion_SelectedDateChanged_MsgBoxLaFecha {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_dateFechaExpedicion_SelectedDateChanged_MsgBoxLaFecha", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_EntradaCreadaoNoActivada_MsgBoxFaltanDatos {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_EntradaCreadaoNoActivada_MsgBoxFaltanDatos", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_EntradaCreadaoNoActivada_MsgBoxLosDatosNo {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_EntradaCreadaoNoActivada_MsgBoxLosDatosNo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_EntradaCreadaoNoActivada_MsgBoxPorFavor {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_EntradaCreadaoNoActivada_MsgBoxPorFavor", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_EntradaCreadaoNoActivada_MsgBoxPorfavorRevise {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_EntradaCreadaoNoActivada_MsgBoxPorfavorRevise", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_GuardarCambiosImg_MsgBoxFormatoDeImagen {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_GuardarCambiosImg_MsgBoxFormatoDeImagen", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_GuardarCambiosImgPDFRotar_MsgBoxOperacionCancelada {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_GuardarCambiosImgPDFRotar_MsgBoxOperacionCancelada", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_GuardarCambiosImgPDFRotar_MsgBoxRotacion {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_GuardarCambiosImgPDFRotar_MsgBoxRotacion", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_RaiseDescartarEvent_WinTexto {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_RaiseDescartarEvent_WinTexto", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_RaiseDescartarEvent_WinTitulo {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_RaiseDescartarEvent_WinTitulo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_RaiseEliminarEvent_WinTitulo {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_RaiseEliminarEvent_WinTitulo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_txtFechaNacimiento_SelectedDateChanged_MsgBoxCompruebeFecha {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_txtFechaNacimiento_SelectedDateChanged_MsgBoxCompruebeFecha", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_txtFechaNacimiento_SelectedDateChanged_MsgBoxFechaNacimiento {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_txtFechaNacimiento_SelectedDateChanged_MsgBoxFechaNacimiento", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_DebeSolucionar {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_DebeSolucionar", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElCodigo {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElCodigo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElDomicilio {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElDomicilio", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElFormato {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElFormato", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElFormatoFecha {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElFormatoFecha", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElFormatoFechaNacimiento {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElFormatoFechaNacimiento", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElLugar {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElLugar", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElNombre {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElNombre", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElNumero {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElNumero", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElPrimer {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElPrimer", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_LaLocalidad {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_LaLocalidad", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_LaNacion {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_LaNacion", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_LaProvincia {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_LaProvincia", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_LaProvincia2 {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_LaProvincia2", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_MsgBoxInformacion {
            get {
                return ResourceManager.GetString("UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_MsgBoxInformacion", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlImageInfo_BtnAceptar_LabelDatosDeLa {
            get {
                return ResourceManager.GetString("UsrCtrlImageInfo_BtnAceptar_LabelDatosDeLa", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlImageInfo_BtnAceptar_lblPathTitle {
            get {
                return ResourceManager.GetString("UsrCtrlImageInfo_BtnAceptar_lblPathTitle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlImageInfo_BtnAceptar_lblPathTitle2 {
            get {
                return ResourceManager.GetString("UsrCtrlImageInfo_BtnAceptar_lblPathTitle2", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlImageInfo_lblDimsTitle_Content {
            get {
                return ResourceManager.GetString("UsrCtrlImageInfo_lblDimsTitle_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlImageInfo_lblDimsTitle2_Content {
            get {
                return ResourceManager.GetString("UsrCtrlImageInfo_lblDimsTitle2_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlImageInfo_lblEscTitle_Content {
            get {
                return ResourceManager.GetString("UsrCtrlImageInfo_lblEscTitle_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlImageInfo_lblExtTitle_Content {
            get {
                return ResourceManager.GetString("UsrCtrlImageInfo_lblExtTitle_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlImageInfo_lblPesoTitle2_Content {
            get {
                return ResourceManager.GetString("UsrCtrlImageInfo_lblPesoTitle2_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlImageInfo_lblResTitle_Content {
            get {
                return ResourceManager.GetString("UsrCtrlImageInfo_lblResTitle_Content", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_AutoDeskew_MsgBoxErrorEnderezar {
            get {
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_AutoDeskew_MsgBoxErrorEnderezar", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_AutoDeskew_MsgBoxErrorLaImagen {
            get {
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_AutoDeskew_MsgBoxErrorLaImagen", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_AutoDeskew_MsgBoxErrorLaImagen2 {
            get {
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_AutoDeskew_MsgBoxErrorLaImagen2", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_GuardarCambiosImgPDFRotar_StringNoSeHa {
            get {
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_GuardarCambiosImgPDFRotar_StringNoSeHa", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_GuardarCambiosImgPDFRotar_StringOperacionNoCompletada {
            get {
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_GuardarCambiosImgPDFRotar_StringOperacionNoCompletada", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_InsertarAreasAutomatico_MsgBoxErrorNoSePuede {
            get {
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_InsertarAreasAutomatico_MsgBoxErrorNoSePuede", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_ObtenerDocumentos_MsgBoxDebeTener {
            get {
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_ObtenerDocumentos_MsgBoxDebeTener", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_ObtenerDocumentos_MsgBoxErrorNoHa {
            get {
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_ObtenerDocumentos_MsgBoxErrorNoHa", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_ObtenerDocumentos_MsgBoxErrorNumeroAreas {
            get {
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_ObtenerDocumentos_MsgBoxErrorNumeroAreas", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_ObtenerDocumentos_MsgBoxErrorSinArea {
            get {
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_ObtenerDocumentos_MsgBoxErrorSinArea", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_RecopilarInformacionImagen_resEscalaBitonal {
            get {
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_RecopilarInformacionImagen_resEscalaBitonal", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string.
        /// </summary>
        public static string UsrCtrlVisorDNIVertical_RecopilarInformacionImagen_resEscalaColor {
            get {
                return ResourceManager.GetString("UsrCtrlVisorDNIVertical_RecopilarInformacionImagen_resEscalaColor", resourceCulture);
            }
        }
    }
}
