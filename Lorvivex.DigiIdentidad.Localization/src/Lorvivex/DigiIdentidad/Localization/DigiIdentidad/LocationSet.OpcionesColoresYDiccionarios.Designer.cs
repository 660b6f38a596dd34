namespace Lorvivex.DigiIdentidad.Localization.DigiIdentidad {
  public partial class LocationSet {

    public static string ntnOpcionesColores_btFrenteDocAccept_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_btFrenteDocAccept_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_btFrenteDocCancel_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_btFrenteDocCancel_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_btFrenteDocCopy_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_btFrenteDocCopy_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_btFrenteDocPaste_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_btFrenteDocPaste_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_btFullAlphaAccept_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_btFullAlphaAccept_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_btFullAlphaCancel_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_btFullAlphaCancel_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_btFullAlphaCopy_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_btFullAlphaCopy_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_btFullAlphaPaste_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_btFullAlphaPaste_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_btFullAlphaPaste1_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_btFullAlphaPaste1_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_btGuardarPerfilColores_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_btGuardarPerfilColores_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_btnCancelCambios_ToolTip {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_btnCancelCambios_ToolTip", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_btPanelesAccept_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_btPanelesAccept_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_btPanelesCancel_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_btPanelesCancel_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_btPanelesCopy_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_btPanelesCopy_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_btPanelesPaste_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_btPanelesPaste_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_btPizarraFondoAccept_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_btPizarraFondoAccept_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_btPizarraFondoCopy_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_btPizarraFondoCopy_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_btPizarraFondoPaste_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_btPizarraFondoPaste_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_CancelarCambios_ToolTip {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_CancelarCambios_ToolTip", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_GroupBoxCintaMenus_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_GroupBoxCintaMenus_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_GroupBoxPerfilDeColores_Header {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_GroupBoxPerfilDeColores_Header", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_LabelColorTerapia_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_LabelColorTerapia_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_lblConfig_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_lblConfig_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_RetablecerOpcionesColores_ToolTip {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_RetablecerOpcionesColores_ToolTip", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_RunCargaLoscolores_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_RunCargaLoscolores_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_RunDeFormaQue_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_RunDeFormaQue_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_RunPermitePersonalizar_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_RunPermitePersonalizar_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockAsignaAesta_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockAsignaAesta_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockAsignaAestaZona_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockAsignaAestaZona_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockAsignaEl_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockAsignaEl_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockAsignaEsta_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockAsignaEsta_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockAsignaEstaZona_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockAsignaEstaZona_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockAsignaEstaZonaColor_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockAsignaEstaZonaColor_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockAsignaEstaZonaEl_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockAsignaEstaZonaEl_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockAsignaEstaZonaElColor_Name {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockAsignaEstaZonaElColor_Name", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockCancelaLa_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockCancelaLa_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockCancelaLaSeleccion_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockCancelaLaSeleccion_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockCancelaLaSeleccionColor_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockCancelaLaSeleccionColor_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockCancelaLaSeleccionDel_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockCancelaLaSeleccionDel_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockCancelaLaSeleccionDelColor_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockCancelaLaSeleccionDelColor_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockCancelaSeleccionDelColorParaEsta_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockCancelaSeleccionDelColorParaEsta_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockColoFrente_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockColoFrente_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockColorDeFondo_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockColorDeFondo_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockCopiaColorSeleccionado_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockCopiaColorSeleccionado_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockCopiaEl_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockCopiaEl_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockCopiaElColor_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockCopiaElColor_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockCopiaElColorSeleccionado_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockCopiaElColorSeleccionado_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockCopiaElColorSeleccionadoCon_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockCopiaElColorSeleccionadoCon_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockCopiaElColorSeleccionadoConLo_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockCopiaElColorSeleccionadoConLo_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockCopiaElColorSeleccionadoConLoQue_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockCopiaElColorSeleccionadoConLoQue_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockEliminaElPerfil_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockEliminaElPerfil_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockFinFondoDatos_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockFinFondoDatos_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockFondoBarraEstado_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockFondoBarraEstado_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_textBlockFrenteBarraEstado_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_textBlockFrenteBarraEstado_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockFrenteDatos_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockFrenteDatos_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockguardaLasSelecciones_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockguardaLasSelecciones_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockInicioFondo_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockInicioFondo_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockPegaSelecciona_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockPegaSelecciona_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockPegaSeleccionaEn_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockPegaSeleccionaEn_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockPegaSeleccionaEnEsta_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockPegaSeleccionaEnEsta_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockPegaSeleccionaEnEstaZona_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockPegaSeleccionaEnEstaZona_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockPegaSeleccionaEsta_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockPegaSeleccionaEsta_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockPegaYSelec_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockPegaYSelec_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockPegaYSeleciona_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockPegaYSeleciona_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockPegaYsoluciona_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockPegaYsoluciona_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColores_TextBlockPerfilDeColores_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesColores_TextBlockPerfilDeColores_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesColoresCodeBehind_btCargarPerfilColoresClick_MesgBoxNohaSelec {
      get {
        return ResourceManager.GetString("ntnOpcionesColoresCodeBehind_btCargarPerfilColoresClick_MesgBoxNohaSelec", resourceCulture);
      }
    }

    public static string ntnOpcionesColoresCodeBehind_btCargarPerfilColoresClick_MesgBoxPerfilNo {
      get {
        return ResourceManager.GetString("ntnOpcionesColoresCodeBehind_btCargarPerfilColoresClick_MesgBoxPerfilNo", resourceCulture);
      }
    }

    public static string ntnOpcionesColoresCodeBehind_btEliminarPerfilColores_MsgBoxNoSeHa {
      get {
        return ResourceManager.GetString("ntnOpcionesColoresCodeBehind_btEliminarPerfilColores_MsgBoxNoSeHa", resourceCulture);
      }
    }

    public static string ntnOpcionesColoresCodeBehind_btEliminarPerfilColores_MsgBoxPerfilNo {
      get {
        return ResourceManager.GetString("ntnOpcionesColoresCodeBehind_btEliminarPerfilColores_MsgBoxPerfilNo", resourceCulture);
      }
    }

    public static string ntnOpcionesColoresCodeBehind_btGuardarPerfilColoresClick_MsgBoxDebeSeleccionar {
      get {
        return ResourceManager.GetString("ntnOpcionesColoresCodeBehind_btGuardarPerfilColoresClick_MsgBoxDebeSeleccionar", resourceCulture);
      }
    }

    public static string ntnOpcionesColoresCodeBehind_btGuardarPerfilColoresClick_MsgBoxelPerfil {
      get {
        return ResourceManager.GetString("ntnOpcionesColoresCodeBehind_btGuardarPerfilColoresClick_MsgBoxelPerfil", resourceCulture);
      }
    }

    public static string ntnOpcionesColoresCodeBehind_btGuardarPerfilColoresClick_MsgBoxPerfilGuardado {
      get {
        return ResourceManager.GetString("ntnOpcionesColoresCodeBehind_btGuardarPerfilColoresClick_MsgBoxPerfilGuardado", resourceCulture);
      }
    }

    public static string ntnOpcionesColoresCodeBehind_btGuardarPerfilColoresClick_MsgBoxPerfilNoSeleccionado {
      get {
        return ResourceManager.GetString("ntnOpcionesColoresCodeBehind_btGuardarPerfilColoresClick_MsgBoxPerfilNoSeleccionado", resourceCulture);
      }
    }

    public static string ntnOpcionesColoresCodeBehind_CancelarCambiosClick_MsgBoxDeseaContinuar {
      get {
        return ResourceManager.GetString("ntnOpcionesColoresCodeBehind_CancelarCambiosClick_MsgBoxDeseaContinuar", resourceCulture);
      }
    }

    public static string ntnOpcionesColoresCodeBehind_CancelarCambiosClick_MsgBoxEstaUsted {
      get {
        return ResourceManager.GetString("ntnOpcionesColoresCodeBehind_CancelarCambiosClick_MsgBoxEstaUsted", resourceCulture);
      }
    }

    public static string ntnOpcionesColoresCodeBehind_CancelarCambiosClick_MsgBoxSeRestableceran {
      get {
        return ResourceManager.GetString("ntnOpcionesColoresCodeBehind_CancelarCambiosClick_MsgBoxSeRestableceran", resourceCulture);
      }
    }

    public static string ntnOpcionesColoresCodeBehind_RestablecerOpcionesVentanaClick_MesgBoxDeseaContinuar {
      get {
        return ResourceManager.GetString("ntnOpcionesColoresCodeBehind_RestablecerOpcionesVentanaClick_MesgBoxDeseaContinuar", resourceCulture);
      }
    }

    public static string ntnOpcionesColoresCodeBehind_RestablecerOpcionesVentanaClick_MesgBoxEstaUsted {
      get {
        return ResourceManager.GetString("ntnOpcionesColoresCodeBehind_RestablecerOpcionesVentanaClick_MesgBoxEstaUsted", resourceCulture);
      }
    }

    public static string ntnOpcionesDiccionarios_BlockSeDebeMarcar_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesDiccionarios_BlockSeDebeMarcar_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesDiccionarios_btnAbrirDiccionarios_ToolTip {
      get {
        return ResourceManager.GetString("ntnOpcionesDiccionarios_btnAbrirDiccionarios_ToolTip", resourceCulture);
      }
    }

    public static string ntnOpcionesDiccionarios_btnCancelCambios_ToolTip {
      get {
        return ResourceManager.GetString("ntnOpcionesDiccionarios_btnCancelCambios_ToolTip", resourceCulture);
      }
    }

    public static string ntnOpcionesDiccionarios_chkConfirmarTerminos_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesDiccionarios_chkConfirmarTerminos_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesDiccionarios_chkNoUsarDiccionarios_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesDiccionarios_chkNoUsarDiccionarios_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesDiccionarios_LabelDiccionarios_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesDiccionarios_LabelDiccionarios_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesDiccionarios_lblAbrirDiccionarios_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesDiccionarios_lblAbrirDiccionarios_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesDiccionarios_lblDescartar_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesDiccionarios_lblDescartar_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesDiccionarios_RunTrateDe_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesDiccionarios_RunTrateDe_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesDiccionarios_TextBlockComoCorreccion_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesDiccionarios_TextBlockComoCorreccion_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesDiccionarios_TextBlockEstaOpcion_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesDiccionarios_TextBlockEstaOpcion_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesDiccionarios_TextBlockMostraraUnaInterfaz_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesDiccionarios_TextBlockMostraraUnaInterfaz_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesDiccionarios_TextBlockNoMostrarInformacion_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesDiccionarios_TextBlockNoMostrarInformacion_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesDiccionarios_TextBlockRestaurarDiccionarios_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesDiccionarios_TextBlockRestaurarDiccionarios_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesDiccionarios_TextBlockSeDebeMarcar_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesDiccionarios_TextBlockSeDebeMarcar_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesDiccionarios_TextBlockSiHaUtilizado_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesDiccionarios_TextBlockSiHaUtilizado_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesDiccionarios_TextBlocksiSeHabilita_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesDiccionarios_TextBlocksiSeHabilita_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesDiccionarios_TextBlockSiSeTilda_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesDiccionarios_TextBlockSiSeTilda_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesDiccionarios_TextBlockSolicitaInformacion_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesDiccionarios_TextBlockSolicitaInformacion_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesDiccionariosCodeBehind_btnLimpiarDicionarios_MouseEnter_lblDescartarContent {
      get {
        return ResourceManager.GetString("ntnOpcionesDiccionariosCodeBehind_btnLimpiarDicionarios_MouseEnter_lblDescartarContent", resourceCulture);
      }
    }

    public static string ntnOpcionesDiccionariosCodeBehind_CancelarCambios_Click_MsgBoxDeseaContinuar {
      get {
        return ResourceManager.GetString("ntnOpcionesDiccionariosCodeBehind_CancelarCambios_Click_MsgBoxDeseaContinuar", resourceCulture);
      }
    }

    public static string ntnOpcionesDiccionariosCodeBehind_CancelarCambios_Click_MsgBoxEstaUsted {
      get {
        return ResourceManager.GetString("ntnOpcionesDiccionariosCodeBehind_CancelarCambios_Click_MsgBoxEstaUsted", resourceCulture);
      }
    }

    public static string ntnOpcionesDiccionariosCodeBehind_CancelarCambios_Click_MsgBoxSeRestableceran {
      get {
        return ResourceManager.GetString("ntnOpcionesDiccionariosCodeBehind_CancelarCambios_Click_MsgBoxSeRestableceran", resourceCulture);
      }
    }

    public static string ntnOpcionesDigitalizacion_btnCancelCambios_ToolTip {
      get {
        return ResourceManager.GetString("ntnOpcionesDigitalizacion_btnCancelCambios_ToolTip", resourceCulture);
      }
    }

    public static string ntnOpcionesDigitalizacion_btnConfigurarEscaner_Click_MsgBoxDeseanContinuar {
      get {
        return ResourceManager.GetString("ntnOpcionesDigitalizacion_btnConfigurarEscaner_Click_MsgBoxDeseanContinuar", resourceCulture);
      }
    }

    public static string ntnOpcionesDigitalizacion_btnConfigurarEscaner_Click_MsgBoxEstaUsted {
      get {
        return ResourceManager.GetString("ntnOpcionesDigitalizacion_btnConfigurarEscaner_Click_MsgBoxEstaUsted", resourceCulture);
      }
    }

    public static string ntnOpcionesDigitalizacion_btnConfigurarEscaner_Click_MsgBoxNoseHaPodido {
      get {
        return ResourceManager.GetString("ntnOpcionesDigitalizacion_btnConfigurarEscaner_Click_MsgBoxNoseHaPodido", resourceCulture);
      }
    }

    public static string ntnOpcionesDigitalizacion_btnConfigurarEscaner_Click_MsgBoxseRestableceran {
      get {
        return ResourceManager.GetString("ntnOpcionesDigitalizacion_btnConfigurarEscaner_Click_MsgBoxseRestableceran", resourceCulture);
      }
    }

    public static string ntnOpcionesDigitalizacion_CancelarCambios_Click_MsgBoxDeseaContinuar {
      get {
        return ResourceManager.GetString("ntnOpcionesDigitalizacion_CancelarCambios_Click_MsgBoxDeseaContinuar", resourceCulture);
      }
    }

    public static string ntnOpcionesDigitalizacion_CancelarCambios_Click_MsgBoxEstaUsted {
      get {
        return ResourceManager.GetString("ntnOpcionesDigitalizacion_CancelarCambios_Click_MsgBoxEstaUsted", resourceCulture);
      }
    }

    public static string ntnOpcionesDigitalizacion_CancelarCambios_Click_MsgBoxSeRestableceran {
      get {
        return ResourceManager.GetString("ntnOpcionesDigitalizacion_CancelarCambios_Click_MsgBoxSeRestableceran", resourceCulture);
      }
    }

    public static string ntnOpcionesDigitalizacion_chkConfirmarCorrecciones_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesDigitalizacion_chkConfirmarCorrecciones_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesDigitalizacion_chkMostrarVentanConfiguracionEscaner_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesDigitalizacion_chkMostrarVentanConfiguracionEscaner_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesDigitalizacion_chkMostrarVentanProgresoEscaner_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesDigitalizacion_chkMostrarVentanProgresoEscaner_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesDigitalizacion_chkProcesarScanSnapAutomatico_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesDigitalizacion_chkProcesarScanSnapAutomatico_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesDigitalizacion_chkUnaSolaCara_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesDigitalizacion_chkUnaSolaCara_Text", resourceCulture);
      }
    }

    public static string ntnOpcionesDigitalizacion_chkVariosDocumentos_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesDigitalizacion_chkVariosDocumentos_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesDigitalizacion_cmbListaScaner_ToolTip {
      get {
        return ResourceManager.GetString("ntnOpcionesDigitalizacion_cmbListaScaner_ToolTip", resourceCulture);
      }
    }

    public static string ntnOpcionesDigitalizacion_labelDigitalización_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesDigitalizacion_labelDigitalización_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesDigitalizacion_LabelExcelente_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesDigitalizacion_LabelExcelente_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesDigitalizacion_LabelLento_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesDigitalizacion_LabelLento_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesDigitalizacion_LabelOrigenPapel_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesDigitalizacion_LabelOrigenPapel_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesDigitalizacion_LabelRapido_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesDigitalizacion_LabelRapido_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesDigitalizacion_LabelReducida_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesDigitalizacion_LabelReducida_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesDigitalizacion_LabelRelacion_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesDigitalizacion_LabelRelacion_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesDigitalizacion_LabelSegundos_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesDigitalizacion_LabelSegundos_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesDigitalizacion_lblCancelarCambios_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesDigitalizacion_lblCancelarCambios_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesDigitalizacion_OrigenJpgStrings {
      get {
        return ResourceManager.GetString("ntnOpcionesDigitalizacion_OrigenJpgStrings", resourceCulture);
      }
    }

    public static string ntnOpcionesDigitalizacion_pnlNombreEscaner_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesDigitalizacion_pnlNombreEscaner_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesDigitalizacion_pnlRetardoEscanerCamaPlana_Content {
      get {
        return ResourceManager.GetString("ntnOpcionesDigitalizacion_pnlRetardoEscanerCamaPlana_Content", resourceCulture);
      }
    }

    public static string ntnOpcionesdigitalizacion_Reload_ToolTip {
      get {
        return ResourceManager.GetString("ntnOpcionesdigitalizacion_Reload_ToolTip", resourceCulture);
      }
    }

    public static string ntnOpcionesDigitalizacion_RunAdf_Text {
      get {
        return ResourceManager.GetString("ntnOpcionesDigitalizacion_RunAdf_Text", resourceCulture);
      }
    }
  }
}
