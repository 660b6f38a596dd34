''' <summary>
''' Holds scan settings in which Nothing means "not set": every enum setting except PDFPageDivide is
''' nullable and starts as Nothing.
''' </summary>
Public Class ScanningClass

 ''' <summary>
 ''' Device starts as Nothing rather than Auto (0), so an unset device stays distinct from an
 ''' explicit Auto choice.
 ''' </summary>
 Public Property Device As EnumScanSnapDevices? = Nothing
 Public Property AutoComposite As EnumAutoComposite? = Nothing
 Public Property BlankPageSkip As EnumBlankPageSkip? = Nothing
 ''' <summary>
 ''' Here Nothing keeps "unset" apart from Standard brightness, whose value is 0 and would otherwise
 ''' be the default.
 ''' </summary>
 Public Property BWBrightness As EnumBWBrightness? = Nothing
 Public Property ColorMode As EnumColorMode? = Nothing
 Public Property Compression As EnumCompression? = Nothing
 Public Property ContinueScan As EnumContinueScan? = Nothing
 Public Property Deskew As EnumDeskew? = Nothing
 Public Property FaceUp As EnumFaceUp? = Nothing
 ''' <summary>
 ''' String settings have no initializer, so they also start as Nothing until they are assigned.
 ''' </summary>
 Public Property FileName As String
 Public Property FileCounterDigits As EnumFileCounterDigits? = Nothing
 Public Property FileNameFormat As EnumFileNameFormat? = Nothing
 Public Property Format As EnumFormat? = Nothing
 Public Property HighCompression As EnumHighCompression? = Nothing
 Public Property LinearScan As EnumLinearScan? = Nothing
 Public Property MarkerIndex As EnumMarkerIndex? = Nothing
 Public Property MarkerIndexResult As EnumMarkerIndexResult? = Nothing
 Public Property MultiFeedControl As EnumMultiFeedControl? = Nothing
 Public Property MultiCrop As EnumMultiCrop? = Nothing
 Public Property MultiPreCorrection As EnumMultiPreCorrection? = Nothing
 Public Property OcrPage As EnumOcrPage? = Nothing
 Public Property Password As EnumPassword? = Nothing
 ''' <summary>
 ''' The value 0 means AutomaticDetection, so only Nothing, and not 0, marks the paper size as
 ''' unset.
 ''' </summary>
 Public Property PaperSize As EnumPaperSize? = Nothing
 Public Property PDFA As EnumPDFA? = Nothing
 ''' <summary>
 ''' Unlike its neighbors it is neither marked nullable nor initialized, so it starts at its type's
 ''' default value.
 ''' </summary>
 Public Property PDFPageDivide As EnumPDFPageDivide
 Public Property ReduceBleedThrough As EnumReduceBleedThrough? = Nothing
 Public Property Rename As EnumRename? = Nothing
 Public Property Rotation As EnumRotation? = Nothing
 ''' <summary>
 ''' Auto here is 99 rather than 0, so a zero value would not match any named scan mode.
 ''' </summary>
 Public Property ScanMode As EnumScanMode? = Nothing
 Public Property ScanningSide As EnumScanningSide? = Nothing
 Public Property SaveFolder As String
 Public Property Searchable As EnumSearchable? = Nothing
 Public Property SearchableLang As EnumSearchableLang? = Nothing
 Public Property BookDivideType As EnumBookDivideType? = Nothing
 Public Property BookPreCorrection As EnumBookPreCorrection? = Nothing
 Public Property HighQualityImage As EnumHighQualityImage? = Nothing
 Public Property PaperType As EnumPaperType? = Nothing
 Public Property TextOnlyDocument As EnumTextOnlyDocument? = Nothing
 Public Property DocTypeDetection As EnumDocTypeDetection? = Nothing
End Class
