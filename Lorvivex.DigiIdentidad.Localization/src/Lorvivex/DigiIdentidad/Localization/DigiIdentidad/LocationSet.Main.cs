/*
 * Exposes localized UI text as static read-only string properties, each returning
 * ResourceManager.GetString for one literal key and the class's resourceCulture. Every key literal
 * is spelled exactly like its property name, so the property name, the literal and the resource
 * entry must stay in step. No getter caches its result: each read does a fresh lookup, so the text
 * follows whatever resourceCulture holds at the moment of the read. A caller that stores a
 * returned string keeps that language until it reads the property again. The properties hold no
 * state of their own, so they can be read in any order.
 */
namespace Lorvivex.DigiIdentidad.Localization.DigiIdentidad {
    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    public partial class LocationSet {
        
        /// <summary>
        /// The four RunWorkerCompleted keys start with a capital "Main_", while keys from
        /// main_BtnAutodetectarAreas_Label onward start with "main_". Each literal is passed to
        /// GetString unchanged, so it must match the entry's spelling exactly, and its casing too
        /// when the ResourceManager does not ignore case. Renaming the property with a refactoring
        /// tool leaves the string literal untouched. A changed literal compiles without complaint
        /// and only fails when the lookup runs.
        /// </summary>
        public static string Main_backgroundWorker_RunWorkerCompleted_MsgBoxProcesoCancelado {
            get {
                return ResourceManager.GetString("Main_backgroundWorker_RunWorkerCompleted_MsgBoxProcesoCancelado", resourceCulture);
            }
        }
        
        /// <summary>
        /// This key is the previous key plus a "ProcesarCarpeta" suffix, but the two are separate
        /// entries. Nothing here falls back from the longer key to the shorter one, so each needs
        /// its own entry in every culture that should translate it.
        /// </summary>
        public static string Main_backgroundWorker_RunWorkerCompleted_MsgBoxProcesoCanceladoProcesarCarpeta {
            get {
                return ResourceManager.GetString("Main_backgroundWorker_RunWorkerCompleted_MsgBoxProcesoCanceladoProcesarCarpeta", resourceCulture);
            }
        }
        
        /// <summary>
        /// Text1 and Text2 are two independent entries. Nothing in this class joins them, so any
        /// caller that shows them together decides their order and the separator between them.
        /// </summary>
        public static string Main_backgroundWorker_RunWorkerCompleted_TextoBarraEstadoText1 {
            get {
                return ResourceManager.GetString("Main_backgroundWorker_RunWorkerCompleted_TextoBarraEstadoText1", resourceCulture);
            }
        }
        
        public static string Main_backgroundWorker_RunWorkerCompleted_TextoBarraEstadoText2 {
            get {
                return ResourceManager.GetString("Main_backgroundWorker_RunWorkerCompleted_TextoBarraEstadoText2", resourceCulture);
            }
        }
        
        /// <summary>
        /// The three DoWork keys name backgroundWorkerEscaner rather than backgroundWorker, and
        /// they spell "MsgBOx" with a capital O. The literals must keep that spelling to match
        /// their entries.
        /// </summary>
        public static string Main_backgroundWorkerEscaner_DoWork_MsgBOxProcesar {
            get {
                return ResourceManager.GetString("Main_backgroundWorkerEscaner_DoWork_MsgBOxProcesar", resourceCulture);
            }
        }
        
        /// <summary>
        /// This key shares the "MsgBOxProcesar" stem with the previous one but is a distinct entry.
        /// A lookup by either key never returns the other key's text.
        /// </summary>
        public static string Main_backgroundWorkerEscaner_DoWork_MsgBOxProcesarDesdeEscaner {
            get {
                return ResourceManager.GetString("Main_backgroundWorkerEscaner_DoWork_MsgBOxProcesarDesdeEscaner", resourceCulture);
            }
        }
        
        /// <summary>
        /// Compare Main_backgroundWorker_RunWorkerCompleted_MsgBoxProcesoCancelado. Both end in
        /// ProcesoCancelado, but they differ in the worker segment and in "MsgBOx" versus "MsgBox".
        /// They are separate entries that can hold different text.
        /// </summary>
        public static string Main_backgroundWorkerEscaner_DoWork_MsgBOxProcesoCancelado {
            get {
                return ResourceManager.GetString("Main_backgroundWorkerEscaner_DoWork_MsgBOxProcesoCancelado", resourceCulture);
            }
        }
        
        /// <summary>
        /// From here on, most controls have up to three properties: a Label, a ToolTipTitle and a
        /// ToolTipDescription, each with its own key built as main_, the control name and the
        /// suffix. Properties are listed alphabetically, ignoring case, with a control's properties
        /// kept together. That order has no effect on lookups, and a new property can go anywhere
        /// in the class.
        /// </summary>
        public static string main_BtnAutodetectarAreas_Label {
            get {
                return ResourceManager.GetString("main_BtnAutodetectarAreas_Label", resourceCulture);
            }
        }
        
        public static string main_BtnAutodetectarAreas_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_BtnAutodetectarAreas_ToolTipDescription", resourceCulture);
            }
        }
        
        public static string main_BtnAutodetectarAreas_ToolTipTitle {
            get {
                return ResourceManager.GetString("main_BtnAutodetectarAreas_ToolTipTitle", resourceCulture);
            }
        }
        
        /// <summary>
        /// The control segment here is "btnCancelarProcesando", with a lower-case "btn". Other keys
        /// such as main_BtnAutodetectarAreas_Label use "Btn", so the literal keeps its own casing
        /// rather than following its neighbours.
        /// </summary>
        public static string main_btnCancelarProcesando_Label {
            get {
                return ResourceManager.GetString("main_btnCancelarProcesando_Label", resourceCulture);
            }
        }
        
        public static string main_btnCancelarProcesando_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_btnCancelarProcesando_ToolTipDescription", resourceCulture);
            }
        }
        
        public static string main_btnCancelarProcesando_ToolTipTitle {
            get {
                return ResourceManager.GetString("main_btnCancelarProcesando_ToolTipTitle", resourceCulture);
            }
        }
        
        /// <summary>
        /// The four Crop keys (Ambas, Anverso, Firma, Reverso) each have only a Label. No tooltip
        /// properties exist for them, so a tooltip for these controls cannot be read from this
        /// class.
        /// </summary>
        public static string main_BtnCropAmbas_Label {
            get {
                return ResourceManager.GetString("main_BtnCropAmbas_Label", resourceCulture);
            }
        }
        
        public static string main_BtnCropAnverso_Label {
            get {
                return ResourceManager.GetString("main_BtnCropAnverso_Label", resourceCulture);
            }
        }
        
        public static string main_BtnCropFirma_Label {
            get {
                return ResourceManager.GetString("main_BtnCropFirma_Label", resourceCulture);
            }
        }
        
        public static string main_BtnCropReverso_Label {
            get {
                return ResourceManager.GetString("main_BtnCropReverso_Label", resourceCulture);
            }
        }
        
        /// <summary>
        /// btnDigitalizarDoc has a ToolTipDescription and a ToolTipTitle but no Label property,
        /// unlike most controls that carry all three.
        /// </summary>
        public static string main_btnDigitalizarDoc_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_btnDigitalizarDoc_ToolTipDescription", resourceCulture);
            }
        }
        
        public static string main_btnDigitalizarDoc_ToolTipTitle {
            get {
                return ResourceManager.GetString("main_btnDigitalizarDoc_ToolTipTitle", resourceCulture);
            }
        }

        /// <summary>
        /// This key reads EliminarArea_Reverso, while main_BtnEliminarAreas_Reverso_Label below
        /// reads EliminarAreas_Reverso. They differ by one "s", are separate entries and can return
        /// different text.
        /// </summary>
        public static string main_BtnEliminarArea_Reverso_Label {
            get {
                return ResourceManager.GetString("main_BtnEliminarArea_Reverso_Label", resourceCulture);
            }
        }
        
        /// <summary>
        /// The Anverso and Reverso variants of EliminarAreas each have a Label, a
        /// ToolTipDescription and a ToolTipTitle. Their keys differ only in the Anverso/Reverso
        /// segment and in the casing of the title suffix noted next.
        /// </summary>
        public static string main_BtnEliminarAreas_Anverso_Label {
            get {
                return ResourceManager.GetString("main_BtnEliminarAreas_Anverso_Label", resourceCulture);
            }
        }
        
        public static string main_BtnEliminarAreas_Anverso_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_BtnEliminarAreas_Anverso_ToolTipDescription", resourceCulture);
            }
        }
        
        /// <summary>
        /// This suffix is spelled "ToolTiptitle" with a lower-case t, whereas
        /// main_BtnEliminarAreas_Reverso_ToolTipTitle uses "ToolTipTitle". Code that builds a key
        /// from a control name plus a fixed suffix would not reach this entry, so read it through
        /// this property.
        /// </summary>
        public static string main_BtnEliminarAreas_Anverso_ToolTiptitle {
            get {
                return ResourceManager.GetString("main_BtnEliminarAreas_Anverso_ToolTiptitle", resourceCulture);
            }
        }
        
        public static string main_BtnEliminarAreas_Reverso_Label {
            get {
                return ResourceManager.GetString("main_BtnEliminarAreas_Reverso_Label", resourceCulture);
            }
        }
        
        public static string main_BtnEliminarAreas_Reverso_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_BtnEliminarAreas_Reverso_ToolTipDescription", resourceCulture);
            }
        }
        
        public static string main_BtnEliminarAreas_Reverso_ToolTipTitle {
            get {
                return ResourceManager.GetString("main_BtnEliminarAreas_Reverso_ToolTipTitle", resourceCulture);
            }
        }
        
        /// <summary>
        /// EliminarAreaSeleccionada has Anverso and Reverso Label keys only. These are distinct
        /// from the EliminarAreas and EliminarArea keys above even though the control names start
        /// the same way.
        /// </summary>
        public static string main_BtnEliminarAreaSeleccionada_Anverso_Label {
            get {
                return ResourceManager.GetString("main_BtnEliminarAreaSeleccionada_Anverso_Label", resourceCulture);
            }
        }
        
        public static string main_BtnEliminarAreaSeleccionada_Reverso_Label {
            get {
                return ResourceManager.GetString("main_BtnEliminarAreaSeleccionada_Reverso_Label", resourceCulture);
            }
        }
        
        /// <summary>
        /// The "Ambos" key is spelled "Enderar", while the Anverso and Reverso keys below are
        /// spelled "Enderezar". Each literal must match its own entry as spelled.
        /// </summary>
        public static string main_BtnEnderar_Ambos_Label {
            get {
                return ResourceManager.GetString("main_BtnEnderar_Ambos_Label", resourceCulture);
            }
        }
        
        public static string main_BtnEnderezar_Anverso_Label {
            get {
                return ResourceManager.GetString("main_BtnEnderezar_Anverso_Label", resourceCulture);
            }
        }
        
        public static string main_BtnEnderezar_Reverso_Label {
            get {
                return ResourceManager.GetString("main_BtnEnderezar_Reverso_Label", resourceCulture);
            }
        }
        
        /// <summary>
        /// Five language buttons follow: English, French, Genman/German, Italian and Spanish. Each
        /// has a Label and a single ToolTip string rather than the ToolTipTitle/ToolTipDescription
        /// pair. Since every getter reads resourceCulture at call time, these labels are returned
        /// in whatever culture is current, not in the language they stand for.
        /// </summary>
        public static string main_btnEnglishLang_Label {
            get {
                return ResourceManager.GetString("main_btnEnglishLang_Label", resourceCulture);
            }
        }
        
        public static string main_btnEnglishLang_ToolTip {
            get {
                return ResourceManager.GetString("main_btnEnglishLang_ToolTip", resourceCulture);
            }
        }
        
        public static string main_btnFrenchLang_Label {
            get {
                return ResourceManager.GetString("main_btnFrenchLang_Label", resourceCulture);
            }
        }
        
        public static string main_btnFrenchLang_ToolTip {
            get {
                return ResourceManager.GetString("main_btnFrenchLang_ToolTip", resourceCulture);
            }
        }
        
        /// <summary>
        /// The Label key uses "Genman" while the ToolTip key for the same button uses "German".
        /// Both literals must stay exactly as written for their entries to be found.
        /// </summary>
        public static string main_btnGenmanLang_Label {
            get {
                return ResourceManager.GetString("main_btnGenmanLang_Label", resourceCulture);
            }
        }
        
        public static string main_btnGermanLang_ToolTip {
            get {
                return ResourceManager.GetString("main_btnGermanLang_ToolTip", resourceCulture);
            }
        }
        
        /// <summary>
        /// HacerOCR and HacerOCR2 are two independent sets of Label, ToolTipDescription and
        /// ToolTipTitle. The "2" is part of the key, and the two sets share no entries.
        /// </summary>
        public static string main_BtnHacerOCR_Label {
            get {
                return ResourceManager.GetString("main_BtnHacerOCR_Label", resourceCulture);
            }
        }
        
        public static string main_BtnHacerOCR_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_BtnHacerOCR_ToolTipDescription", resourceCulture);
            }
        }
        
        public static string main_BtnHacerOCR_ToolTipTitle {
            get {
                return ResourceManager.GetString("main_BtnHacerOCR_ToolTipTitle", resourceCulture);
            }
        }
        
        public static string main_BtnHacerOCR2_Label {
            get {
                return ResourceManager.GetString("main_BtnHacerOCR2_Label", resourceCulture);
            }
        }
        
        public static string main_BtnHacerOCR2_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_BtnHacerOCR2_ToolTipDescription", resourceCulture);
            }
        }
        
        public static string main_BtnHacerOCR2_ToolTipTitle {
            get {
                return ResourceManager.GetString("main_BtnHacerOCR2_ToolTipTitle", resourceCulture);
            }
        }
        
        public static string main_btnItalianLang_Label {
            get {
                return ResourceManager.GetString("main_btnItalianLang_Label", resourceCulture);
            }
        }
        
        public static string main_btnItalianLang_ToolTip {
            get {
                return ResourceManager.GetString("main_btnItalianLang_ToolTip", resourceCulture);
            }
        }
        
        /// <summary>
        /// MostrarOpciones has a Label only.
        /// </summary>
        public static string main_BtnMostrarOpciones_Label {
            get {
                return ResourceManager.GetString("main_BtnMostrarOpciones_Label", resourceCulture);
            }
        }
        
        /// <summary>
        /// ObtenerDesdeArchivo, ObtenerDesdeCarpeta and ObtenerDesdeEscaner each have all three
        /// properties. Their keys differ only in the source segment, so adding a fourth source
        /// means three new entries and three new properties in this pattern.
        /// </summary>
        public static string main_btnObtenerDesdeArchivo_Label {
            get {
                return ResourceManager.GetString("main_btnObtenerDesdeArchivo_Label", resourceCulture);
            }
        }
        
        public static string main_btnObtenerDesdeArchivo_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_btnObtenerDesdeArchivo_ToolTipDescription", resourceCulture);
            }
        }
        
        public static string main_btnObtenerDesdeArchivo_ToolTipTitle {
            get {
                return ResourceManager.GetString("main_btnObtenerDesdeArchivo_ToolTipTitle", resourceCulture);
            }
        }
        
        public static string main_btnObtenerDesdeCarpeta_Label {
            get {
                return ResourceManager.GetString("main_btnObtenerDesdeCarpeta_Label", resourceCulture);
            }
        }
        
        public static string main_btnObtenerDesdeCarpeta_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_btnObtenerDesdeCarpeta_ToolTipDescription", resourceCulture);
            }
        }
        
        public static string main_btnObtenerDesdeCarpeta_ToolTipTitle {
            get {
                return ResourceManager.GetString("main_btnObtenerDesdeCarpeta_ToolTipTitle", resourceCulture);
            }
        }
        
        public static string main_btnObtenerDesdeEscaner_Label {
            get {
                return ResourceManager.GetString("main_btnObtenerDesdeEscaner_Label", resourceCulture);
            }
        }
        
        public static string main_btnObtenerDesdeEscaner_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_btnObtenerDesdeEscaner_ToolTipDescription", resourceCulture);
            }
        }
        
        public static string main_btnObtenerDesdeEscaner_ToolTipTitle {
            get {
                return ResourceManager.GetString("main_btnObtenerDesdeEscaner_ToolTipTitle", resourceCulture);
            }
        }
        
        /// <summary>
        /// ObtenerDocumentos has a Label only.
        /// </summary>
        public static string main_BtnObtenerDocumentos_Label {
            get {
                return ResourceManager.GetString("main_BtnObtenerDocumentos_Label", resourceCulture);
            }
        }
        
        /// <summary>
        /// The CodBarras variant of ObtenerTipoDOCSplit uses a Label plus a single ToolTip. The
        /// plain ObtenerTipoDOCSplit keys below use a ToolTipDescription and ToolTipTitle pair
        /// instead, so the two controls have different tooltip shapes.
        /// </summary>
        public static string main_BtnObtenerTipoDOCSplit_CodBarras_Label {
            get {
                return ResourceManager.GetString("main_BtnObtenerTipoDOCSplit_CodBarras_Label", resourceCulture);
            }
        }
        
        public static string main_BtnObtenerTipoDOCSplit_CodBarras_ToolTip {
            get {
                return ResourceManager.GetString("main_BtnObtenerTipoDOCSplit_CodBarras_ToolTip", resourceCulture);
            }
        }
        
        public static string main_BtnObtenerTipoDOCSplit_Label {
            get {
                return ResourceManager.GetString("main_BtnObtenerTipoDOCSplit_Label", resourceCulture);
            }
        }
        
        public static string main_BtnObtenerTipoDOCSplit_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_BtnObtenerTipoDOCSplit_ToolTipDescription", resourceCulture);
            }
        }
        
        public static string main_BtnObtenerTipoDOCSplit_ToolTipTitle {
            get {
                return ResourceManager.GetString("main_BtnObtenerTipoDOCSplit_ToolTipTitle", resourceCulture);
            }
        }
        
        /// <summary>
        /// Recortar has a Label and a ToolTipTitle in the usual underscore form. Its description
        /// property follows with a differently shaped key.
        /// </summary>
        public static string main_BtnRecortar_Label {
            get {
                return ResourceManager.GetString("main_BtnRecortar_Label", resourceCulture);
            }
        }
        
        public static string main_BtnRecortar_ToolTipTitle {
            get {
                return ResourceManager.GetString("main_BtnRecortar_ToolTipTitle", resourceCulture);
            }
        }
        
        /// <summary>
        /// This key has no underscore before "ToolTipDescription", unlike
        /// main_BtnRecortar_ToolTipTitle. A key assembled as control name plus
        /// "_ToolTipDescription" would not find this entry.
        /// </summary>
        public static string main_BtnRecortarToolTipDescription {
            get {
                return ResourceManager.GetString("main_BtnRecortarToolTipDescription", resourceCulture);
            }
        }
        
        /// <summary>
        /// RotateAmbasCarasSplit and RotateAmbasCarasSplit2 each have their own three entries. The
        /// trailing "2" makes them unrelated keys.
        /// </summary>
        public static string main_BtnRotateAmbasCarasSplit_Label {
            get {
                return ResourceManager.GetString("main_BtnRotateAmbasCarasSplit_Label", resourceCulture);
            }
        }
        
        public static string main_BtnRotateAmbasCarasSplit_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_BtnRotateAmbasCarasSplit_ToolTipDescription", resourceCulture);
            }
        }
        
        public static string main_BtnRotateAmbasCarasSplit_ToolTipTitle {
            get {
                return ResourceManager.GetString("main_BtnRotateAmbasCarasSplit_ToolTipTitle", resourceCulture);
            }
        }
        
        public static string main_BtnRotateAmbasCarasSplit2_Label {
            get {
                return ResourceManager.GetString("main_BtnRotateAmbasCarasSplit2_Label", resourceCulture);
            }
        }
        
        public static string main_BtnRotateAmbasCarasSplit2_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_BtnRotateAmbasCarasSplit2_ToolTipDescription", resourceCulture);
            }
        }
        
        public static string main_BtnRotateAmbasCarasSplit2_ToolTipTitle {
            get {
                return ResourceManager.GetString("main_BtnRotateAmbasCarasSplit2_ToolTipTitle", resourceCulture);
            }
        }
        
        /// <summary>
        /// RotateAnverso and RotateReverso mirror each other with three properties each, differing
        /// only in the Anverso/Reverso segment.
        /// </summary>
        public static string main_BtnRotateAnverso_Label {
            get {
                return ResourceManager.GetString("main_BtnRotateAnverso_Label", resourceCulture);
            }
        }
        
        public static string main_BtnRotateAnverso_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_BtnRotateAnverso_ToolTipDescription", resourceCulture);
            }
        }
        
        public static string main_BtnRotateAnverso_ToolTipTitle {
            get {
                return ResourceManager.GetString("main_BtnRotateAnverso_ToolTipTitle", resourceCulture);
            }
        }
        
        public static string main_BtnRotateReverso_Label {
            get {
                return ResourceManager.GetString("main_BtnRotateReverso_Label", resourceCulture);
            }
        }
        
        public static string main_BtnRotateReverso_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_BtnRotateReverso_ToolTipDescription", resourceCulture);
            }
        }
        
        public static string main_BtnRotateReverso_ToolTipTitle {
            get {
                return ResourceManager.GetString("main_BtnRotateReverso_ToolTipTitle", resourceCulture);
            }
        }
        
        public static string main_btnSpanishLang_Label {
            get {
                return ResourceManager.GetString("main_btnSpanishLang_Label", resourceCulture);
            }
        }
        
        public static string main_btnSpanishLang_ToolTip {
            get {
                return ResourceManager.GetString("main_btnSpanishLang_ToolTip", resourceCulture);
            }
        }
        
        /// <summary>
        /// Fifteen document types follow, from Automatico to PermisoResidencia. Each has exactly
        /// one Label and one ToolTip, so thirty properties in all.
        /// </summary>
        public static string main_btnTipoDoc_Automatico_Label {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_Automatico_Label", resourceCulture);
            }
        }
        
        public static string main_btnTipoDoc_Automatico_ToolTip {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_Automatico_ToolTip", resourceCulture);
            }
        }
        
        public static string main_btnTipoDoc_Cheque_Label {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_Cheque_Label", resourceCulture);
            }
        }
        
        public static string main_btnTipoDoc_Cheque_ToolTip {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_Cheque_ToolTip", resourceCulture);
            }
        }
        
        /// <summary>
        /// Four CodBarras variants (1D, DataMatrix, PDF417, Qr) extend the TipoDoc pattern with one
        /// more segment. Their casing varies ("PDF417" versus "Qr"), and each literal keeps its
        /// own.
        /// </summary>
        public static string main_btnTipoDoc_CodBarras_1D_Label {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_CodBarras_1D_Label", resourceCulture);
            }
        }
        
        public static string main_btnTipoDoc_CodBarras_1D_ToolTip {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_CodBarras_1D_ToolTip", resourceCulture);
            }
        }
        
        public static string main_btnTipoDoc_CodBarras_DataMatrix_Label {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_CodBarras_DataMatrix_Label", resourceCulture);
            }
        }
        
        public static string main_btnTipoDoc_CodBarras_DataMatrix_ToolTip {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_CodBarras_DataMatrix_ToolTip", resourceCulture);
            }
        }
        
        public static string main_btnTipoDoc_CodBarras_PDF417_Label {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_CodBarras_PDF417_Label", resourceCulture);
            }
        }
        
        public static string main_btnTipoDoc_CodBarras_PDF417_ToolTip {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_CodBarras_PDF417_ToolTip", resourceCulture);
            }
        }
        
        public static string main_btnTipoDoc_CodBarras_Qr_Label {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_CodBarras_Qr_Label", resourceCulture);
            }
        }
        
        public static string main_btnTipoDoc_CodBarras_Qr_ToolTip {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_CodBarras_Qr_ToolTip", resourceCulture);
            }
        }
        
        /// <summary>
        /// Dni, DniAntiguo and eDni are three separate pairs. The lower-case "e" in eDni is part of
        /// its key.
        /// </summary>
        public static string main_btnTipoDoc_Dni_Label {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_Dni_Label", resourceCulture);
            }
        }
        
        public static string main_btnTipoDoc_Dni_ToolTip {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_Dni_ToolTip", resourceCulture);
            }
        }
        
        public static string main_btnTipoDoc_DniAntiguo_Label {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_DniAntiguo_Label", resourceCulture);
            }
        }
        
        public static string main_btnTipoDoc_DniAntiguo_ToolTip {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_DniAntiguo_ToolTip", resourceCulture);
            }
        }
        
        public static string main_btnTipoDoc_eDni_Label {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_eDni_Label", resourceCulture);
            }
        }
        
        public static string main_btnTipoDoc_eDni_ToolTip {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_eDni_ToolTip", resourceCulture);
            }
        }
        
        public static string main_btnTipoDoc_Extranjero_Label {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_Extranjero_Label", resourceCulture);
            }
        }
        
        public static string main_btnTipoDoc_Extranjero_ToolTip {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_Extranjero_ToolTip", resourceCulture);
            }
        }
        
        /// <summary>
        /// NIe and NIeAntiguo keep the mixed casing "NIe" in both Label and ToolTip keys.
        /// </summary>
        public static string main_btnTipoDoc_NIe_Label {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_NIe_Label", resourceCulture);
            }
        }
        
        public static string main_btnTipoDoc_NIe_ToolTip {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_NIe_ToolTip", resourceCulture);
            }
        }
        
        public static string main_btnTipoDoc_NIeAntiguo_Label {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_NIeAntiguo_Label", resourceCulture);
            }
        }
        
        public static string main_btnTipoDoc_NIeAntiguo_ToolTip {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_NIeAntiguo_ToolTip", resourceCulture);
            }
        }
        
        /// <summary>
        /// Pasaporte, PermisoConducir and PermisoResidencia complete the fifteen TipoDoc pairs with
        /// the same Label/ToolTip shape.
        /// </summary>
        public static string main_btnTipoDoc_Pasaporte_Label {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_Pasaporte_Label", resourceCulture);
            }
        }
        
        public static string main_btnTipoDoc_Pasaporte_ToolTip {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_Pasaporte_ToolTip", resourceCulture);
            }
        }
        
        public static string main_btnTipoDoc_PermisoConducir_Label {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_PermisoConducir_Label", resourceCulture);
            }
        }
        
        public static string main_btnTipoDoc_PermisoConducir_ToolTip {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_PermisoConducir_ToolTip", resourceCulture);
            }
        }
        
        public static string main_btnTipoDoc_PermisoResidencia_Label {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_PermisoResidencia_Label", resourceCulture);
            }
        }
        
        public static string main_btnTipoDoc_PermisoResidencia_ToolTip {
            get {
                return ResourceManager.GetString("main_btnTipoDoc_PermisoResidencia_ToolTip", resourceCulture);
            }
        }
        
        /// <summary>
        /// VerFotoYFirma has the full Label, ToolTipDescription and ToolTipTitle set.
        /// </summary>
        public static string main_BtnVerFotoYFirma_Label {
            get {
                return ResourceManager.GetString("main_BtnVerFotoYFirma_Label", resourceCulture);
            }
        }
        
        public static string main_BtnVerFotoYFirma_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_BtnVerFotoYFirma_ToolTipDescription", resourceCulture);
            }
        }
        
        public static string main_BtnVerFotoYFirma_ToolTipTitle {
            get {
                return ResourceManager.GetString("main_BtnVerFotoYFirma_ToolTipTitle", resourceCulture);
            }
        }
        
        /// <summary>
        /// Keys ending in "_Header" return single heading strings. This one and
        /// main_MultiIdioma_Header are separate entries, even though both names concern language.
        /// </summary>
        public static string main_CambiarIdiomaRibbonGroup_Header {
            get {
                return ResourceManager.GetString("main_CambiarIdiomaRibbonGroup_Header", resourceCulture);
            }
        }
        
        /// <summary>
        /// cmdAlternarCaras and cmdAlternarCaras2 are two independent three-property sets. Their
        /// keys use the "cmd" prefix rather than "Btn".
        /// </summary>
        public static string main_cmdAlternarCaras_Label {
            get {
                return ResourceManager.GetString("main_cmdAlternarCaras_Label", resourceCulture);
            }
        }
        
        public static string main_cmdAlternarCaras_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_cmdAlternarCaras_ToolTipDescription", resourceCulture);
            }
        }
        
        public static string main_cmdAlternarCaras_ToolTipTitle {
            get {
                return ResourceManager.GetString("main_cmdAlternarCaras_ToolTipTitle", resourceCulture);
            }
        }
        
        public static string main_cmdAlternarCaras2_Label {
            get {
                return ResourceManager.GetString("main_cmdAlternarCaras2_Label", resourceCulture);
            }
        }
        
        public static string main_cmdAlternarCaras2_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_cmdAlternarCaras2_ToolTipDescription", resourceCulture);
            }
        }
        
        public static string main_cmdAlternarCaras2_ToolTipTitle {
            get {
                return ResourceManager.GetString("main_cmdAlternarCaras2_ToolTipTitle", resourceCulture);
            }
        }
        
        /// <summary>
        /// The four cmd...Command and cmdRapido... keys each have only a single ToolTip string,
        /// with no Label or split title and description.
        /// </summary>
        public static string main_cmdDigitalizarSinProcesarCommand_ToolTip {
            get {
                return ResourceManager.GetString("main_cmdDigitalizarSinProcesarCommand_ToolTip", resourceCulture);
            }
        }
        
        public static string main_cmdOpenDocumentCommand_ToolTip {
            get {
                return ResourceManager.GetString("main_cmdOpenDocumentCommand_ToolTip", resourceCulture);
            }
        }
        
        public static string main_cmdProcesarCarpetaCommand_ToolTip {
            get {
                return ResourceManager.GetString("main_cmdProcesarCarpetaCommand_ToolTip", resourceCulture);
            }
        }
        
        public static string main_cmdRapidoProcesarDesdeEscaner_ToolTip {
            get {
                return ResourceManager.GetString("main_cmdRapidoProcesarDesdeEscaner_ToolTip", resourceCulture);
            }
        }
        
        /// <summary>
        /// Enderezar, Extraer, Inicio and Lectura each have one Header string and no tooltip.
        /// </summary>
        public static string main_Enderezar_Header {
            get {
                return ResourceManager.GetString("main_Enderezar_Header", resourceCulture);
            }
        }
        
        public static string main_Extraer_Header {
            get {
                return ResourceManager.GetString("main_Extraer_Header", resourceCulture);
            }
        }
        
        public static string main_Inicio_Header {
            get {
                return ResourceManager.GetString("main_Inicio_Header", resourceCulture);
            }
        }
        
        /// <summary>
        /// The four keys ending in "_Content" (LabelAreaZoom, LabelArrastre, LabelCursor,
        /// LabelSeleccionar) use a fourth suffix besides Label, ToolTip and Header. A new entry of
        /// this kind needs that same suffix in its key.
        /// </summary>
        public static string main_LabelAreaZoom_Content {
            get {
                return ResourceManager.GetString("main_LabelAreaZoom_Content", resourceCulture);
            }
        }
        
        public static string main_LabelArrastre_Content {
            get {
                return ResourceManager.GetString("main_LabelArrastre_Content", resourceCulture);
            }
        }
        
        public static string main_LabelCursor_Content {
            get {
                return ResourceManager.GetString("main_LabelCursor_Content", resourceCulture);
            }
        }
        
        public static string main_LabelSeleccionar_Content {
            get {
                return ResourceManager.GetString("main_LabelSeleccionar_Content", resourceCulture);
            }
        }
        
        public static string main_Lectura_Header {
            get {
                return ResourceManager.GetString("main_Lectura_Header", resourceCulture);
            }
        }
        
        /// <summary>
        /// MenuGuardar, MultiIdioma, PrintAll and PrintOnlyImages are Header-only entries. PrintAll
        /// and PrintOnlyImages are distinct keys that can return different text.
        /// </summary>
        public static string main_MenuGuardar_Header {
            get {
                return ResourceManager.GetString("main_MenuGuardar_Header", resourceCulture);
            }
        }
        
        public static string main_MultiIdioma_Header {
            get {
                return ResourceManager.GetString("main_MultiIdioma_Header", resourceCulture);
            }
        }
        
        public static string main_PrintAll_Header {
            get {
                return ResourceManager.GetString("main_PrintAll_Header", resourceCulture);
            }
        }
        
        public static string main_PrintOnlyImages_Header {
            get {
                return ResourceManager.GetString("main_PrintOnlyImages_Header", resourceCulture);
            }
        }
        
        /// <summary>
        /// PunteroArrastre and PunteroNada each have a ToolTipDescription and ToolTipTitle but no
        /// Label.
        /// </summary>
        public static string main_PunteroArrastre_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_PunteroArrastre_ToolTipDescription", resourceCulture);
            }
        }
        
        public static string main_PunteroArrastre_ToolTipTitle {
            get {
                return ResourceManager.GetString("main_PunteroArrastre_ToolTipTitle", resourceCulture);
            }
        }
        
        public static string main_PunteroNada_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_PunteroNada_ToolTipDescription", resourceCulture);
            }
        }
        
        public static string main_PunteroNada_ToolTipTitle {
            get {
                return ResourceManager.GetString("main_PunteroNada_ToolTipTitle", resourceCulture);
            }
        }
        
        /// <summary>
        /// RatonPuntero and Recortar each have one Header. main_Recortar_Header is a different
        /// entry from the main_BtnRecortar keys above.
        /// </summary>
        public static string main_RatonPuntero_Header {
            get {
                return ResourceManager.GetString("main_RatonPuntero_Header", resourceCulture);
            }
        }
        
        public static string main_Recortar_Header {
            get {
                return ResourceManager.GetString("main_Recortar_Header", resourceCulture);
            }
        }
        
        /// <summary>
        /// RibbonAplicationArchivo has five strings: Label, ToolTipDescription, ToolTipTitle, and a
        /// footer pair ToolTipFooterDescription and ToolTipFooterTitle. Its keys spell "Aplication"
        /// with one p, which the literals must keep.
        /// </summary>
        public static string main_RibbonAplicationArchivo_Label {
            get {
                return ResourceManager.GetString("main_RibbonAplicationArchivo_Label", resourceCulture);
            }
        }
        
        public static string main_RibbonAplicationArchivo_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_RibbonAplicationArchivo_ToolTipDescription", resourceCulture);
            }
        }
        
        public static string main_RibbonAplicationArchivo_ToolTipFooterDescription {
            get {
                return ResourceManager.GetString("main_RibbonAplicationArchivo_ToolTipFooterDescription", resourceCulture);
            }
        }
        
        public static string main_RibbonAplicationArchivo_ToolTipFooterTitle {
            get {
                return ResourceManager.GetString("main_RibbonAplicationArchivo_ToolTipFooterTitle", resourceCulture);
            }
        }
        
        public static string main_RibbonAplicationArchivo_ToolTipTitle {
            get {
                return ResourceManager.GetString("main_RibbonAplicationArchivo_ToolTipTitle", resourceCulture);
            }
        }
        
        /// <summary>
        /// The five RibbonApplicationMenuItem keys (Abrir, Cerrar, GuardarComo, Imprimir,
        /// Informacion) spell "Application" with two p's. They do not share a prefix with the
        /// RibbonAplicationArchivo keys above.
        /// </summary>
        public static string main_RibbonApplicationMenuItemAbrir_Header {
            get {
                return ResourceManager.GetString("main_RibbonApplicationMenuItemAbrir_Header", resourceCulture);
            }
        }
        
        public static string main_RibbonApplicationMenuItemCerrar_Header {
            get {
                return ResourceManager.GetString("main_RibbonApplicationMenuItemCerrar_Header", resourceCulture);
            }
        }
        
        public static string main_RibbonApplicationMenuItemGuardarComo_Header {
            get {
                return ResourceManager.GetString("main_RibbonApplicationMenuItemGuardarComo_Header", resourceCulture);
            }
        }
        
        public static string main_RibbonApplicationMenuItemImprimir_Header {
            get {
                return ResourceManager.GetString("main_RibbonApplicationMenuItemImprimir_Header", resourceCulture);
            }
        }
        
        public static string main_RibbonApplicationMenuItemInformacion_Header {
            get {
                return ResourceManager.GetString("main_RibbonApplicationMenuItemInformacion_Header", resourceCulture);
            }
        }
        
        /// <summary>
        /// RibbonButton1 has all three properties under its own name. Renaming the property would
        /// not change the key it looks up.
        /// </summary>
        public static string main_RibbonButton1_Label {
            get {
                return ResourceManager.GetString("main_RibbonButton1_Label", resourceCulture);
            }
        }
        
        public static string main_RibbonButton1_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_RibbonButton1_ToolTipDescription", resourceCulture);
            }
        }
        
        public static string main_RibbonButton1_ToolTipTitle {
            get {
                return ResourceManager.GetString("main_RibbonButton1_ToolTipTitle", resourceCulture);
            }
        }
        
        /// <summary>
        /// RibbonButtonAcercaDe has a Label only.
        /// </summary>
        public static string main_RibbonButtonAcercaDe_Label {
            get {
                return ResourceManager.GetString("main_RibbonButtonAcercaDe_Label", resourceCulture);
            }
        }
        
        /// <summary>
        /// RibbonButtonAnterior has the full Label, ToolTipDescription and ToolTipTitle set.
        /// </summary>
        public static string main_RibbonButtonAnterior_Label {
            get {
                return ResourceManager.GetString("main_RibbonButtonAnterior_Label", resourceCulture);
            }
        }
        
        public static string main_RibbonButtonAnterior_ToolTipDescription {
            get {
                return ResourceManager.GetString("main_RibbonButtonAnterior_ToolTipDescription", resourceCulture);
            }
        }
        
        public static string main_RibbonButtonAnterior_ToolTipTitle {
            get {
                return ResourceManager.GetString("main_RibbonButtonAnterior_ToolTipTitle", resourceCulture);
            }
        }
        
        /// <summary>
        /// The RibbonButtonClickRotate keys come in three numbers (180, 270, 90), each with a
        /// plain, an Anverso and a Reverso Label, so nine Label-only properties. They sort
        /// alphabetically as strings, which is why 180 and 270 come before 90.
        /// </summary>
        public static string main_RibbonButtonClickRotate180_Label {
            get {
                return ResourceManager.GetString("main_RibbonButtonClickRotate180_Label", resourceCulture);
            }
        }
        
        public static string main_RibbonButtonClickRotate180Anverso_Label {
            get {
                return ResourceManager.GetString("main_RibbonButtonClickRotate180Anverso_Label", resourceCulture);
            }
        }
        
        public static string main_RibbonButtonClickRotate180Reverso_Label {
            get {
                return ResourceManager.GetString("main_RibbonButtonClickRotate180Reverso_Label", resourceCulture);
            }
        }
        
        public static string main_RibbonButtonClickRotate270_Label {
            get {
                return ResourceManager.GetString("main_RibbonButtonClickRotate270_Label", resourceCulture);
            }
        }
        
        public static string main_RibbonButtonClickRotate270Anverso_Label {
            get {
                return ResourceManager.GetString("main_RibbonButtonClickRotate270Anverso_Label", resourceCulture);
            }
        }
        
        public static string main_RibbonButtonClickRotate270Reverso_Label {
            get {
                return ResourceManager.GetString("main_RibbonButtonClickRotate270Reverso_Label", resourceCulture);
            }
        }
        
        public static string main_RibbonButtonClickRotate90_Label {
            get {
                return ResourceManager.GetString("main_RibbonButtonClickRotate90_Label", resourceCulture);
            }
        }
        
        public static string main_RibbonButtonClickRotate90Anverso_Label {
            get {
                return ResourceManager.GetString("main_RibbonButtonClickRotate90Anverso_Label", resourceCulture);
            }
        }
        
        /// <summary>
        /// The last property follows the same pattern. A new string needs an entry with the same
        /// key in the resources and a getter whose literal spells that key exactly, because nothing
        /// checks the literal until GetString runs.
        /// </summary>
        public static string main_RibbonButtonClickRotate90Reverso_Label {
            get {
                return ResourceManager.GetString("main_RibbonButtonClickRotate90Reverso_Label", resourceCulture);
            }
        }
    }
}
