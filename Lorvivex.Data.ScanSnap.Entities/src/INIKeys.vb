''' <summary>
''' Supplies the exact key names used in the INI file as shared string properties, so other code can
''' refer to a key by property instead of repeating the literal. INISections.SectionMembers uses
''' these values as dictionary keys to find each key's section, and reads them once, when that
''' dictionary is built. Because the properties have setters, reassigning one later changes what
''' callers read here but not the section lookup table.
''' </summary>
Public Class INIKeys

    ' Informacion
    Public Shared Property IFVersion As String = "IFVersion"

    Public Shared Property FileVersion As String = "FileVersion"

    ''' <summary>
    ''' Grouped under Informacion here, but INISections.SectionMembers maps it and the four keys
    ''' after it to the Launch section.
    ''' </summary>
    Public Shared Property WithoutLaunch As String = "WithoutLaunch"

    Public Shared Property Label As String = "Label"

    Public Shared Property ProfileDescription As String = "ProfileDescription"

    Public Shared Property ProfileIcon As String = "ProfileIcon"

    Public Shared Property ProfileName As String = "ProfileName"

    '---------------------------------------------------------------------------------
    Public Shared Property BlankPageSkip As String = "BlankPageSkip"

    Public Shared Property BWBrightness As String = "BWBrightness"

    Public Shared Property ColorMode As String = "ColorMode"

    Public Shared Property Compression As String = "Compression"

    Public Shared Property ContinueScan As String = "ContinueScan"

    Public Shared Property Deskew As String = "Deskew"

    Public Shared Property FaceUp As String = "FaceUp"

    Public Shared Property FileName As String = "FileName"

    ''' <summary>
    ''' The stored value has a lowercase d, unlike the property name. The section dictionary
    ''' compares case-sensitively, so a lookup with "FileCounterDigits" misses and only
    ''' "FileCounterdigits" finds the Scanning entry.
    ''' </summary>
    Public Shared Property FileCounterDigits As String = "FileCounterdigits"

    Public Shared Property FileNameFormat As String = "FileNameFormat"

    Public Shared Property Format As String = "Format"

    Public Shared Property HighCompression As String = "HighCompression"

    ''' <summary>
    ''' The same casing rule applies here: the stored key is "Linearscan", with a lowercase s.
    ''' </summary>
    Public Shared Property LinearScan As String = "Linearscan"

    Public Shared Property MarkerIndex As String = "MarkerIndex"

    Public Shared Property MarkerIndexResult As String = "MarkerIndexResult"

    Public Shared Property MultiFeedControl As String = "MultiFeedControl"

    Public Shared Property MultiCrop As String = "MultiCrop"

    Public Shared Property MultiPreCorrection As String = "MultiPreCorrection"

    Public Shared Property OcrPage As String = "OcrPage"

    Public Shared Property Password As String = "Password"

    Public Shared Property PaperSize As String = "PaperSize"

    Public Shared Property PDFA As String = "PDFA"

    Public Shared Property PDFPageDivide As String = "PDFPageDivide"

    Public Shared Property ReduceBleedThrough As String = "ReduceBleedThrough"

    Public Shared Property Rename As String = "Rename"

    Public Shared Property Rotation As String = "Rotation"

    Public Shared Property ScanMode As String = "ScanMode"

    Public Shared Property ScanningSide As String = "ScanningSide"

    Public Shared Property SaveFolder As String = "SaveFolder"

    Public Shared Property Searchable As String = "Searchable"

    Public Shared Property SearchableLang As String = "SearchableLang"

    Public Shared Property TextOnlyDocument As String = "TextOnlyDocument"

    Public Shared Property BookDivideType As String = "BookDivideType"

    Public Shared Property BookPreCorrection As String = "BookPreCorrection"

    Public Shared Property HighQualityImage As String = "HighQualityImage"

    Public Shared Property PaperType As String = "PaperType"

    Public Shared Property AutoComposite As String = "AutoComposite"

    ' Aplicacion

    Public Shared Property Wait As String = "Wait"

    ''' <summary>
    ''' Listed beside Wait, but only Wait maps to the Application section; this key maps to
    ''' Scanning.
    ''' </summary>
    Public Shared Property DocTypeDetection As String = "DocTypeDetection"

End Class
