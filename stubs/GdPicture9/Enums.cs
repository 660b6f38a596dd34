// Stand-in for the enumerations of the GdPicture.NET 9 imaging SDK (namespace GdPicture9).
// Only the names the project's code uses, plus the few values this stand-in reports itself.
// The numbers are this stand-in's own; the callers compare them by name, except the OCR
// status codes 801 and 802 that 021's ModOCR compares as numbers.
using System;

namespace GdPicture9
{
    /// <summary>Result of the last call, read back through GetStat.</summary>
    public enum GdPictureStatus
    {
        OK = 0,
        GenericError = 1,
        InvalidParameter = 2,
        FileNotFound = 3,
        UnsupportedFormat = 4,
        InvalidGdPictureImage = 5,
        OutOfMemory = 6,
        NoDocumentLoaded = 7,
        PageNotFound = 8,
        PrinterError = 9,
        TemplateNotFound = 10,
        AnchorNotFound = 11,
        TwainError = 12,
        /// <summary>The OCR dictionary folder (or the language's .traineddata in it) is missing.</summary>
        OCRDictionaryNotFound = 801,
        /// <summary>The OCR engine (the tesseract program) failed.</summary>
        OCREngineError = 802
    }

    /// <summary>Kind of text the OCR expects; mapped to a tesseract page segmentation mode.</summary>
    public enum OCRContext
    {
        OCRContextGlobalImage = 0,
        OCRContextDocument = 1,
        OCRContextSingleLine = 2,
        OCRText = 3,
        OCRNumericSequence = 4
    }

    public enum TiffCompression
    {
        TiffCompressionAUTO = 0,
        TiffCompressionNONE = 1,
        TiffCompressionCCITT3 = 2,
        TiffCompressionCCITT4 = 3,
        TiffCompressionLZW = 4,
        TiffCompressionRLE = 5,
        TiffCompressionJPEG = 6
    }

    /// <summary>How a colour image is reduced to black and white.</summary>
    public enum BitonalReduction
    {
        BitonalReductionNormal = 0,
        BitonalReductionAutomatic = 1,
        BitonalReductionFine = 2,
        Highest = 3,
        HardBorders = 4,
        BitonalReductionFloydSteinberg = 5,
        reductionHalfTone = 6
    }

    /// <summary>1D symbologies (and the QR code, which 013 asks for in the same mask). Flags.</summary>
    [Flags]
    public enum Barcode1DReaderType
    {
        BarcodeNONE = 0,
        Barcode1DReaderEAN13 = 1,
        Barcode1DReaderEAN8 = 2,
        Barcode1DReaderUPCA = 4,
        Barcode1DReaderUPCE = 8,
        Barcode1DReaderCode39 = 16,
        Barcode1DReaderInterleaved2of5 = 32,
        Barcode1DReaderCodabar = 64,
        Barcode1DReaderCode128 = 128,
        Barcode1DReaderCODE93 = 256,
        BarcodeITF = 512,
        BarcodeQRCode = 1024
    }

    public enum Barcode1DReaderScanMode
    {
        BestSpeed = 0,
        BestQuality = 1
    }

    public enum BarcodePDF417ReaderScanMode
    {
        BestSpeed = 0,
        BestQuality = 1
    }

    public enum ViewerZoomMode
    {
        ZoomMode100 = 0,
        ZoomModeFitToViewer = 1
    }

    public enum ViewerMouseMode
    {
        ModeNothing = 0,
        ModeNavigate = 1,
        ModeDragRectangle = 2,
        ModeCropZoom = 3
    }

    /// <summary>Paper sizes a TWAIN source can offer (names of the TWAIN specification).</summary>
    public enum TwainPaperSize
    {
        NONE = 0,
        A4 = 1,
        A5 = 2,
        A3 = 3,
        USLETTER = 4,
        USLEGAL = 5,
        BUSINESSCARD = 6,
        MAXSIZE = 100
    }

    public enum TwainPixelType
    {
        TWPT_BW = 0,
        TWPT_GRAY = 1,
        TWPT_RGB = 2
    }

    public enum TwainCapabilities
    {
        CAP_PAPERDETECTABLE = 1
    }

    /// <summary>Item type of a TWAIN capability value.</summary>
    public enum TwainItemType
    {
        TWTY_BOOL = 6
    }

    /// <summary>The TWAIN session states 1 to 7 of the TWAIN specification.</summary>
    public enum TwainStatus
    {
        TWAIN_PRESESSION = 1,
        TWAIN_SM_LOADED = 2,
        TWAIN_SM_OPEN = 3,
        TWAIN_SOURCE_OPEN = 4,
        TWAIN_SOURCE_ENABLED = 5,
        TWAIN_TRANSFER_READY = 6,
        TWAIN_TRANSFERRING = 7
    }

    public enum TwainResultCode
    {
        TWRC_SUCCESS = 0,
        TWRC_FAILURE = 1,
        TWRC_CANCEL = 3,
        TWRC_XFERDONE = 6,
        /// <summary>The source has no more paper (the scanner stand-in's folder is used up).</summary>
        TWRC_NOPAPER = 100
    }

    public enum PdfOrigin
    {
        PdfOriginBottomLeft = 0,
        PdfOriginTopLeft = 1
    }

    public enum PdfMeasurementUnit
    {
        PdfMeasurementUnitPoint = 0,
        PdfMeasurementUnitInch = 1
    }

    public enum PdfCompression
    {
        PdfCompressionFlate = 1,
        PdfCompressionJPEG = 2
    }

    /// <summary>How a viewer region is painted over the document.</summary>
    public enum ForegroundMixMode
    {
        ForegroundMixModeCOPYPEN = 0,
        ForegroundMixModeXORPEN = 1
    }

    public enum OMRMode
    {
        FavorSpeed = 0,
        FavorQuality = 1
    }

    public enum DocumentFormat
    {
        DocumentFormatUNKNOWN = 0,
        DocumentFormatBMP = 1,
        DocumentFormatJPEG = 2,
        DocumentFormatPNG = 3,
        DocumentFormatTIFF = 4,
        DocumentFormatGIF = 5,
        DocumentFormatPDF = 6,
        DocumentFormatJP2 = 7,
        DocumentFormatWMF = 8
    }

    /// <summary>Corner a border search works from.</summary>
    public enum ReferencePoint
    {
        ReferencePointTopLeft = 0,
        ReferencePointTopRight = 1,
        ReferencePointBottomLeft = 2,
        ReferencePointBottomRight = 3
    }
}
