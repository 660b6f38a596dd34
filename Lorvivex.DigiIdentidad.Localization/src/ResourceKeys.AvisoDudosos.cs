/*
 * Holds localization keys as static read-only properties of ResourceKeys, and each getter returns
 * a string literal identical to its own property name. Code can therefore refer to a key through a
 * compile-checked member instead of retyping the text. The strings are only names: translated text
 * is fetched by passing one to a lookup such as LocalizeResources.GetString, which adds the
 * assembly and dictionary in front of it.
 */
namespace Lorvivex.DigiIdentidad.Localization;

public static partial class ResourceKeys
{
    /// <summary>
    /// C# string literals are interned, so each call returns the same string instance and nothing
    /// is allocated per access; the same holds for every getter below.
    /// </summary>
    public static string ntnOpcionesMain_GuardarOpciones_MsgBoxAdvertencia
    {
        get { return "ntnOpcionesMain_GuardarOpciones_MsgBoxAdvertencia"; }
    }

    /// <summary>
    /// The returned text must match the entry name in the resource dictionary character for
    /// character. The property name is only how callers reach it, so renaming the property alone
    /// leaves lookups working, while editing the string changes which entry is read.
    /// </summary>
    public static string NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_Exception
    {
        get { return "NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_Exception"; }
    }

    public static string UsrCtrlImageInfo_lblPesoTitle2_Content
    {
        get { return "UsrCtrlImageInfo_lblPesoTitle2_Content"; }
    }

    public static string ntnOpcionesColores_btFondoDocFinalCopy_Content
    {
        get { return "ntnOpcionesColores_btFondoDocFinalCopy_Content"; }
    }
    
    public static string main_RibbonAplicationArchivo_ToolTipDescription
    {
        get { return "main_RibbonAplicationArchivo_ToolTipDescription"; }
    }

    public static string BocadilloAceptarProcesar_ButtonSi_ToolTip
    {
        get { return "BocadilloAceptarProcesar_ButtonSi_ToolTip"; }
    }

    public static string AcuseReciboNoHayCarpetaParaNotificador
    {
        get { return "AcuseReciboNoHayCarpetaParaNotificador"; }
    }

    public static string InformacionImagenCargada_lblEscTitle_Content
    {
        get { return "InformacionImagenCargada_lblEscTitle_Content"; }
    }

    public static string VentanaOpciones_btnCerrar_Click_MsgBoxPerfilNoHaGuardado
    {
        get { return "VentanaOpciones_btnCerrar_Click_MsgBoxPerfilNoHaGuardado"; }
    }
    
    public static string main_cmdAlternarCaras2_Label
    {
        get { return "main_cmdAlternarCaras2_Label"; }
    }

    public static string ntnOpcionesDiccionarios_chkNoUsarDiccionarios_Content
    {
        get { return "ntnOpcionesDiccionarios_chkNoUsarDiccionarios_Content"; }
    }

    public static string main_btnTipoDoc_eDni_ToolTip
    {
        get { return "main_btnTipoDoc_eDni_ToolTip"; }
    }
    
    public static string ntnOpcionesCarpetas_btnCSV_ToolTip
    {
        get { return "ntnOpcionesCarpetas_btnCSV_ToolTip"; }
    }

    public static string UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElFormatoFecha
    {
        get { return "UsrCtrlDocIdentidadVerticalCodeBehind_ValidarCampos_ElFormatoFecha"; }
    }
    
    public static string ntnOpcionesGeneral_chkImprimirAutomaticamente_Content
    {
        get { return "ntnOpcionesGeneral_chkImprimirAutomaticamente_Content"; }
    }

    public static string ntnOpcionesColores_TextBlockPegaYSelec_Text
    {
        get { return "ntnOpcionesColores_TextBlockPegaYSelec_Text"; }
    }
    
    public static string MainCodeBehind_EditorDocIdentidad_Aceptar_TextoBarraEstado
    {
        get { return "MainCodeBehind_EditorDocIdentidad_Aceptar_TextoBarraEstado"; }
    }

    public static string main_AreaZoom_ToolTipTitle
    {
        get { return "main_AreaZoom_ToolTipTitle"; }
    }
    
    public static string NtnColores_CargarPerfil_MsgBoxNoSeHaPodido
    {
        get { return "NtnColores_CargarPerfil_MsgBoxNoSeHaPodido"; }
    }

    public static string ntnCtrlDocIdentidadVertical_LbSexo_ToolTip
    {
        get { return "ntnCtrlDocIdentidadVertical_LbSexo_ToolTip"; }
    }

    public static string ntnOpcionesCarpetas_btnXML_ToolTip
    {
        get { return "ntnOpcionesCarpetas_btnXML_ToolTip"; }
    }

    public static string ntnOpcionesVentana_lblDescartar_Content
    {
        get { return "ntnOpcionesVentana_lblDescartar_Content"; }
    }

    public static string ntnOpcionesBarcode_RunUnaDemo_Text
    {
        get { return "ntnOpcionesBarcode_RunUnaDemo_Text"; }
    }

    public static string UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxNoHaSeleccionado
    {
        get { return "UsrCtrlVisorDNIVertical_RecortarFirmas_MsgBoxNoHaSeleccionado"; }
    }

