/// <summary>
/// Supplies localization keys as static read-only properties, each getter returning a literal
/// identical to its property name; the class is stateless, lives in the global namespace and holds
/// nothing but these keys. A key becomes a full address when a caller formats it the way
/// LocalizeResourcesDictionaryEditor.GetString does, so About_cmdAccept_Text would be requested as
/// "Lorvivex.DigiIdentidad.Localization:LocationSetForDictionaryEditor:About_cmdAccept_Text".
/// Similar names are separate keys with separate entries:
/// MainForm_CmdLoadClientClick_frmFormLabel1Text and MainForm_cmdLoadClick_frmFormLabel1Text differ
/// in case and wording, and names ending in 2, such as
/// MainForm_MainFormFormClosing_frmFormTitleFieldText2, are not derived from their unnumbered
/// partners.
/// </summary>
public static class ResourceKeysDictioraryEditor
{
    public static string MainForm_CmdLoadClientClick_frmFormLabel1Text
    {
        get { return "MainForm_CmdLoadClientClick_frmFormLabel1Text"; }
    }
    
    public static string UCGridFilter_New_Label3Text 
    {
        get { return "UCGridFilter_New_Label3Text"; }
    }
    
    public static string EditCiudadPaisForm_New_TitleFieldText
    {
        get { return "EditCiudadPaisForm_New_TitleFieldText"; }
    }
    
    public static string UCGenericDictionary_EditCurrentCorrection_editformTitleFormText
    {
        get { return "UCGenericDictionary_EditCurrentCorrection_editformTitleFormText"; }
    }
    
    public static string UCCountriesDictionary_EditCurrentTerm_editformTitleFormText
    {
        get { return "UCCountriesDictionary_EditCurrentTerm_editformTitleFormText"; }
    }
    
    public static string MainForm_MainFormFormClosing_frmFormTitleFieldText2
    {
        get { return "MainForm_MainFormFormClosing_frmFormTitleFieldText2"; }
    }
    
    public static string UCGenericDictionary_AddNewCorrection_MsgBoxEsaCorreccion
    {
        get { return "UCGenericDictionary_AddNewCorrection_MsgBoxEsaCorreccion"; }
    }
    
    public static string ActionOverDictionary_KeyNotFoundException_ElObjetoactionOverDictionary
    {
        get { return "ActionOverDictionary_KeyNotFoundException_ElObjetoactionOverDictionary"; }
    }
    
    public static string DeleteCorrection_NotImplementedException
    {
        get { return "DeleteCorrection_NotImplementedException"; }
    }
    
    public static string cmdAcceptClick_StrLaClave
    {
        get { return "cmdAcceptClick_StrLaClave"; }
    }
    
    public static string MainForm_cmdLoadClick_frmFormLabel1Text
    {
        get { return "MainForm_cmdLoadClick_frmFormLabel1Text"; }
    }
    
    public static string EditCountryInfo_New_TitleFieldText
    {
        get { return "EditCountryInfo_New_TitleFieldText"; }
    }
    
    public static string MainForm_MainFormFormClosing_frmFormTitleFieldText
    {
        get { return "MainForm_MainFormFormClosing_frmFormTitleFieldText"; }
    }
    
    public static string UCCountriesDictionary_AddNewTerm_MsgBoxEseElementoYaExiste
    {
        get { return "UCCountriesDictionary_AddNewTerm_MsgBoxEseElementoYaExiste"; }
    }
    
    public static string MainForm_New_CmdDeleteCorrectionText
    {
        get { return "MainForm_New_CmdDeleteCorrectionText"; }
    }
    
    public static string MainForm_CmdMassiveCorrectionClick_MsgBoxEsteDiccionarioNoSoporta
    {
        get { return "MainForm_CmdMassiveCorrectionClick_MsgBoxEsteDiccionarioNoSoporta"; }
    }
    
    public static string cmdAcceptClick_StrClave
    {
        get { return "cmdAcceptClick_StrClave"; }
    }
    
    public static string UCGenericDictionary_RefreshData_ConstraintException
    {
        get { return "UCGenericDictionary_RefreshData_ConstraintException"; }
    }
    
    public static string MainForm_New_CmdSaveClientText
    {
        get { return "MainForm_New_CmdSaveClientText"; }
    }
    
