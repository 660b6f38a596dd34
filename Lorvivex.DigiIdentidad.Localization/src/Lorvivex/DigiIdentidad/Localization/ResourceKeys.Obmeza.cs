namespace Lorvivex.DigiIdentidad.Localization
{
    /// <summary>
    /// The external-processing factory keys under the class's current name (Obmeza...); each gives
    /// the key of the same text under its former name (Ntn...).
    /// </summary>
    public static partial class ResourceKeys
    {
        public static string ObmezaDocumentoIdentidadExternalProcessingFactory_GetObmezaDocumentoIdentidadExternalProcessing_strMsg1 => NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg1;
        public static string ObmezaDocumentoIdentidadExternalProcessingFactory_GetObmezaDocumentoIdentidadExternalProcessing_strMsg2 => NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg2;
        public static string ObmezaDocumentoIdentidadExternalProcessingFactory_GetObmezaDocumentoIdentidadExternalProcessing_strMsg3 => NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg3;
        public static string ObmezaDocumentoIdentidadExternalProcessingFactory_GetObmezaDocumentoIdentidadExternalProcessing_strMsg4 => NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg4;
        public static string ObmezaDocumentoIdentidadExternalProcessingFactory_GetObmezaDocumentoIdentidadExternalProcessing_strMsg5 => NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg5;
        public static string ObmezaDocumentoIdentidadExternalProcessingFactory_GetObmezaDocumentoIdentidadExternalProcessing_strMsg6 => NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg6;
        public static string ObmezaDocumentoIdentidadExternalProcessingFactory_GetObmezaDocumentoIdentidadExternalProcessing_strMsg7 => NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg7;
        public static string ObmezaDocumentoIdentidadExternalProcessingFactory_GetObmezaDocumentoIdentidadExternalProcessing_strMsg8 => NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg8;
        public static string ObmezaDocumentoIdentidadExternalProcessingFactory_GetObmezaDocumentoIdentidadExternalProcessing_strMsg9 => NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg9;
        public static string ObmezaDocumentoIdentidadExternalProcessingFactory_GetObmezaDocumentoIdentidadExternalProcessing_strMsg10 => NtnDocumentoIdentidadExternalProcessingFactory_GetNtnDocumentoIdentidadExternalProcessing_strMsg10;
    }
}
