''' <summary>
''' Names the INI sections and maps every key from INIKeys to the section it belongs in, so the
''' section for a key comes from one dictionary lookup. The table is built once, when the class is
''' first used, from the INIKeys values and section names current at that moment. Each of the 46
''' INIKeys entries appears exactly once: 2 in Info, 5 in Launch, 1 in Application and the remaining
''' 38 in Scanning.
''' </summary>
Public Class INISections

    ''' <summary>
    ''' The section names are shared and settable. SectionMembers stores the values present at type
    ''' initialization, so assigning a new name here later does not change the table.
    ''' </summary>
    Public Shared Property INFO As String = "Info"

    Public Shared Property LAUNCH As String = "Launch"

    ''' <summary>
    ''' Receives 38 of the 46 keys: every key from BlankPageSkip onward, plus DocTypeDetection.
    ''' </summary>
    Public Shared Property SCANNING As String = "Scanning"

    Public Shared Property Application As String = "Application"

    ''' <summary>
    ''' Shared initializers run in textual order, so this must stay below INFO, LAUNCH, SCANNING and
    ''' Application; if it were moved above them, every value would be Nothing. The default string
    ''' comparer is ordinal and case-sensitive. SectionMembers(INIKeys.Deskew) returns "Scanning",
    ''' SectionMembers("linearscan") throws KeyNotFoundException, and TryGetValue returns False
    ''' instead. A second entry with an existing key would throw ArgumentException during type
    ''' initialization, which surfaces as TypeInitializationException on first use.
    ''' </summary>
    Public Shared Property SectionMembers As New Dictionary(Of String, String) From
                                                     {
                                                        {INIKeys.IFVersion, INFO},
                                                        {INIKeys.FileVersion, INFO},
                                                        {INIKeys.WithoutLaunch, LAUNCH},
                                                        {INIKeys.Wait, Application},
                                                        {INIKeys.Label, LAUNCH},
                                                        {INIKeys.ProfileDescription, LAUNCH},
                                                        {INIKeys.ProfileIcon, LAUNCH},
                                                        {INIKeys.ProfileName, LAUNCH},
                                                        {INIKeys.BlankPageSkip, SCANNING},
                                                        {INIKeys.BWBrightness, SCANNING},
                                                        {INIKeys.ColorMode, SCANNING},
                                                        {INIKeys.Compression, SCANNING},
                                                        {INIKeys.ContinueScan, SCANNING},
                                                        {INIKeys.Deskew, SCANNING},
                                                        {INIKeys.FaceUp, SCANNING},
                                                        {INIKeys.FileNameFormat, SCANNING},
                                                        {INIKeys.FileCounterDigits, SCANNING},
                                                        {INIKeys.FileName, SCANNING},
                                                        {INIKeys.Format, SCANNING},
                                                        {INIKeys.HighCompression, SCANNING},
                                                        {INIKeys.LinearScan, SCANNING},
                                                        {INIKeys.MarkerIndex, SCANNING},
                                                        {INIKeys.MarkerIndexResult, SCANNING},
                                                        {INIKeys.MultiFeedControl, SCANNING},
                                                        {INIKeys.MultiPreCorrection, SCANNING},
                                                        {INIKeys.MultiCrop, SCANNING},
                                                        {INIKeys.OcrPage, SCANNING},
                                                        {INIKeys.Password, SCANNING},
                                                        {INIKeys.PaperSize, SCANNING},
                                                        {INIKeys.PDFA, SCANNING},
                                                        {INIKeys.PDFPageDivide, SCANNING},
                                                        {INIKeys.ReduceBleedThrough, SCANNING},
                                                        {INIKeys.Rename, SCANNING},
                                                        {INIKeys.Rotation, SCANNING},
                                                        {INIKeys.ScanMode, SCANNING},
                                                        {INIKeys.ScanningSide, SCANNING},
                                                        {INIKeys.SaveFolder, SCANNING},
                                                        {INIKeys.Searchable, SCANNING},
                                                        {INIKeys.SearchableLang, SCANNING},
                                                        {INIKeys.BookDivideType, SCANNING},
                                                        {INIKeys.BookPreCorrection, SCANNING},
                                                        {INIKeys.HighQualityImage, SCANNING},
                                                        {INIKeys.PaperType, SCANNING},
                                                        {INIKeys.TextOnlyDocument, SCANNING},
                                                        {INIKeys.AutoComposite, SCANNING},
                                                        {INIKeys.DocTypeDetection, SCANNING}}


End Class