    public static string UCCapitalsDictionary_ReloadData_ConstraintException
    {
        get { return "UCCapitalsDictionary_ReloadData_ConstraintException"; }
    }
    
    public static string MainForm_New_Label1
    {
        get { return "MainForm_New_Label1"; }
    }
    
    public static string MainForm_TryOpenPath_MsgBoxErrorDeFormato
    {
        get { return "MainForm_TryOpenPath_MsgBoxErrorDeFormato"; }
    }

    public static string ConfirmationForm_New_TitleFieldText
    {
        get { return "ConfirmationForm_New_TitleFieldText"; }
    }
    
    public static string UCGenericDictionary_New_Label2Text
    {
        get { return "UCGenericDictionary_New_Label2Text"; }
    }
    
    public static string UCGenericDictionary_New_Label1Text
    {
        get { return "UCGenericDictionary_New_Label1Text"; }
    }
    
    public static string MainForm_New_MeText
    {
        get { return "MainForm_New_MeText"; }
    }
    
    public static string UCGenericDictionary_AddNewCorrection_editformTitleFieldText
    {
        get { return "UCGenericDictionary_AddNewCorrection_editformTitleFieldText"; }
    }
    
    public static string UCGenericDictionary_DeleteCorrection_editformtxtValueText2
    {
        get { return "UCGenericDictionary_DeleteCorrection_editformtxtValueText2"; }
    }
    
    public static string About_cmdAccept_Text
    {
        get { return "About_cmdAccept_Text"; }
    }
    
    public static string UCCountriesDictionary_New_UcGridFilter1LabelText
    {
        get { return "UCCountriesDictionary_New_UcGridFilter1LabelText";}
    }
    
    public static string UCCitiesCountries_EditCurrentTerm_editformTitleFormText
    {
        get { return "UCCitiesCountries_EditCurrentTerm_editformTitleFormText"; }
    }
    
    public static string About_Label1_Text
    {
        get { return "About_Label1_Text"; }
    }
    
    public static string SelectDictionary_New_TitleField
    {
        get { return "SelectDictionary_New_TitleField"; }
    }
    
    public static string MainForm_ShowErrorMessage_MsgErrorSuUltimaOperacionNoSeHa
    {
        get { return "MainForm_ShowErrorMessage_MsgErrorSuUltimaOperacionNoSeHa"; }
    }
    
    public static string MainForm_New_CmdAddCorrectionText
    {
        get { return "MainForm_New_CmdAddCorrectionText"; }
    }
    
    public static string UCGenericDictionary_EditCurrentCorrection_MsgBoxEsaCorreccion
    {
        get { return "UCGenericDictionary_EditCurrentCorrection_MsgBoxEsaCorreccion"; }
    }
    
    public static string UCGenericDictionary_DelTerm_editformTitleFormText
    {
        get { return "UCGenericDictionary_DelTerm_editformTitleFormText"; }
    }
    
    public static string UCCitiesCountries_AddNewTerm_editformTitleFormText
    {
        get { return "UCCitiesCountries_AddNewTerm_editformTitleFormText"; }
    }
    
    public static string ConfirmationForm_New_Label1Text
    {
        get { return "ConfirmationForm_New_Label1Text"; }
    }
    
    public static string UCGenericDictionary_AddNewTerm_editformTitleFormText
    {
        get { return "UCGenericDictionary_AddNewTerm_editformTitleFormText"; }
    }

    public static string cmdAcceptClick_StrCorreccion
    {
        get { return "cmdAcceptClick_StrCorreccion"; }
    }
    
    public static string MainForm_New_CmdLoadClientText
    {
        get { return "MainForm_New_CmdLoadClientText"; }
    }
    
    public static string UCCitiesCountries_ReloadData_ConstraintException
    {
        get { return "UCCitiesCountries_ReloadData_ConstraintException"; }
    }
    
    public static string EditForm_New_TitleField
    {
        get { return "EditForm_New_TitleField"; }
    }
    
    public static string MainForm_CmdCombineDiccClick_MsgBoxAsegurese
    {
        get { return "MainForm_CmdCombineDiccClick_MsgBoxAsegurese"; }
    }
    
