// Stand-in for the TWAIN scanner members of GdPictureImaging (GdPicture.NET 9 imaging SDK).
// A scanner is a device, so this is a plain stand-in: one TWAIN source, "Folder Scanner",
// present when the environment variable GDPICTURE_TWAIN_FOLDER names an existing folder.
// Each acquisition hands out the next image file of that folder (by name, each file once per
// process), with the resolution, pixel type and image layout the caller set; when none are left
// it reports no paper (TWRC_NOPAPER). With the feeder selected the state stays "transfer
// ready" while files remain, as a feeder with more sheets does. The capability calls answer as
// a simple flatbed/feeder one-pass duplex scanner with no automatic border detection, size,
// deskew or rotation, and no setup dialog. Session states follow the TWAIN specification (1-7).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;

namespace GdPicture9
{
    public partial class GdPictureImaging
    {
        /// <summary>Environment variable naming the folder the scanner stand-in takes its pages from.</summary>
        public const string TwainFolderVariable = "GDPICTURE_TWAIN_FOLDER";
        private const string TwainSourceName = "Folder Scanner";
        private static readonly string[] ScanExtensions = { ".jpg", ".jpeg", ".tif", ".tiff", ".png", ".bmp", ".gif" };
        private static readonly HashSet<string> HandedOut = new HashSet<string>(StringComparer.Ordinal);

        private TwainStatus _twainState = TwainStatus.TWAIN_PRESESSION;
        private TwainResultCode _twainResult = TwainResultCode.TWRC_SUCCESS;
        private float _twainResolution = 300;
        private TwainPixelType _twainPixelType = TwainPixelType.TWPT_RGB;
        private int _twainBitDepth = 8;
        private bool _twainFeeder = true;
        private RectangleF _twainLayout = RectangleF.Empty;

        private static string TwainFolder
        {
            get
            {
                string f = Environment.GetEnvironmentVariable(TwainFolderVariable);
                if (string.IsNullOrEmpty(f)) return null;
                f = PathHelper.Resolve(f);
                return Directory.Exists(f) ? f : null;
            }
        }

        private bool TwainOk(bool ok, TwainResultCode failure = TwainResultCode.TWRC_FAILURE)
        {
            _twainResult = ok ? TwainResultCode.TWRC_SUCCESS : failure;
            _stat = ok ? GdPictureStatus.OK : GdPictureStatus.TwainError;
            return ok;
        }

        private void OpenSourceManager()
        {
            if (_twainState < TwainStatus.TWAIN_SM_OPEN) _twainState = TwainStatus.TWAIN_SM_OPEN;
        }

        public TwainStatus TwainGetState()
        {
            return _twainState;
        }

        public TwainResultCode TwainGetLastResultCode()
        {
            return _twainResult;
        }

        public bool TwainSetDSMPath(string path)
        {
            return TwainOk(true);
        }

        public int TwainGetSourceCount(IntPtr hwnd)
        {
            OpenSourceManager();
            TwainOk(true);
            return TwainFolder == null ? 0 : 1;
        }

        public string TwainGetSourceName(IntPtr hwnd, int sourceNo)
        {
            OpenSourceManager();
            bool ok = TwainFolder != null && sourceNo == 1;
            TwainOk(ok);
            return ok ? TwainSourceName : "";
        }

        public string TwainGetDefaultSourceName(IntPtr hwnd)
        {
            OpenSourceManager();
            bool ok = TwainFolder != null;
            TwainOk(ok);
            return ok ? TwainSourceName : "";
        }

        /// <summary>The selection dialog: the one source is chosen when it is there.</summary>
        public bool TwainSelectSource(IntPtr hwnd)
        {
            OpenSourceManager();
            return TwainOk(TwainFolder != null);
        }

        public bool TwainOpenDefaultSource(IntPtr hwnd)
        {
            return TwainOpenSource(hwnd, TwainSourceName);
        }

        public bool TwainOpenSource(IntPtr hwnd, string sourceName)
        {
            OpenSourceManager();
            if (_twainState >= TwainStatus.TWAIN_SOURCE_OPEN) return TwainOk(true);
            bool ok = TwainFolder != null && string.Equals((sourceName ?? "").Trim(), TwainSourceName, StringComparison.OrdinalIgnoreCase);
            if (ok) _twainState = TwainStatus.TWAIN_SOURCE_OPEN;
            return TwainOk(ok);
        }

        public bool TwainCloseSource()
        {
            if (_twainState >= TwainStatus.TWAIN_SOURCE_OPEN) _twainState = TwainStatus.TWAIN_SM_OPEN;
            return TwainOk(true);
        }

        public bool TwainCloseSourceManager(IntPtr hwnd)
        {
            if (_twainState > TwainStatus.TWAIN_SM_LOADED) _twainState = TwainStatus.TWAIN_SM_LOADED;
            return TwainOk(true);
        }

