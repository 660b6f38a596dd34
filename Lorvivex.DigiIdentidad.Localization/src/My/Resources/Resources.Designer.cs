namespace Lorvivex.DigiIdentidad.My.Resources {
    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.: the texts that the
    ///   main window's markup reads with {x:Static resx:Resources.Key}.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    public class Resources {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        internal Resources() {
        }
        
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if ((resourceMan == null)) {
                    resourceMan = new global::System.Resources.ResourceManager("Lorvivex.DigiIdentidad.My.Resources.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }
        
        public static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        public static string AUTOMATICO {
            get {
                return ResourceManager.GetString("AUTOMATICO", resourceCulture);
            }
        }
        
        public static string CHEQUE {
            get {
                return ResourceManager.GetString("CHEQUE", resourceCulture);
            }
        }
        
        public static string DOCUMENTO_DNI {
            get {
                return ResourceManager.GetString("DOCUMENTO_DNI", resourceCulture);
            }
        }
        
        public static string DOCUMENTO_DNI_FAKE {
            get {
                return ResourceManager.GetString("DOCUMENTO_DNI_FAKE", resourceCulture);
            }
        }
        
        public static string DOCUMENTO_EDNI_25 {
            get {
                return ResourceManager.GetString("DOCUMENTO_EDNI_25", resourceCulture);
            }
        }
        
        public static string DOCUMENTO_EDNI_30 {
            get {
                return ResourceManager.GetString("DOCUMENTO_EDNI_30", resourceCulture);
            }
        }
        
        public static string DOCUMENTO_NIENUEVO {
            get {
                return ResourceManager.GetString("DOCUMENTO_NIENUEVO", resourceCulture);
            }
        }
        
        public static string DOCUMENTO_NIEVIEJO {
            get {
                return ResourceManager.GetString("DOCUMENTO_NIEVIEJO", resourceCulture);
            }
        }
        
        public static string DOCUMENTO_PASAPORTE {
            get {
                return ResourceManager.GetString("DOCUMENTO_PASAPORTE", resourceCulture);
            }
        }
        
        public static string DOCUMENTOS_EXTRANJEROS {
            get {
                return ResourceManager.GetString("DOCUMENTOS_EXTRANJEROS", resourceCulture);
            }
        }
        
        public static string MAIN_ACERCA_DE_TITLE {
            get {
                return ResourceManager.GetString("MAIN_ACERCA_DE_TITLE", resourceCulture);
            }
        }
        
        public static string MAIN_AYUDA {
            get {
                return ResourceManager.GetString("MAIN_AYUDA", resourceCulture);
            }
        }
        
        public static string Main_MenuInicial_Archivo_CargarFichero {
            get {
                return ResourceManager.GetString("Main_MenuInicial_Archivo_CargarFichero", resourceCulture);
            }
        }
        
        public static string Main_MenuInicial_Archivo_Guardar {
            get {
                return ResourceManager.GetString("Main_MenuInicial_Archivo_Guardar", resourceCulture);
            }
        }
        
        public static string Main_MenuInicial_Archivo_GuardarComo {
            get {
                return ResourceManager.GetString("Main_MenuInicial_Archivo_GuardarComo", resourceCulture);
            }
        }
        
        public static string Main_MenuInicial_Archivo_Salir_Header {
            get {
                return ResourceManager.GetString("Main_MenuInicial_Archivo_Salir_Header", resourceCulture);
            }
        }
        
        public static string Main_MenuInicial_CargarImagenDesdeAlmacen {
            get {
                return ResourceManager.GetString("Main_MenuInicial_CargarImagenDesdeAlmacen", resourceCulture);
            }
        }
        
        public static string Main_MenuInicial_DigitalizarSinProcesar {
            get {
                return ResourceManager.GetString("Main_MenuInicial_DigitalizarSinProcesar", resourceCulture);
            }
        }
        
        public static string Main_MenuInicial_LeerCB {
            get {
                return ResourceManager.GetString("Main_MenuInicial_LeerCB", resourceCulture);
            }
        }
        
        public static string Main_MenuInicial_ObtenerTipoDocumento {
            get {
                return ResourceManager.GetString("Main_MenuInicial_ObtenerTipoDocumento", resourceCulture);
            }
        }
        
        public static string Main_MenuInicial_ProcesarCarpeta {
            get {
                return ResourceManager.GetString("Main_MenuInicial_ProcesarCarpeta", resourceCulture);
            }
        }
        
        public static string Main_MenuInicial_ProcesarDesdeEscaner {
            get {
                return ResourceManager.GetString("Main_MenuInicial_ProcesarDesdeEscaner", resourceCulture);
            }
        }
        
        public static string MAIN_MenuPrincipal {
            get {
                return ResourceManager.GetString("MAIN_MenuPrincipal", resourceCulture);
            }
        }
        
        public static string OPCIONES_MAIN_WINDOW {
            get {
                return ResourceManager.GetString("OPCIONES_MAIN_WINDOW", resourceCulture);
            }
        }
        
        public static string PERMISO_CONDUCIR {
            get {
                return ResourceManager.GetString("PERMISO_CONDUCIR", resourceCulture);
            }
        }
        
        public static string PERMISO_RESIDENCIA {
            get {
                return ResourceManager.GetString("PERMISO_RESIDENCIA", resourceCulture);
            }
        }
        
        public static string PRINT_LBL_IMPRIMIR {
            get {
                return ResourceManager.GetString("PRINT_LBL_IMPRIMIR", resourceCulture);
            }
        }
        
        public static string PRINT_LBL_SELECCIONAR_IMPRIMIR_IMG_Y_CARACTS {
            get {
                return ResourceManager.GetString("PRINT_LBL_SELECCIONAR_IMPRIMIR_IMG_Y_CARACTS", resourceCulture);
            }
        }
        
        public static string PRINT_LBL_SELECCIONAR_SOLO_IMAGENES {
            get {
                return ResourceManager.GetString("PRINT_LBL_SELECCIONAR_SOLO_IMAGENES", resourceCulture);
            }
        }
        
        public static string SALIR_DEL_PROGRAMA {
            get {
                return ResourceManager.GetString("SALIR_DEL_PROGRAMA", resourceCulture);
            }
        }
        
        public static string SEARCH_DOCTYPE_LABEL {
            get {
                return ResourceManager.GetString("SEARCH_DOCTYPE_LABEL", resourceCulture);
            }
        }
        
        public static string tt_Main_Toolbar_Digit_ProcesarCarpeta {
            get {
                return ResourceManager.GetString("tt_Main_Toolbar_Digit_ProcesarCarpeta", resourceCulture);
            }
        }
        
        public static string tt_Main_Toolbar_DigitalizarSinProcesar {
            get {
                return ResourceManager.GetString("tt_Main_Toolbar_DigitalizarSinProcesar", resourceCulture);
            }
        }
        
        public static string tt_Main_Toolbar_ProcesarDesdeEscaner {
            get {
                return ResourceManager.GetString("tt_Main_Toolbar_ProcesarDesdeEscaner", resourceCulture);
            }
        }
        
        public static string tt_Main_Toolbar_ProcesarImagenDesdeAlamcen {
            get {
                return ResourceManager.GetString("tt_Main_Toolbar_ProcesarImagenDesdeAlamcen", resourceCulture);
            }
        }
    }
}