    public static string UCCountriesDictionary_ReloadData_ConstraintException
    {
        get { return "UCCountriesDictionary_ReloadData_ConstraintException"; }
    }
    
    public static string UCGenericDictionary_AddNewTerm_editformTitleFieldText
    {
        get { return "UCGenericDictionary_AddNewTerm_editformTitleFieldText"; }
    }
    
    public static string UCGenericDictionary_DeleteCorrection_editformTitleFormText
    {
        get { return "UCGenericDictionary_DeleteCorrection_editformTitleFormText"; }
    }
    
    public static string MainForm_New_CmdEditCorrectionText
    {
        get { return "MainForm_New_CmdEditCorrectionText"; }
    }
    
    public static string UCGenericDictionary_EditCurrentTerm_editformTitleFormText2
    {
        get { return "UCGenericDictionary_EditCurrentTerm_editformTitleFormText2"; }
    }
    
    public static string MainForm_New_Label3Text
    {
        get { return "MainForm_New_Label3Text"; }
    }
    
    public static string MainForm_New_CmdCombineDiccText
    {
        get { return "MainForm_New_CmdCombineDiccText"; }
    }
    
    public static string FillDictionary_New_MsgBoxOcurrio
    {
        get { return "FillDictionary_New_MsgBoxOcurrio"; }
    }
    
    public static string UCCountriesDictionary_AddNewTerm_editformTitleFormText
    {
        get { return "UCCountriesDictionary_AddNewTerm_editformTitleFormText"; }
    }
    
    public static string UCCitiesCountries_New_Label1
    {
        get { return "UCCitiesCountries_New_Label1"; }
    }
    
    public static string MainForm_TryOpenPath_MsgBoxError
    {
        get { return "MainForm_TryOpenPath_MsgBoxError"; }
    }
    
    public static string MainForm_New_Button1Text
    {
        get { return "MainForm_New_Button1Text"; }
    }
    
    public static string CombinationForm_TitleFormText
    {
        get { return "CombinationForm_TitleFormText"; }
    }
    
    public static string MainForm_cmdLoadClick_MsgBoxDiccionarioGuardado
    {
        get { return "MainForm_cmdLoadClick_MsgBoxDiccionarioGuardado"; }
    }
    
    public static string MainForm_ShowErrorMessage_MsgErrorSeHaProducidoUnError
    {
        get { return "MainForm_ShowErrorMessage_MsgErrorSeHaProducidoUnError"; }
    }
    
    public static string EditCountryInfo_New_Label2Text
    {
        get { return "EditCountryInfo_New_Label2Text"; }
    }
    
    public static string EditCountryInfo_New_Label1Text
    {
        get { return "EditCountryInfo_New_Label1Text"; }
    }
    
    public static string EditCurrentTerm_MsgBoxEseElementoYaExiste
    {
        get { return "EditCurrentTerm_MsgBoxEseElementoYaExiste"; }
    }
    
    public static string UCCitiesCountries_New_UcGridFilter1LabelText
    {
        get { return "UCCitiesCountries_New_UcGridFilter1LabelText"; }
    }
    
    public static string MainForm_CmdMassiveCorrectionClick_MsgBoxEsNecesarioRellenar
    {
        get { return "MainForm_CmdMassiveCorrectionClick_MsgBoxEsNecesarioRellenar"; }
    }
    
    public static string UCGridFilter_New_LabelText
    {
        get { return "UCGridFilter_New_LabelText"; }
    }
    
    public static string MainForm_New_CmdAcercaDeText
    {
        get { return "MainForm_New_CmdAcercaDeText"; }
    }

    public static string MainForm_CmdLoadClientClick_frmFormTitleFieldText
    {
        get { return "MainForm_CmdLoadClientClick_frmFormTitleFieldText"; }
    }

    public static string UCCountriesDictionary_New_Label1
    {
        get { return "UCCountriesDictionary_New_Label1"; }
    }
    
    public static string MainForm_TryOpenPath_MsgBoxNoSeReconoceElArchivo
    {
        get { return "MainForm_TryOpenPath_MsgBoxNoSeReconoceElArchivo"; }
    }
    
    public static string MainForm_New_CmdAddTermText
    {
        get { return "MainForm_New_CmdAddTermText"; }
    }
    