    public static string main_RibbonButtonDocumentoSiguiente_Label
    {
        get { return "main_RibbonButtonDocumentoSiguiente_Label"; }
    }
    
    public static string main_RibbonToolTipPerfilDeColores_Description
    {
        get { return "main_RibbonToolTipPerfilDeColores_Description"; }
    }
    
    /// <summary>
    /// This key and ntnOpcionesMain_GuardarOpciones_MsgBoxAdvertencia share a prefix but are
    /// independent; nothing here joins them into one message.
    /// </summary>
    public static string ntnOpcionesMain_GuardarOpciones_MsgBoxParaQueLa
    {
        get { return "ntnOpcionesMain_GuardarOpciones_MsgBoxParaQueLa"; }
    }

    public static string ntnOpcionesDiccionariosCodeBehind_CancelarCambios_Click_MsgBoxDeseaContinuar
    {
        get { return "ntnOpcionesDiccionariosCodeBehind_CancelarCambios_Click_MsgBoxDeseaContinuar"; }
    }
    
    public static string UsrCtrlVisorDNIVertical_AutoDeskew_MsgBoxErrorEnderezar
    {
        get { return "UsrCtrlVisorDNIVertical_AutoDeskew_MsgBoxErrorEnderezar"; }
    }
            
    /// <summary>
    /// AvisoDudosos1, AvisoDudosos2 and AvisoDudosos3 are three separate keys declared out of
    /// numeric order; each resolves to its own entry, and declaration order has no effect on
    /// lookup.
    /// </summary>
    public static string AvisoDudosos2
    {
        get { return "AvisoDudosos2"; }
    }
    
    public static string AvisoDudosos3
    {
        get { return "AvisoDudosos3"; }
    }
    
    public static string AvisoDudosos1
    {
        get { return "AvisoDudosos1"; }
    }
    
    public static string VentanaOpciones_BtnAceptar_ToolTip
    {
        get { return "VentanaOpciones_BtnAceptar_ToolTip"; }
    }
    
    public static string ntnOpcionesDigitalizacion_TextBlockConsultarLa_Text
    {
        get { return "ntnOpcionesDigitalizacion_TextBlockConsultarLa_Text"; }
    }

    /// <summary>
    /// TextDeDocumentos1 and TextDeDocumentos2 differ only in the trailing digit, so each needs its
    /// own dictionary entry.
    /// </summary>
    public static string backgroundWorkerEscaner_ProgressChanged_TextDeDocumentos1
    {
        get { return "backgroundWorkerEscaner_ProgressChanged_TextDeDocumentos1"; }
    }

    public static string backgroundWorkerEscaner_ProgressChanged_TextDeDocumentos2
    {
        get { return "backgroundWorkerEscaner_ProgressChanged_TextDeDocumentos2"; }
    }
    
    /// <summary>
    /// Rotate270 and Rotate270Reverso are distinct keys, and no code here derives one from the
    /// other.
    /// </summary>
    public static string main_RibbonButtonClickRotate270_Label
    {
        get { return "main_RibbonButtonClickRotate270_Label"; }
    }

    public static string PedirFecha_TextBlockParaEsteTipo_Text
    {
        get { return "PedirFecha_TextBlockParaEsteTipo_Text"; }
    }
    
    public static string ntnCtrlDocIdentidadVertical_BtnAceptar_ToolTip
    {
        get { return "ntnCtrlDocIdentidadVertical_BtnAceptar_ToolTip"; }
    }
    
    public static string ntnCtrlDocIdentidadVertical_lbLugarNacimiento_Content
    {
        get { return "ntnCtrlDocIdentidadVertical_lbLugarNacimiento_Content"; }
    }

    public static string main_btnTipoDoc_PermisoConducir_Label
    {
        get { return "main_btnTipoDoc_PermisoConducir_Label"; }
    }

    /// <summary>
    /// Passed to LocalizeResources.GetString, this key becomes
    /// "Lorvivex.DigiIdentidad.Localization:LocationSet:main_Dudosos"; passed to
    /// HKLocalizeResources.GetString it would be looked up in HKLocationSet instead, so the key
    /// alone does not pick the dictionary.
    /// </summary>
    public static string main_Dudosos
    {
        get { return "main_Dudosos"; }
    }

    public static string ntnOpcionesFormatoSalida_TextBlockDependiendoDel_Text
    {
        get { return "ntnOpcionesFormatoSalida_TextBlockDependiendoDel_Text"; }
    }
    
    public static string main_RibbonButtonClickRotate270Reverso_Label
    {
        get { return "main_RibbonButtonClickRotate270Reverso_Label"; }
    }

    public static string ntnOpcionesDiccionarios_TextBlockSiHaUtilizado_Text
    {
        get { return "ntnOpcionesDiccionarios_TextBlockSiHaUtilizado_Text"; }
    }
    
    public static string main_RibbonButton1_Label
    {
        get { return "main_RibbonButton1_Label"; }
    }

    /// <summary>
    /// Adding a key takes a property whose literal matches an entry in the dictionary; the property
    /// itself supplies no translated text.
    /// </summary>
    public static string backgroundWorkerEscaner_ProgressChanged_TextImagenesObtenidas
    {
        get { return "backgroundWorkerEscaner_ProgressChanged_TextImagenesObtenidas"; }
    }
}