        public bool TwainUnloadSourceManager(IntPtr hwnd)
        {
            _twainState = TwainStatus.TWAIN_PRESESSION;
            return TwainOk(true);
        }

        /// <summary>Scans the next page: the next image file of the folder; 0 when none is left (no paper).</summary>
        public int TwainAcquireToGdPictureImage(IntPtr hwnd)
        {
            if (_twainState < TwainStatus.TWAIN_SOURCE_OPEN)
            {
                TwainOk(false);
                return 0;
            }
            string folder = TwainFolder;
            if (folder == null)
            {
                _twainState = TwainStatus.TWAIN_SM_OPEN;
                TwainOk(false);
                return 0;
            }
            string next;
            lock (HandedOut)
            {
                next = PendingPages(folder).FirstOrDefault();
                if (next != null) HandedOut.Add(next);
            }
            if (next == null)
            {
                _twainState = TwainStatus.TWAIN_SOURCE_OPEN;
                TwainOk(false, TwainResultCode.TWRC_NOPAPER);
                return 0;
            }
            int id = CreateGdPictureImageFromFile(next);
            if (id == 0)
            {
                _twainState = TwainStatus.TWAIN_SOURCE_OPEN;
                TwainOk(false);
                return 0;
            }
            try
            {
                ApplyScanSettings(ImageStore.Get(id));
            }
            catch (Exception)
            {
                ReleaseGdPictureImage(id);
                _twainState = TwainStatus.TWAIN_SOURCE_OPEN;
                TwainOk(false);
                return 0;
            }
            bool more;
            lock (HandedOut) more = PendingPages(folder).Any();
            _twainState = _twainFeeder && more ? TwainStatus.TWAIN_TRANSFER_READY : TwainStatus.TWAIN_SOURCE_OPEN;
            TwainOk(true);
            _twainResult = TwainResultCode.TWRC_XFERDONE;
            return id;
        }

        private static IEnumerable<string> PendingPages(string folder)
        {
            return Directory.GetFiles(folder)
                            .Where(f => ScanExtensions.Contains(Path.GetExtension(f).ToLowerInvariant()) && !HandedOut.Contains(f))
                            .OrderBy(f => f, StringComparer.Ordinal);
        }

        /// <summary>
        /// The page as the scanner would deliver it: at the set resolution (a file tagged 72 or
        /// 96 dpi is taken as scanned at it), cut to the image layout, in the set pixel type.
        /// </summary>
        private void ApplyScanSettings(ImageEntry e)
        {
            Bitmap b = e.Bitmap;
            float dpi = b.HorizontalResolution;
            if (_twainResolution > 0)
            {
                if (Math.Abs(dpi - 72) < 0.5 || Math.Abs(dpi - 96) < 0.5 || dpi <= 0)
                    b.SetResolution(_twainResolution, _twainResolution);
                else if (Math.Abs(dpi - _twainResolution) >= 0.5)
                {
                    int w = Math.Max(1, (int)Math.Round(b.Width * _twainResolution / dpi));
                    int h = Math.Max(1, (int)Math.Round(b.Height * _twainResolution / b.VerticalResolution));
                    Bitmap r = Resized(b, w, h, System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic);
                    r.SetResolution(_twainResolution, _twainResolution);
                    e.Bitmap = r;
                }
            }
            Pix p = Pixels.Read(e.Bitmap);
            if (!_twainLayout.IsEmpty)
            {
                Rectangle area = Rectangle.Intersect(new Rectangle(0, 0, p.W, p.H), Rectangle.Round(new RectangleF(
                    _twainLayout.X * p.DpiX, _twainLayout.Y * p.DpiY, _twainLayout.Width * p.DpiX, _twainLayout.Height * p.DpiY)));
                if (area.Width > 0 && area.Height > 0) p = Pixels.Crop(p, area.X, area.Y, area.Width, area.Height);
            }
            PixKind kind;
            if (_twainPixelType == TwainPixelType.TWPT_BW || _twainBitDepth == 1)
            {
                byte[] g = p.Gray();
                int t = Pixels.Otsu(g);
                for (int i = 0; i < g.Length; i++) g[i] = g[i] < t ? (byte)0 : (byte)255;
                p = Pix.FromGray(g, p.W, p.H, p.DpiX, p.DpiY);
                kind = PixKind.Bitonal1;
            }
            else kind = _twainPixelType == TwainPixelType.TWPT_GRAY ? PixKind.Gray8 : PixKind.Color24;
            e.Bitmap = Pixels.Write(p, kind);
        }

        public bool TwainSetResolution(float resolution)
        {
            if (resolution <= 0) return TwainOk(false);
            _twainResolution = resolution;
            return TwainOk(true);
        }