    public static string UCCapitalsDictionary_UcGridFilter1LabelText
    {
        get { return "UCCapitalsDictionary_UcGridFilter1LabelText"; }
    }
    
    public static string MainForm_CmdCombineDiccClick_MsgBoxAsegureseQueAmbos
    {
        get { return "MainForm_CmdCombineDiccClick_MsgBoxAsegureseQueAmbos"; }
    }
    
    public static string MainForm_cmdLoadClick_MsgBoxEditorDeDiccionarios
    {
        get { return "MainForm_cmdLoadClick_MsgBoxEditorDeDiccionarios"; }
    }
    
    public static string MainForm_New_CmdEditTermText
    {
        get { return "MainForm_New_CmdEditTermText"; }
    }
    
    public static string UCGenericDictionary_DeleteCorrection_editformTitleFieldText
    {
        get { return "UCGenericDictionary_DeleteCorrection_editformTitleFieldText"; }
    }
    
    public static string UCGenericDictionary_AddNewCorrection_editformTitleFormText
    {
        get { return "UCGenericDictionary_AddNewCorrection_editformTitleFormText"; }
    }
    
    public static string cmdAcceptClick_Str
    {
        get { return "cmdAcceptClick_Str"; }
    }
    
    public static string ActionOverDictionary_NoNullAllowedException_ElDiccionarioNoPuedeSerNulo
    {
        get { return "ActionOverDictionary_NoNullAllowedException_ElDiccionarioNoPuedeSerNulo"; }
    }
    
    public static string UCCitiesCountries_AddNewTerm_MsgBoxEseelemento
    {
        get { return "UCCitiesCountries_AddNewTerm_MsgBoxEseelemento"; }
    }
    
    public static string UCGenericDictionary_ReloadData_ConstraintException
    {
        get { return "UCGenericDictionary_ReloadData_ConstraintException"; }
    }
    
    public static string FillDictionary_New_MsgBoxError
    {
        get { return "FillDictionary_New_MsgBoxError"; }
    }
    
    public static string UCCapitalsDictionary_New_Label1
    {
        get { return "UCCapitalsDictionary_New_Label1"; }
    }
    
    public static string UCGenericDictionary_DelTerm_editformTitleFieldText
    {
        get { return "UCGenericDictionary_DelTerm_editformTitleFieldText"; }
    }
    
    public static string UCGenericDictionary_EditCurrentTerm_MsgBoxEseElementoYaExiste
    {
        get { return "UCGenericDictionary_EditCurrentTerm_MsgBoxEseElementoYaExiste"; }
    }
    
    public static string MainForm_TryOpenPath_MsgBoxNoseReconoceElFormatoDelArchivo
    {
        get { return "MainForm_TryOpenPath_MsgBoxNoseReconoceElFormatoDelArchivo"; }
    }
    
    public static string MainForm_New_CmdDeleteTermText
    {
        get { return "MainForm_New_CmdDeleteTermText"; }
    }
    
    public static string MainForm_New_CmdMassiveCorrectionText
    {
        get { return "MainForm_New_CmdMassiveCorrectionText"; }
    }

    public static string MainForm_CmdCombineDiccClick_MsgBoxSeleccionePrimero
	{
        get { return "MainForm_CmdCombineDiccClick_MsgBoxSeleccionePrimero"; }
    }
    
    public static string UCGenericDictionary_EditCurrentTerm_editformTitleFormText
    {
        get { return "UCGenericDictionary_EditCurrentTerm_editformTitleFormText"; }
    }
    
    public static string UCGenericDictionary_DeleteCorrection_editformTitleFieldText2
    {
        get { return "UCGenericDictionary_DeleteCorrection_editformTitleFieldText2"; }
    }
    
    public static string EditCiudadPaisForm_New_Label1Text
    {
        get { return "EditCiudadPaisForm_New_Label1Text"; }
    }
    
    public static string ConfirmationForm_New_ElementoText
    {
        get { return "ConfirmationForm_New_ElementoText"; }
    }
    
    public static string SelectDictionary_New_TitleFormText
    {
        get { return "SelectDictionary_New_TitleFormText"; }
    }
    
    public static string MainForm_cmdLoadClick_frmFormTitleFieldText
    {
        get { return "MainForm_cmdLoadClick_frmFormTitleFieldText"; }
    }
}