        public float TwainGetResolution()
        {
            TwainOk(true);
            return _twainResolution;
        }

        public bool TwainSetPixelType(TwainPixelType pixelType)
        {
            _twainPixelType = pixelType;
            return TwainOk(true);
        }

        public bool TwainSetBitDepth(int bitDepth)
        {
            if (bitDepth != 1 && bitDepth != 8 && bitDepth != 24) return TwainOk(false);
            _twainBitDepth = bitDepth;
            return TwainOk(true);
        }

        public bool TwainHasFlatBed()
        {
            TwainOk(true);
            return true;
        }

        /// <summary>0 none, 1 one-pass duplex: this scanner is a one-pass duplex one.</summary>
        public int TwainGetDuplexMode()
        {
            TwainOk(true);
            return 1;
        }

        /// <summary>Both faces come as separate files of the folder, so duplex changes nothing here.</summary>
        public bool TwainEnableDuplex(bool duplex)
        {
            return TwainOk(true);
        }

        public bool TwainSelectFeeder(bool feeder)
        {
            _twainFeeder = feeder;
            return TwainOk(true);
        }

        public bool TwainSetHideUI(bool hide)
        {
            return TwainOk(true);
        }

        public bool TwainSetIndicators(bool showIndicators)
        {
            return TwainOk(true);
        }

        public bool TwainIsSetupDialogSourceAvailable()
        {
            TwainOk(true);
            return false;
        }

        public bool TwainShowSetupDialogSource(IntPtr hwnd)
        {
            return TwainOk(false);
        }

        public bool TwainIsAutomaticBorderDetectionAvailable()
        {
            TwainOk(true);
            return false;
        }

        public bool TwainIsAutoSizeAvailable()
        {
            TwainOk(true);
            return false;
        }

        public bool TwainIsAutomaticDeskewAvailable()
        {
            TwainOk(true);
            return false;
        }

        public bool TwainIsAutomaticRotationAvailable()
        {
            TwainOk(true);
            return false;
        }

        public bool TwainSetAutomaticBorderDetection(bool enable)
        {
            return TwainOk(!enable);
        }

        public bool TwainSetAutoSize(bool enable)
        {
            return TwainOk(!enable);
        }

        public bool TwainSetAutomaticDeskew(bool enable)
        {
            return TwainOk(!enable);
        }

        public bool TwainSetAutomaticRotation(bool enable)
        {
            return TwainOk(!enable);
        }

        public bool TwainResetImageLayout()
        {
            _twainLayout = RectangleF.Empty;
            return TwainOk(true);
        }

        /// <summary>The area to scan, in inches from the top-left corner of the glass.</summary>
        public bool TwainSetImageLayout(double left, double top, double right, double bottom)
        {
            if (right <= left || bottom <= top) return TwainOk(false);
            _twainLayout = new RectangleF((float)left, (float)top, (float)(right - left), (float)(bottom - top));
            return TwainOk(true);
        }

        private static readonly TwainPaperSize[] PaperSizes = { TwainPaperSize.A4, TwainPaperSize.A5, TwainPaperSize.USLETTER };

        public int TwainGetAvailablePaperSizeCount()
        {
            TwainOk(true);
            return PaperSizes.Length;
        }

        /// <summary>The paper size at the position (1 to the count).</summary>
        public TwainPaperSize TwainGetAvailablePaperSizeNo(int sizeNo)
        {
            bool ok = sizeNo >= 1 && sizeNo <= PaperSizes.Length;
            TwainOk(ok);
            return ok ? PaperSizes[sizeNo - 1] : TwainPaperSize.NONE;
        }

        public bool TwainSetPaperSize(TwainPaperSize paperSize)
        {
            return TwainOk(paperSize == TwainPaperSize.MAXSIZE || PaperSizes.Contains(paperSize));
        }

        /// <summary>Values a capability can take: the paper detection of this scanner is on (1).</summary>
        public int TwainGetAvailableCapValuesCount(TwainCapabilities capability)
        {
            TwainOk(true);
            return 1;
        }

        public double TwainGetAvailableCapValueNoNumeric(TwainCapabilities capability, int valueNo)
        {
            bool ok = valueNo == 1;
            TwainOk(ok);
            return ok ? 1 : 0;
        }

        public TwainItemType TwainGetCapItemType(TwainCapabilities capability)
        {
            TwainOk(true);
            return TwainItemType.TWTY_BOOL;
        }

        /// <summary>Paper detection is a fixed feature of this scanner: it cannot be set.</summary>
        public bool TwainSetCapCurrentNumeric(TwainCapabilities capability, TwainItemType itemType, double value)
        {
            return TwainOk(false);
        }
    }
}
